' Sets up the ticket search form when it loads. It picks the window title from the data source,
' then hides, shows, relabels and fills the filter controls according to the centre name, user
' group and settings held in m_AppData. The Load handler calls InitControls, InitControlLists and
' InitControlData in that order, then selects the search tab and calls UpdateUI. InitControlLists
' reads m_bDropListCountyCombo, which Load may clear beforehand. It also stacks the enabled bottom
' check boxes and the response, grid and field panels top to bottom, and fills the column picker
' from saved column order or each column's default.
Imports System.IO

Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckBoxMeet_TELLETIX As System.Windows.Forms.CheckBox

#Region "LOAD"
    Private Sub FormSearch_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Load

        ' The limit is read once per load, and only the main-server branch below shows it in the
        ' title and header.
        m_nMaxSearchDays = m_AppData.MaxSearchDays

        Select Case m_AppData.DataSource
            Case AppData.SearchDataSource.MainServer
                Me.Text = String.Format("TICKET SEARCH - [{0}] - Limit {1} Days", m_AppData.m_szCenterName, m_nMaxSearchDays)
                ' Appends to the label's existing designer text, so that text stays as a prefix of
                ' the limit message.
                Label_Header.Text = String.Format("{0}  Maximum number of days per search is {1}", Label_Header.Text, m_nMaxSearchDays)
            Case AppData.SearchDataSource.LongTermServer
                Me.Text = String.Format("TICKET SEARCH   [Long-Term Server]")
            Case AppData.SearchDataSource.ArchiveFile
                Me.Text = String.Format("TICKET SEARCH   [Archive File]")
        End Select

        ' This has to happen before InitControlLists. That method reads m_bDropListCountyCombo to
        ' choose between a fixed list of county objects and an editable combo of county names.
        If m_AppData.m_szDefaultState = "VA" Then
            m_bDropListCountyCombo = False
        End If

        InitControls()

        InitControlLists()
        InitControlData()

        Me.TabControl1.SelectedTab = TabPage_SEARCH

        ' Runs after the lists and initial data are set, so the Text lengths it checks reflect
        ' whatever those steps put in the response and member combos.
        UpdateUI()

    End Sub

    Private Sub UpdateUI()
        ' With response searching on, the link check box is enabled only while both combos hold
        ' text. For example, a response chosen with an empty member leaves it disabled.
        If m_AppData.TicketResponseSearchingEnabled Then
            CheckBoxLinkResponseToMember.Enabled = ComboBoxResponse.Text.Length > 0 AndAlso ComboBox_Member.Text.Length > 0
        Else
            LabelResponse.Enabled = False
            ComboBoxResponse.Enabled = False
            CheckBoxLinkResponseToMember.Enabled = False
            ' When searching is off, the controls are always greyed out. They are also hidden only
            ' if m_bTicketResponseSearching is False, so that flag alone keeps them visible but
            ' inactive.
            If Not m_AppData.m_bTicketResponseSearching Then
                LabelResponse.Visible = False
                ComboBoxResponse.Visible = False
                CheckBoxLinkResponseToMember.Visible = False
            End If
        End If
    End Sub

