' Queues tickets from a caller-supplied ListView for e-mail delivery and keeps a per-user text
' file of recently used addresses. The caller must set m_AppData, m_szDatabase and
' m_ListViewTickets before showing the form, because Load reads all three. Load resolves the cache
' file, fills the address combo from it and labels the All/Selected choices with counts. Closing
' with OK checks the address and runs one server EXEC carrying every chosen ticket. Only after
' that succeeds is the cache rewritten; any failure cancels the close so the user can retry.
Option Explicit On

Imports System.IO
Imports System.Text

Public Class FormEmailTickets
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Public m_AppData As AppData = Nothing
	Public m_szDatabase As String
	Public m_ListViewTickets As ListView = Nothing
	Private m_szDataFolder As String = String.Empty
	Public m_szFilenameEmailCache As String = String.Empty

	Private Sub FormEmailTickets_Load(ByVal sender As Object, ByVal e As EventArgs) _
			Handles MyBase.Load
		Dim nCount As Integer
		Dim nSelectedCount As Integer
		nCount = Me.m_ListViewTickets.Items.Count
		nSelectedCount = Me.m_ListViewTickets.SelectedItems.Count

		Me.m_szDataFolder = String.Format("{0}\Lanletra", _
			Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
		If (Directory.Exists(Me.m_szDataFolder) = False) Then
			Try
				Directory.CreateDirectory(Me.m_szDataFolder)
			Catch ex As Exception
				' FAIL
			End Try
		End If
		' Collapses doubled separators, so a folder path that already ends in a backslash still
		' yields a single one.
		Me.m_szFilenameEmailCache = String.Format("{0}\LTS_EMAIL.TXT", Me.m_szDataFolder).Replace("\\", "\")

		' //
		' // OVERRIDE
		' //
		If ((Me.m_AppData.m_szLTSEmailCacheFilename.Length > 0) AndAlso _
				File.Exists(Me.m_AppData.m_szLTSEmailCacheFilename)) Then
			' The AppData setting replaces the per-user default only when it names a file that
			' already exists.
			Me.m_szFilenameEmailCache = Me.m_AppData.m_szLTSEmailCacheFilename
		End If

		HELPER__COMBOBOX_EMAIL_LOAD()

		Me.RadioButtonALL.Text = String.Format("All Tickets ({0})", nCount)
		Me.RadioButtonSELECTED.Text = String.Format("Selected Tickets ({0})", nSelectedCount)
		' With no selection, only "All" is possible, so that choice is forced and focus goes to
		' the address box.
		If (nSelectedCount = 0) Then
			Me.RadioButtonSELECTED.Enabled = False
			Me.RadioButtonALL.Checked = True
			Me.ComboBoxEMAIL.Focus()
		Else
			Me.RadioButtonSELECTED.Checked = True
		End If
	End Sub
	''' <summary>
	''' Blank and exactly repeated lines are dropped before sorting, which also cleans up duplicates
	''' the save step can write. If the file is missing, the combo is left unchanged. Read errors
	''' are swallowed, and the reader is closed in every case.
	''' </summary>
	Private Sub HELPER__COMBOBOX_EMAIL_LOAD()
		Dim sm As StreamReader = Nothing
		Dim al As ArrayList = New ArrayList

		Try
			' //
			' // LOAD EMAIL CACHE
			' //
			If (File.Exists(Me.m_szFilenameEmailCache) = True) Then
				sm = New StreamReader(Me.m_szFilenameEmailCache)
				Dim szLine As String = sm.ReadLine()
				Do While (szLine IsNot Nothing)
					If ((szLine.Trim().Length > 0) AndAlso (al.Contains(szLine) = False)) Then
						al.Add(szLine)
					End If
					szLine = sm.ReadLine()
				Loop
				al.Sort()

				Me.ComboBoxEMAIL.Items.Clear()
				For Each szLine In al
					Me.ComboBoxEMAIL.Items.Add(szLine)
				Next
			End If
		Catch ex As Exception
			' FAIL
		Finally
			If (sm IsNot Nothing) Then
				sm.Close()
				sm = Nothing
			End If
		End Try
	End Sub
	''' <summary>
	''' Overwrites the cache with the typed address first and then every combo item. If the typed
	''' address is already an item, it is written twice, and the next load removes the repeat.
	''' </summary>
	Private Sub HELPER__COMBOBOX_EMAIL_SAVE()
		Dim sw As StreamWriter = Nothing
		Dim szEmailAddress As String

		Try
			sw = New StreamWriter(Me.m_szFilenameEmailCache)

			' //
			' // WRITE CURRENT TEXT AT TOP OF LIST
			' //
			szEmailAddress = Me.ComboBoxEMAIL.Text.Trim()
			If (szEmailAddress.Length > 0) Then
				sw.WriteLine(szEmailAddress)
			End If

			' //
			' // THEN WRITE WHATS ALREADY IN THE LIST
			' //
			For Each szEmailAddress In Me.ComboBoxEMAIL.Items
				sw.WriteLine(szEmailAddress)
			Next
		Catch ex As Exception
			' FAIL
		Finally
			If (sw IsNot Nothing) Then
				sw.Close()
				sw = Nothing
			End If
		End Try
	End Sub
	Private Sub FormEmailTickets_Closing(ByVal sender As Object, _
			ByVal e As System.ComponentModel.CancelEventArgs) _
			Handles MyBase.Closing
		' //
		' // ONLY CONTINUE IF WE ARE DOING DELIVERY
		' //
		If (Me.DialogResult <> DialogResult.OK) Then
			' Cancel or any other result closes the form without validation, delivery or cache
			' update.
			Return
		End If

		Dim szEmailAddress As String = Me.ComboBoxEMAIL.Text.Trim()

		' //
		' // POOR THAN POOR TEST, BUT BETTER THAN NOTHING!
		' //
		Dim nIdx As Object = szEmailAddress.IndexOf("@")
		' Accepts "a@b" (index 1). Rejects "@b" (index 0), "ab" (index -1) and "a@" (trailing @).
		If ((nIdx <= 0) Or _
			(szEmailAddress.EndsWith("@"))) Then
			MsgBox("Invalid Email Address Format", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle))
			e.Cancel = True
			Return
		End If

		Try
			' //
			' // INDICATE BUSY
			' //
			Me.Cursor = Cursors.WaitCursor

			' A thrown exception lands in the Catch, which shows its message and cancels the
			' close. The Finally restores the cursor even on that early Return.
			Me.POST_EMAIL_DELIVERY(szEmailAddress)
		Catch ex As Exception
			MsgBox(String.Format("Failed to Queue Tickets for E-mail Delivery:{0}{0}{1}", _
					vbCrLf, ex.Message), CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgBoxStyle))
			e.Cancel = True
			Return
		Finally
			Me.Cursor = Cursors.Default
		End Try

		' Reached only after a successful delivery, so failed attempts never change the cache.
		Me.HELPER__COMBOBOX_EMAIL_SAVE()
	End Sub
	Private Sub POST_EMAIL_DELIVERY(ByVal szEmailAddress As String)
		Dim oRow As DataRow
		Dim dataSet As DataSet
		Dim oCollection As System.Collections.ICollection
		Dim szTicket As String
		Dim szRevision As String
		Dim nResult As Integer
		Dim szResultText As String
		Dim nCountDeliv As Integer

		Dim sb As StringBuilder = New StringBuilder(4096)

		' The same loop below handles both choices because both collections enumerate ListViewItem
		' objects.
		If (Me.RadioButtonALL.Checked = True) Then
			oCollection = Me.m_ListViewTickets.Items
		Else
			oCollection = Me.m_ListViewTickets.SelectedItems
		End If
		Dim szCompany As String = ""
		Dim szContact As String = ""
		' Company and contact are sent as empty strings unless billing is logged in.
		If (Me.m_AppData.m_bBilling_Logged = True) Then
			szCompany = Me.m_AppData.m_szBilling_CompanyName
			szContact = Me.m_AppData.m_szBilling_ContactName
		End If


		' The sixth argument's opening quote is left open here; the packed ticket string and the
		' closing quote are appended after the loop.
		sb.AppendFormat("EXEC TicketSearch_EmailDelivery '{0}','{1}','{2}','{3}','{4}','", _
			QuoteSqlLiteral(Me.m_AppData.ServerUsername), QuoteSqlLiteral(Me.m_szDatabase), _
			QuoteSqlLiteral(szEmailAddress), _
			QuoteSqlLiteral(szCompany), _
			QuoteSqlLiteral(szContact))

		Dim sbTickets As StringBuilder = New StringBuilder(4096)
		For Each listViewItem As ListViewItem In oCollection
			oRow = CType(listViewItem.Tag, DataRow)

			szTicket = CType(oRow("ticket"), String)
			szRevision = CType(oRow("revision"), String)

			' Each ticket takes a fixed 13-character slot: ticket left-justified to width 10,
			' revision to width 3. For example, "A123" with "2" gives "A123" plus six spaces, then
			' "2" plus two spaces. Longer values are not truncated and would shift later slots.
			sbTickets.AppendFormat("{0,-10:G}{1,-3:G}", _
				szTicket, szRevision)
		Next
		sb.Append(QuoteSqlLiteral(sbTickets.ToString()))
		sb.Append("'")

		' The reply must be exactly one table with one row holding result_code, result_text and
		' count_deliv. Anything else becomes an exception for the Closing handler to report.
		dataSet = Me.m_AppData.m_LanletraLTS.GetSqlDs(sb.ToString(), False)
		If (dataSet Is Nothing) Then
			Throw New Exception("No data returned from server.")
		ElseIf (dataSet.Tables.Count <> 1) Then
			dataSet.Dispose()
			Throw New Exception("Unrecognized response from server.")
		ElseIf (dataSet.Tables(0).Rows.Count <> 1) Then
			Throw New Exception("Unrecognized response from server.")
		Else
			oRow = dataSet.Tables(0).Rows(0)
			nResult = CType(oRow("result_code"), Int32)
			szResultText = CType(oRow("result_text"), String)
			nCountDeliv = CType(oRow("count_deliv"), Int32)
			' Any code other than 1 uses the server's text as the error message.
			If (nResult <> 1) Then
				Throw New Exception(szResultText)
			End If

			MsgBox(String.Format("{0} Tickets have been Queued for Delivery to:{1}{1}        {2}", _
						nCountDeliv, vbCrLf, szEmailAddress), MsgBoxStyle.Information)
		End If
	End Sub
	''' <summary>
	''' Doubles single quotes so a value stays inside its literal, e.g. O'Brien becomes O''Brien.
	''' Nothing becomes an empty string.
	''' </summary>
	Private Shared Function QuoteSqlLiteral(ByVal szValue As String) As String
		If (szValue Is Nothing) Then
			Return String.Empty
		End If
		Return szValue.Replace("'", "''")
	End Function
	Private Sub LinkLabelEditCache_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
			Handles LinkLabelEditCache.LinkClicked
		Dim sb As StringBuilder = New StringBuilder()
		sb.Append("NOTE: You may edit the e-mail list, but save it AFTER you")
		sb.Append(vbCrLf)
		sb.Append("have closed the e-mail dialog, otherwise your changes will")
		sb.Append(vbCrLf)
		sb.Append("be overwritten when the e-mail dialog closes.")
		If (MsgBox(sb.ToString(), CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Information, MsgBoxStyle)) = MsgBoxResult.Cancel) Then
			Return
		End If

		Try
			' Creates an empty file if none exists, so Process.Start has something to open with
			' its associated program.
			If (File.Exists(Me.m_szFilenameEmailCache) = False) Then
				Dim sm As StreamWriter = New StreamWriter(Me.m_szFilenameEmailCache)
				sm.Close()
				sm = Nothing
			End If

			System.Diagnostics.Process.Start(Me.m_szFilenameEmailCache)
		Catch ex As System.Exception
			MsgBox(ex.Message)
		End Try
	End Sub
End Class
