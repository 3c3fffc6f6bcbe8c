Option Strict On
Option Explicit On 

Public Class FormDataSource

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared application state. The caller must assign it before the form is shown, because Load
    ''' and every later handler use it without a Nothing check.
    ''' </summary>
    Public m_AppData As AppData = Nothing

    Private Sub FormDataSource_Load( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles MyBase.Load

        ' The captions for the two server choices are built at run time, so one form serves any
        ' center. For example, a center name "North" gives the caption "North Long-Term Server".
        Me.RadioButton_LANLETRA.Text = String.Format("{0} Lanletra Server: {1}", m_AppData.m_szCenterName, m_AppData.m_szServerName)
        Me.RadioButton_LTS.Text = String.Format("{0} Long-Term Server", m_AppData.m_szCenterName)

        Me.txtFilename.Enabled = False

        ' Preselects the radio button for the current data source. Checking a button raises its
        ' CheckedChanged, which runs UpdateUI. A DataSource value that matches no Case leaves
        ' every button unchecked.
        Select Case m_AppData.DataSource
            Case AppData.SearchDataSource.MainServer
                RadioButton_LANLETRA.Checked = True
            Case AppData.SearchDataSource.LongTermServer
                RadioButton_LTS.Checked = True
            Case AppData.SearchDataSource.ArchiveFile
                RadioButton_MDB.Checked = True
                txtFilename.Text = m_AppData.ArchiveFile.ArchiveFilename
                txtFilename.Enabled = True
        End Select

        ' The long-term credentials are prefilled only when at least one long-term server is
        ' configured. If no separate long-term login exists yet, the main-server account and
        ' password are offered instead.
        If m_AppData.m_LONG_TERM_SERVER.Count > 0 Then
            If m_AppData.m_LanletraLTS Is Nothing Then
                txtAccountLTS.Text = m_AppData.m_Lanletra.account
                txtPasswordLTS.Text = m_AppData.m_Lanletra.password
            Else
                txtAccountLTS.Text = m_AppData.m_LanletraLTS.account
                txtPasswordLTS.Text = m_AppData.m_LanletraLTS.password
            End If
        End If
    End Sub

    ''' <summary>
    ''' Derives every enabled state from whichever radio button is checked. With no long-term
    ''' servers, the LTS choice is forced off. That uncheck can raise LTS CheckedChanged and
    ''' re-enter this method, but the nested call finds the button already unchecked and simply
    ''' recomputes the same states.
    ''' </summary>
    Private Sub UpdateUI()
        If m_AppData.m_LONG_TERM_SERVER.Count = 0 Then
            RadioButton_LTS.Enabled = False
            RadioButton_LTS.Checked = False
        End If

        txtAccountLTS.Enabled = RadioButton_LTS.Checked
        txtPasswordLTS.Enabled = RadioButton_LTS.Checked

        txtFilename.Enabled = RadioButton_MDB.Checked
        btnBrowse.Enabled = RadioButton_MDB.Checked
    End Sub

    Private Sub btnBrowse_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
        ) Handles btnBrowse.Click

        ' The dialog accepts only existing .mdb files. RestoreDirectory puts the process's current
        ' directory back after the dialog closes.
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.DefaultExt = "mdb"
        OpenFileDialog1.Filter = "MDB Files (*.MDB)|*.mdb"
        OpenFileDialog1.InitialDirectory = System.Environment.CurrentDirectory
        OpenFileDialog1.RestoreDirectory = True
        ' If the dialog is cancelled, the filename typed or chosen earlier stays as it was.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        txtFilename.Text = OpenFileDialog1.FileName

    End Sub

    Private Sub RadioButton_MDB_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles RadioButton_MDB.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub RadioButton_LANLETRA_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles RadioButton_LANLETRA.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub RadioButton_LTS_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles RadioButton_LTS.CheckedChanged
        UpdateUI()
    End Sub

    ''' <summary>
    ''' Applies the chosen source only when the dialog is closing with OK. Setting e.Cancel keeps
    ''' the form open so the user can correct the choice. Any other close leaves m_AppData
    ''' untouched.
    ''' </summary>
    Private Sub FormDataSource_Closing( _
        ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs _
        ) Handles MyBase.Closing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim szName, szCenter As String
            Dim fValid As Boolean

            If RadioButton_LANLETRA.Checked = False AndAlso _
                RadioButton_LTS.Checked = False AndAlso _
                RadioButton_MDB.Checked = False _
            Then
                MsgBox("No Data Source Selected", vbInformation)
                Me.Cursor = Cursors.Default
                e.Cancel = True
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            If RadioButton_MDB.Checked Then
                szName = txtFilename.Text
                If Not System.IO.File.Exists(szName) Then
                    MsgBox(String.Format("The specified file does not exist:{0}{0}{1}", vbCrLf, szName), vbExclamation)
                    Me.Cursor = Cursors.Default
                    e.Cancel = True
                    Exit Sub
                End If
                ' The open archive is closed before the new file is handed to
                ' SetDataSource_Archive.
                m_AppData.ArchiveFile_CLOSE()

                Me.Cursor = Cursors.WaitCursor
                fValid = m_AppData.SetDataSource_Archive(szName)
                Me.Cursor = Cursors.Default

                If Not fValid Then
                    ' On failure, m_szLastError holds the reason that SetDataSource_Archive
                    ' reported.
                    MsgBox(m_AppData.m_szLastError, vbCritical, "Error Opening Archive")
                    Me.Cursor = Cursors.Default
                    e.Cancel = True
                    Exit Sub
                End If

            ElseIf RadioButton_LANLETRA.Checked Then
                m_AppData.SetDataSource_MainServer()
                Me.Cursor = Cursors.Default

            ElseIf RadioButton_LTS.Checked Then
                ' On this branch, szName carries the trimmed account and szCenter the trimmed
                ' password. Trimming means surrounding spaces are never sent.
                szName = txtAccountLTS.Text.Trim()
                szCenter = txtPasswordLTS.Text.Trim()

                Me.Cursor = Windows.Forms.Cursors.Default

                ' On failure, the dialog stays open and shows the message from m_szLastError.
                If Not m_AppData.SetDataSource_LongTermServer(szName, szCenter, False) Then
                    MsgBox(m_AppData.m_szLastError, vbCritical, "Failed")
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                MsgBox("No Data Source Selected", vbInformation)
                Me.Cursor = Cursors.Default
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

End Class