#Region "INITS"
    Private Sub InitControls()

        Const szSOURCE_TABLE_NAME As String = "Tickets"
        Const szSOURCE_FIELD_NAME As String = "work_date"

        ' Archive files skip the index check. For a server source without an index on
        ' Tickets.work_date, Completed is forced on and locked so the user cannot clear it.
        If Not (m_AppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
            If m_AppData.HAVE_DB_INDEX(szSOURCE_TABLE_NAME, szSOURCE_FIELD_NAME) = False Then
                Me.CheckBox_Completed.Checked = True
                Me.CheckBox_Completed.Enabled = False
            End If
        End If

        ' For USAS the priority and member combos are hidden and free-text boxes are moved onto
        ' their exact locations, so each text box takes the combo's place in the layout.
        If m_AppData.m_szCenterName = "USAS" Then
            Me.Label_PLACE.Text = "City"
            Me.Label_CATEGORY.Visible = False
            Me.Label_CATEGORY.Enabled = False
            Me.ComboBox_TicketCategory.Visible = False
            Me.ComboBox_TicketCategory.Enabled = False
            Me.ComboBox_TicketPriority.Enabled = False
            Me.ComboBox_TicketPriority.Visible = False
            Me.txtTicketPriority.Visible = True
            Me.txtTicketPriority.Enabled = True
            Me.txtTicketPriority.Location = ComboBox_TicketPriority.Location
            Me.ComboBox_Member.Enabled = False
            Me.ComboBox_Member.Visible = False
            Me.txtMember.Visible = True
            Me.txtMember.Enabled = True
            Me.txtMember.Location = ComboBox_Member.Location

            ' Or evaluates both sides, so m_szUserIngroup must not be Nothing for USAS even when
            ' IsWebUser is True.
            If m_AppData.IsWebUser Or m_AppData.m_szUserIngroup.ToUpper.StartsWith("WEB") Then
                Me.ComboBox_Channel.Enabled = False
                Me.ComboBox_Channel.Visible = False
                Me.Label1.Enabled = False
                Me.Label1.Visible = False
                Me.Label2.Visible = False
                Me.ComboBox_Operator.Enabled = False
                Me.ComboBox_Operator.Visible = False
                Me.LabelVerified.Visible = False
                Me.ComboBoxVerified.Enabled = False
                Me.ComboBoxVerified.Visible = False
            End If
        End If

        ' The remarks filter is hidden for every centre; nothing later in this file shows it
        ' again.
        Me.LabelRemarks.Visible = False
        Me.txtRemarks.Visible = False

        ' This block runs after the web-user block above. For USAS it makes the Verified combo
        ' visible and enabled again even for web users, so moving it earlier would change what web
        ' users see.
        If m_AppData.m_szCenterName = "USAS" Or m_AppData.m_szCenterName = "UTAH" Then
            Me.ComboBoxVerified.Enabled = True
            Me.ComboBoxVerified.Visible = True
            Me.LabelVerified.Visible = True
            ComboBoxVerified.Items.Add("<Any>")
            ComboBoxVerified.Items.Add("Not Verified")
            ComboBoxVerified.Items.Add("Verified")
        Else
            Me.ComboBoxVerified.Enabled = False
            Me.ComboBoxVerified.Visible = False
            Me.LabelVerified.Visible = False
        End If


        ' This is a prefix match, so any centre name beginning with NCOC keeps the UOB filter.
        If m_AppData.m_szCenterName.StartsWith("NCOC") = False Then
            Me.LabelUOB.Visible = False
            Me.ComboBoxUOB.Visible = False
            Me.ComboBoxUOB.Enabled = False
        End If

        If (m_AppData.m_szCenterName = "OUPS") Then
            Me.Label19.Enabled = False
            Me.Label19.Visible = False
            Me.txtHeader.Enabled = False
            Me.txtHeader.Visible = False
        End If

        ' Every centre except UTAH loses the lot field and the help tab. Removing the tab page
        ' means it cannot be reselected later without adding it back.
        If Not (m_AppData.m_szCenterName = "UTAH") Then
            Me.txtLot.Enabled = False
            Me.txtLot.Visible = False
            Me.Label_Lot.Enabled = False
            Me.Label_Lot.Visible = False
            Me.TabControl1.TabPages.Remove(Me.TabPage_HELP)
        End If

        If Not (m_AppData.m_szCenterName = "JULIE") Then
            Me.Label_Depth.Visible = False
            Me.Label_Depth.Enabled = False
            Me.ComboBoxDepth7ft.Enabled = False
            Me.ComboBoxDepth7ft.Visible = False
        End If

        If (m_AppData.m_szCenterName = "UTAH") Then
            LabelContact.Text = "Field Contact"
        End If

        ' The same CommentsTabVisible setting decides in InitControlLists whether the comments
        ' column is offered, so the filter and the column appear or vanish together.
        Label_Comments.Visible = m_AppData.CommentsTabVisible
        txtComments.Visible = m_AppData.CommentsTabVisible
        txtComments.Enabled = m_AppData.CommentsTabVisible

        If (m_AppData.m_szCenterName = "JULIE") Then
            Label_Extent.Visible = True
            txtExtent.Visible = True
            txtExtent.Enabled = True
        Else
            Label_Extent.Visible = False
            txtExtent.Visible = False
            txtExtent.Enabled = False
        End If

        ' Only the list of options is built here; no item is selected in this method.
        Me.ComboBoxMaxRows.Items.Add("Limit 500")
        Me.ComboBoxMaxRows.Items.Add("Limit 1,000")
        Me.ComboBoxMaxRows.Items.Add("Limit 2,500")
        Me.ComboBoxMaxRows.Items.Add("Limit 5,000")
        ' Only USAS gets the 10,000-row option.
        If m_AppData.m_szCenterName = "USAS" Then
            Me.ComboBoxMaxRows.Items.Add("Limit 10,000")
        End If

    End Sub
#End Region

#Region "INIT CONTROLS"
    Private Sub InitControlLists()

        Dim list As ArrayList

        Dim aCounty As CCounty
        Dim aCallerType As CCallerType
        Dim aColumn As ListViewItem
        Dim aMember As CMemberCode
        Dim ptCheckBox As Point
        Dim szName As String
        Dim aCategory As CTicketCategory
        Dim aTicketColumn As CTicketColumn
        Dim aPriority As CTicketPriority
        Dim aType As CTicketType
        Dim var As String
        Dim szOnlyNumbers As String
        Dim nLongTermCutOff As Integer = 1995
        Dim dateCutOff As DateTime
        Dim szLookup As String
        Dim aResponse As CResponseType
        Dim aCheckBox As CheckBox
        Dim bAdd As Boolean

        ' For the long-term server the list starts with <Auto Select>, followed by each database
        ' whose name suffix is a year at or after the cut-off. The cut-off is 1995, or the year of
        ' now minus the retention days when that is positive. For example, 730 days gives the year
        ' two years back. 2008 overrides both when GetLimitLTSearchForLanletra is true.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            ComboBoxDatabase.Items.Add("<Auto Select>")
            nLongTermCutOff = 1995
            If m_AppData.m_nLongTermRetentionDays > 0 Then
                dateCutOff = Date.Now.Subtract(New TimeSpan(m_AppData.m_nLongTermRetentionDays, 0, 0, 0))
                nLongTermCutOff = dateCutOff.Year
            End If
            If (m_AppData.GetLimitLTSearchForLanletra) Then
                nLongTermCutOff = 2008
            End If
            For Each var In m_AppData.m_LTS_DATABASES
                ' The suffix is the text after the first underscore. With no underscore, IndexOf
                ' gives -1 and the whole name is parsed. Integer.Parse throws on any suffix that
                ' is not a whole number.
                szOnlyNumbers = var.Substring(var.IndexOf("_") + 1)
                If Integer.Parse(szOnlyNumbers) >= nLongTermCutOff Then
                    Me.ComboBoxDatabase.Items.Add(var)
                End If
            Next
        Else
            Me.ComboBoxDatabase.Enabled = False
            Me.ComboBoxDatabase.Visible = False
            Me.Label_Database.Visible = False
        End If

        list = m_AppData.GET_TICKET_TYPES()
        For Each aType In list
            Me.ComboBox_TicketType.Items.Add(aType)
        Next

        ' JULIE is matched by prefix here, but other JULIE checks in this form use exact
        ' equality.
        If m_AppData.m_szCenterName.StartsWith("JULIE") = True Or m_AppData.m_szCenterName = "UTAH" Then
            list = m_AppData.GET_TICKET_LOOKUPS()
            For Each szLookup In list
                Me.ComboBoxLookup.Items.Add(szLookup)
            Next
        Else
            Me.LabelLookup.Visible = False
            Me.ComboBoxLookup.Visible = False
            Me.ComboBoxLookup.Enabled = False
        End If

        list = m_AppData.GET_TICKET_PRIORITIES()
        For Each aPriority In list
            Me.ComboBox_TicketPriority.Items.Add(aPriority)
        Next

        list = m_AppData.GET_TICKET_CATEGORIES()
        For Each aCategory In list
            Me.ComboBox_TicketCategory.Items.Add(aCategory)
        Next

        ' USAS gets no channel list; other centres load the user channels.
        If (m_AppData.m_szCenterName = "USAS") Then
        Else
            list = m_AppData.GET_USER_CHANNELS()
            If (m_AppData.m_szCenterName = "UTAH") Then
                ' Only ITE is checked, so OTR is added alongside it whether or not OTR is already
                ' present. Sort then puts both in order.
                If list.Contains("ITE") = False Then
                    list.Add("ITE")
                    list.Add("OTR")
                    list.Sort()
                End If
            End If
            For Each szName In list
                Me.ComboBox_Channel.Items.Add(szName)
            Next
        End If

        ' As with channels, USAS leaves the operator combo empty.
        If m_AppData.m_szCenterName = "USAS" Then
        Else
            list = m_AppData.GET_USER_OPERATORS()
            For Each szName In list
                Me.ComboBox_Operator.Items.Add(szName)
            Next
        End If

        'MEMBER CODES
        If (m_AppData.m_bMemberAccess_FULL Or m_AppData.m_USER_MEMBERS.Count > 0) Then
            list = m_AppData.GET_MEMBER_CODES_ARRAY()
            For Each aMember In list
                bAdd = True
                If m_AppData.m_USER_MEMBERS.Count > 0 Then
                    If m_AppData.m_USER_MEMBERS.Contains(aMember.m_nMemberID) = False Then
                        bAdd = False
                    End If
                End If
                If bAdd Then
                    Me.ComboBox_Member.Items.Add(aMember)
                End If
            Next
        End If

        If m_AppData.TicketResponseSearchingEnabled Then
            For Each aResponse In m_AppData.m_RESPONSE_TYPES
                Me.ComboBoxResponse.Items.Add(aResponse)
            Next
        End If

        Me.ComboBoxUOB.Items.Add("<Any>")
        Me.ComboBoxUOB.Items.Add("U")
        Me.ComboBoxUOB.Items.Add("O")
        Me.ComboBoxUOB.Items.Add("B")

        Me.ComboBoxDepth7ft.Items.Add("<Any>")
        Me.ComboBoxDepth7ft.Items.Add("YES")
        Me.ComboBoxDepth7ft.Items.Add("NO")
        Me.ComboBoxDepth7ft.Items.Add("UNSURE")

        If (m_AppData.m_szCenterName = "JULIE") Then
            Me.Label_BestTime.Text = "Callback"
        Else
            Me.Label_BestTime.Visible = False
            Me.Label_BestTime.Enabled = False
            Me.txtBestTime.Visible = False
            Me.txtBestTime.Enabled = False
        End If

        list = m_AppData.GET_COUNTIES()
        ' Drop-list mode adds a blank first entry and then the CCounty objects. Otherwise the
        ' combo becomes editable and holds only the county name strings, so later code gets a
        ' string rather than an object.
        If m_bDropListCountyCombo Then
            Me.ComboBox_County.Items.Add("")
            For Each aCounty In list
                Me.ComboBox_County.Items.Add(aCounty)
            Next
        Else
            Me.ComboBox_County.DropDownStyle = ComboBoxStyle.DropDown
            For Each aCounty In list
                Me.ComboBox_County.Items.Add(aCounty.m_szCOUNTY)
            Next
        End If

        list = m_AppData.GET_CALLER_TYPES()
        For Each aCallerType In list
            Me.ComboBox_CallerType.Items.Add(aCallerType)
        Next


        ' Every optional check box starts hidden and disabled, and the Select Case turns on only
        ' the ones each centre uses. MISDIG and MISSDIG share one branch.
        Me.CheckBoxBlasting.Visible = False
        Me.CheckBoxBlasting.Enabled = False
        Me.CheckBoxBoring.Visible = False
        Me.CheckBoxBoring.Enabled = False
        Me.CheckBoxOnGoing.Visible = False
        Me.CheckBoxOnGoing.Enabled = False
        Me.CheckBoxRR.Visible = False
        Me.CheckBoxRR.Enabled = False
        Me.CheckBoxMeet.Visible = False
        Me.CheckBoxMeet.Enabled = False
        Me.CheckBoxMeet_VUPS.Visible = False
        Me.CheckBoxMeet_VUPS.Enabled = False
        Me.CheckBoxPolygon.Visible = False
        Me.CheckBoxPolygon.Enabled = False
        Me.CheckBoxPreMarked.Visible = False
        Me.CheckBoxPreMarked.Enabled = False

        Select Case m_AppData.m_szCenterName
            Case "MISDIG", "MISSDIG"
                CheckBoxBoring.Visible = True
                Me.CheckBoxBoring.Enabled = True
                Me.CheckBoxOnGoing.Visible = True
                Me.CheckBoxOnGoing.Enabled = True
                CheckBoxRR.Visible = True
                Me.CheckBoxRR.Enabled = True
                Me.CheckBoxMeet.Visible = True
                Me.CheckBoxMeet.Enabled = True

            Case "VUPS"
                Me.CheckBoxBlasting.Visible = True
                Me.CheckBoxBlasting.Enabled = True
                Me.CheckBoxBoring.Visible = True
                Me.CheckBoxBoring.Enabled = True
                Me.CheckBoxMeet_VUPS.Visible = True
                Me.CheckBoxMeet_VUPS.Enabled = True

            Case "UTAH"
                Me.CheckBoxMeet.Visible = True
                Me.CheckBoxMeet.Enabled = True

            ' On JULIE, the polygon option appears only for groups starting with ADMIN. Boring
            ' and pre-marked appear for every user.
            Case "JULIE"
                If (m_AppData.m_szUserIngroup.ToUpper().StartsWith("ADMIN")) Then
                    Me.CheckBoxPolygon.Visible = True
                    Me.CheckBoxPolygon.Enabled = True
                End If
                Me.CheckBoxBoring.Visible = True
                Me.CheckBoxBoring.Enabled = True
                Me.CheckBoxPreMarked.Visible = True
                Me.CheckBoxPreMarked.Enabled = True

        End Select

        ' Each enabled check box in the bottom panel is placed at x 8, and y advances by its
        ' height plus 2. For example, two boxes 17 high land at y 0 and y 19. The loop variable is
        ' a CheckBox, so a child of any other type would throw InvalidCastException.
        ' m_nCheckBoxesVisible counts the placed boxes, and m_ptCheckBoxPosition ends at the next
        ' free spot.
        Me.m_nCheckBoxesVisible = 0
        Me.m_ptCheckBoxPosition = New Point(8, 0)
        For Each aCheckBox In Me.Panel_BOTTOM_CHECKS.Controls
            If aCheckBox.Enabled Then
                m_nCheckBoxesVisible = m_nCheckBoxesVisible + 1
                aCheckBox.Location = m_ptCheckBoxPosition
                m_ptCheckBoxPosition.Y += aCheckBox.Height + 2
            End If
        Next

        Panel_RESPONSE.BackColor = SystemColors.Control
        Panel_GRIDS.BackColor = SystemColors.Control
        Panel_BOTTOM_FIELDS.BackColor = SystemColors.Control
        Panel_BOTTOM_CHECKS.BackColor = SystemColors.Control

        ' The panels are stacked from the response panel's position. When response searching is
        ' off, the grids panel moves up into that slot; otherwise it sits below the response
        ' panel, with the bottom fields panel under the grids.
        ptCheckBox = Me.Panel_RESPONSE.Location
        If (m_AppData.TicketResponseSearchingEnabled = False) Then
            Me.Panel_RESPONSE.Visible = False
            Me.Panel_RESPONSE.Enabled = False
        Else
            ptCheckBox.Y += Me.Panel_RESPONSE.Height
        End If
        Me.Panel_GRIDS.Location = ptCheckBox
        ptCheckBox.Y += Me.Panel_GRIDS.Height
        Me.Panel_BOTTOM_FIELDS.Location = ptCheckBox
        ptCheckBox.Y += Me.Panel_BOTTOM_FIELDS.Height

        list = m_AppData.GET_TICKET_COLUMNS()
        For Each aTicketColumn In list
            ' ticket and revision are never offered, matched case-sensitively. The comments column
            ' is matched case-insensitively and dropped when the comments tab is hidden.
            If Not (aTicketColumn.ColumnName() = "ticket" Or aTicketColumn.ColumnName() = "revision") Then
                bAdd = True
                If aTicketColumn.ColumnName().ToLower() = "comments" Then
                    If m_AppData.CommentsTabVisible = False Then
                        bAdd = False
                    End If
                End If
                If bAdd Then
                    aColumn = Me.ListViewColumns.Items.Add(aTicketColumn.ToString())
                    ' The Tag keeps the CTicketColumn so that checked items can be mapped back to
                    ' their column objects.
                    aColumn.Tag = aTicketColumn
                    ' Without saved column order, a column is checked if it is a default. With
                    ' saved order, it is checked only if the saved order contains its name.
                    If m_AppData.m_SearchWindowColumnOrder.HaveData = False Then
                        aColumn.Checked = aTicketColumn.IsDefault()
                    Else
                        aColumn.Checked = m_AppData.m_SearchWindowColumnOrder.HaveColumn(aTicketColumn.ColumnName())
                    End If
                End If
            End If
        Next

    End Sub
#End Region

#End Region

End Class
