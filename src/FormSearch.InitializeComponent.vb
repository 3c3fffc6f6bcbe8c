Partial Class FormSearch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel_TOP = New System.Windows.Forms.Panel
        Me.btnCount = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.Label_Header = New System.Windows.Forms.Label
        Me.Panel_BOTTOM = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage_SEARCH = New System.Windows.Forms.TabPage
        Me.CheckBoxMeet_VUPS = New System.Windows.Forms.CheckBox
        Me.Panel_GRIDS = New System.Windows.Forms.Panel
        Me.txtGrids4 = New System.Windows.Forms.TextBox
        Me.txtGrids3 = New System.Windows.Forms.TextBox
        Me.txtGrids2 = New System.Windows.Forms.TextBox
        Me.txtGrids1 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel_RESPONSE = New System.Windows.Forms.Panel
        Me.CheckBoxLinkResponseToMember = New System.Windows.Forms.CheckBox
        Me.ComboBoxResponse = New System.Windows.Forms.ComboBox
        Me.LabelResponse = New System.Windows.Forms.Label
        Me.Panel_BOTTOM_FIELDS = New System.Windows.Forms.Panel
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.LabelContact = New System.Windows.Forms.Label
        Me.txtExtent = New System.Windows.Forms.TextBox
        Me.Label_Extent = New System.Windows.Forms.Label
        Me.txtLot = New System.Windows.Forms.TextBox
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.Label_Lot = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtSubdivision = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Panel_BOTTOM_CHECKS = New System.Windows.Forms.Panel
        Me.CheckBoxPolygon = New System.Windows.Forms.CheckBox
        Me.CheckBoxOnGoing = New System.Windows.Forms.CheckBox
        Me.CheckBoxMeet = New System.Windows.Forms.CheckBox
        Me.CheckBoxBoring = New System.Windows.Forms.CheckBox
        Me.CheckBoxRR = New System.Windows.Forms.CheckBox
        Me.CheckBoxBlasting = New System.Windows.Forms.CheckBox
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.Label_Comments = New System.Windows.Forms.Label
        Me.txtCross2 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtRemarks = New System.Windows.Forms.TextBox
        Me.LabelRemarks = New System.Windows.Forms.Label
        Me.txtCompanyPhone = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtHeader = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtWorkType = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtCross1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtLocation = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtStreet = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtPlace = New System.Windows.Forms.TextBox
        Me.Label_PLACE = New System.Windows.Forms.Label
        Me.txtDoneFor = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtCallerPhone = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBox_CallerType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtCaller = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox_County = New System.Windows.Forms.ComboBox
        Me.Label88 = New System.Windows.Forms.Label
        Me.ComboBoxLookup = New System.Windows.Forms.ComboBox
        Me.LabelLookup = New System.Windows.Forms.Label
        Me.ComboBoxUOB = New System.Windows.Forms.ComboBox
        Me.LabelUOB = New System.Windows.Forms.Label
        Me.ComboBoxDatabase = New System.Windows.Forms.ComboBox
        Me.ComboBoxMaxRows = New System.Windows.Forms.ComboBox
        Me.ComboBoxVerified = New System.Windows.Forms.ComboBox
        Me.LabelVerified = New System.Windows.Forms.Label
        Me.Label_Database = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtMember = New System.Windows.Forms.TextBox
        Me.txtTicketPriority = New System.Windows.Forms.TextBox
        Me.btnReset = New System.Windows.Forms.Button
        Me.ComboBox_Member = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.CheckBox_WorkDate = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.DateTimePicker_WorkDate_TO = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker_WorkDate_FROM = New System.Windows.Forms.DateTimePicker
        Me.CheckBox_Completed = New System.Windows.Forms.CheckBox
        Me.txtTicket = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.ComboBox_Operator = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox_Channel = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBox_TicketCategory = New System.Windows.Forms.ComboBox
        Me.ComboBox_TicketPriority = New System.Windows.Forms.ComboBox
        Me.ComboBox_TicketType = New System.Windows.Forms.ComboBox
        Me.Label_CATEGORY = New System.Windows.Forms.Label
        Me.Label86 = New System.Windows.Forms.Label
        Me.Label85 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.DateTimePicker_Completed_TO = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker_Completed_FROM = New System.Windows.Forms.DateTimePicker
        Me.TabPage_COLUMNS = New System.Windows.Forms.TabPage
        Me.LinkLabel_Columns_Check_Default = New System.Windows.Forms.LinkLabel
        Me.LinkLabel_Columns_Check_None = New System.Windows.Forms.LinkLabel
        Me.LinkLabel_Columns_Check_All = New System.Windows.Forms.LinkLabel
        Me.Label15 = New System.Windows.Forms.Label
        Me.ListViewColumns = New System.Windows.Forms.ListView
        Me.TabPage_HELP = New System.Windows.Forms.TabPage
        Me.RichTextBox_HELP = New System.Windows.Forms.RichTextBox
        Me.CheckBoxPreMarked = New System.Windows.Forms.CheckBox
        Me.ComboBoxDepth7ft = New System.Windows.Forms.ComboBox
        Me.Label_Depth = New System.Windows.Forms.Label
        Me.txtBestTime = New System.Windows.Forms.TextBox
        Me.Label_BestTime = New System.Windows.Forms.Label
        Me.Panel_TOP.SuspendLayout()
        Me.Panel_BOTTOM.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_SEARCH.SuspendLayout()
        Me.Panel_GRIDS.SuspendLayout()
        Me.Panel_RESPONSE.SuspendLayout()
        Me.Panel_BOTTOM_FIELDS.SuspendLayout()
        Me.Panel_BOTTOM_CHECKS.SuspendLayout()
        Me.TabPage_COLUMNS.SuspendLayout()
        Me.TabPage_HELP.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_TOP
        '
        Me.Panel_TOP.BackColor = System.Drawing.Color.White
        Me.Panel_TOP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_TOP.Controls.Add(Me.btnCount)
        Me.Panel_TOP.Controls.Add(Me.btnSearch)
        Me.Panel_TOP.Controls.Add(Me.Label_Header)
        Me.Panel_TOP.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_TOP.Location = New System.Drawing.Point(0, 0)
        Me.Panel_TOP.Name = "Panel_TOP"
        Me.Panel_TOP.Size = New System.Drawing.Size(738, 50)
        Me.Panel_TOP.TabIndex = 0
        '
        'btnCount
        '
        Me.btnCount.BackColor = System.Drawing.SystemColors.Control
        Me.btnCount.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.btnCount.Location = New System.Drawing.Point(584, 16)
        Me.btnCount.Name = "btnCount"
        Me.btnCount.Size = New System.Drawing.Size(64, 24)
        Me.btnCount.TabIndex = 1
        Me.btnCount.Text = "&COUNT"
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(656, 8)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(72, 32)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "&SEARCH"
        '
        'Label_Header
        '
        Me.Label_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Header.Location = New System.Drawing.Point(8, 8)
        Me.Label_Header.Name = "Label_Header"
        Me.Label_Header.Size = New System.Drawing.Size(496, 32)
        Me.Label_Header.TabIndex = 0
        Me.Label_Header.Text = "Enter the Ticket Search criteria.  Click the Reset button to reset the search to " & _
            "default values.  Optionally, select the output columns to display."
        Me.Label_Header.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel_BOTTOM
        '
        Me.Panel_BOTTOM.Controls.Add(Me.TabControl1)
        Me.Panel_BOTTOM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_BOTTOM.Location = New System.Drawing.Point(0, 50)
        Me.Panel_BOTTOM.Name = "Panel_BOTTOM"
        Me.Panel_BOTTOM.Size = New System.Drawing.Size(738, 526)
        Me.Panel_BOTTOM.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage_SEARCH)
        Me.TabControl1.Controls.Add(Me.TabPage_COLUMNS)
        Me.TabControl1.Controls.Add(Me.TabPage_HELP)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(738, 526)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabStop = False
        '
        'TabPage_SEARCH
        '
        Me.TabPage_SEARCH.Controls.Add(Me.CheckBoxMeet_VUPS)
        Me.TabPage_SEARCH.Controls.Add(Me.Panel_GRIDS)
        Me.TabPage_SEARCH.Controls.Add(Me.Panel_RESPONSE)
        Me.TabPage_SEARCH.Controls.Add(Me.Panel_BOTTOM_FIELDS)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBoxLookup)
        Me.TabPage_SEARCH.Controls.Add(Me.LabelLookup)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBoxUOB)
        Me.TabPage_SEARCH.Controls.Add(Me.LabelUOB)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBoxDatabase)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBoxMaxRows)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBoxVerified)
        Me.TabPage_SEARCH.Controls.Add(Me.LabelVerified)
        Me.TabPage_SEARCH.Controls.Add(Me.Label_Database)
        Me.TabPage_SEARCH.Controls.Add(Me.Label18)
        Me.TabPage_SEARCH.Controls.Add(Me.txtMember)
        Me.TabPage_SEARCH.Controls.Add(Me.txtTicketPriority)
        Me.TabPage_SEARCH.Controls.Add(Me.btnReset)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_Member)
        Me.TabPage_SEARCH.Controls.Add(Me.Label14)
        Me.TabPage_SEARCH.Controls.Add(Me.CheckBox_WorkDate)
        Me.TabPage_SEARCH.Controls.Add(Me.Label12)
        Me.TabPage_SEARCH.Controls.Add(Me.DateTimePicker_WorkDate_TO)
        Me.TabPage_SEARCH.Controls.Add(Me.DateTimePicker_WorkDate_FROM)
        Me.TabPage_SEARCH.Controls.Add(Me.CheckBox_Completed)
        Me.TabPage_SEARCH.Controls.Add(Me.txtTicket)
        Me.TabPage_SEARCH.Controls.Add(Me.Label10)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_Operator)
        Me.TabPage_SEARCH.Controls.Add(Me.Label2)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_Channel)
        Me.TabPage_SEARCH.Controls.Add(Me.Label1)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_TicketCategory)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_TicketPriority)
        Me.TabPage_SEARCH.Controls.Add(Me.ComboBox_TicketType)
        Me.TabPage_SEARCH.Controls.Add(Me.Label_CATEGORY)
        Me.TabPage_SEARCH.Controls.Add(Me.Label86)
        Me.TabPage_SEARCH.Controls.Add(Me.Label85)
        Me.TabPage_SEARCH.Controls.Add(Me.Label33)
        Me.TabPage_SEARCH.Controls.Add(Me.DateTimePicker_Completed_TO)
        Me.TabPage_SEARCH.Controls.Add(Me.DateTimePicker_Completed_FROM)
        Me.TabPage_SEARCH.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_SEARCH.Name = "TabPage_SEARCH"
        Me.TabPage_SEARCH.Size = New System.Drawing.Size(730, 500)
        Me.TabPage_SEARCH.TabIndex = 0
        Me.TabPage_SEARCH.Text = "Search Criteria"
        '
        'CheckBoxMeet_VUPS
        '
        Me.CheckBoxMeet_VUPS.Checked = True
        Me.CheckBoxMeet_VUPS.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxMeet_VUPS.Location = New System.Drawing.Point(328, 72)
        Me.CheckBoxMeet_VUPS.Name = "CheckBoxMeet_VUPS"
        Me.CheckBoxMeet_VUPS.Size = New System.Drawing.Size(64, 24)
        Me.CheckBoxMeet_VUPS.TabIndex = 3
        Me.CheckBoxMeet_VUPS.Text = "Meet"
        Me.CheckBoxMeet_VUPS.ThreeState = True
        '
        'Panel_GRIDS
        '
        Me.Panel_GRIDS.BackColor = System.Drawing.Color.NavajoWhite
        Me.Panel_GRIDS.Controls.Add(Me.ComboBoxDepth7ft)
        Me.Panel_GRIDS.Controls.Add(Me.Label_Depth)
        Me.Panel_GRIDS.Controls.Add(Me.txtGrids4)
        Me.Panel_GRIDS.Controls.Add(Me.txtGrids3)
        Me.Panel_GRIDS.Controls.Add(Me.txtGrids2)
        Me.Panel_GRIDS.Controls.Add(Me.txtGrids1)
        Me.Panel_GRIDS.Controls.Add(Me.Label13)
        Me.Panel_GRIDS.Location = New System.Drawing.Point(16, 200)
        Me.Panel_GRIDS.Name = "Panel_GRIDS"
        Me.Panel_GRIDS.Size = New System.Drawing.Size(708, 24)
        Me.Panel_GRIDS.TabIndex = 22
        '
        'txtGrids4
        '
        Me.txtGrids4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGrids4.Location = New System.Drawing.Point(416, 0)
        Me.txtGrids4.MaxLength = 18
        Me.txtGrids4.Name = "txtGrids4"
        Me.txtGrids4.Size = New System.Drawing.Size(104, 20)
        Me.txtGrids4.TabIndex = 4
        Me.txtGrids4.Text = ""
        '
        'txtGrids3
        '
        Me.txtGrids3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGrids3.Location = New System.Drawing.Point(304, 0)
        Me.txtGrids3.MaxLength = 18
        Me.txtGrids3.Name = "txtGrids3"
        Me.txtGrids3.Size = New System.Drawing.Size(104, 20)
        Me.txtGrids3.TabIndex = 3
        Me.txtGrids3.Text = ""
        '
        'txtGrids2
        '
        Me.txtGrids2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGrids2.Location = New System.Drawing.Point(192, 0)
        Me.txtGrids2.MaxLength = 18
        Me.txtGrids2.Name = "txtGrids2"
        Me.txtGrids2.Size = New System.Drawing.Size(104, 20)
        Me.txtGrids2.TabIndex = 2
        Me.txtGrids2.Text = ""
        '
        'txtGrids1
        '
        Me.txtGrids1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGrids1.Location = New System.Drawing.Point(80, 0)
        Me.txtGrids1.MaxLength = 18
        Me.txtGrids1.Name = "txtGrids1"
        Me.txtGrids1.Size = New System.Drawing.Size(104, 20)
        Me.txtGrids1.TabIndex = 1
        Me.txtGrids1.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(32, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 20)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Grids"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel_RESPONSE
        '
        Me.Panel_RESPONSE.BackColor = System.Drawing.Color.Tan
        Me.Panel_RESPONSE.Controls.Add(Me.CheckBoxLinkResponseToMember)
        Me.Panel_RESPONSE.Controls.Add(Me.ComboBoxResponse)
        Me.Panel_RESPONSE.Controls.Add(Me.LabelResponse)
        Me.Panel_RESPONSE.Location = New System.Drawing.Point(16, 176)
        Me.Panel_RESPONSE.Name = "Panel_RESPONSE"
        Me.Panel_RESPONSE.Size = New System.Drawing.Size(584, 24)
        Me.Panel_RESPONSE.TabIndex = 21
        '
        'CheckBoxLinkResponseToMember
        '
        Me.CheckBoxLinkResponseToMember.Location = New System.Drawing.Point(416, 2)
        Me.CheckBoxLinkResponseToMember.Name = "CheckBoxLinkResponseToMember"
        Me.CheckBoxLinkResponseToMember.Size = New System.Drawing.Size(160, 16)
        Me.CheckBoxLinkResponseToMember.TabIndex = 2
        Me.CheckBoxLinkResponseToMember.Text = "Link Response to Member"
        '
        'ComboBoxResponse
        '
        Me.ComboBoxResponse.DropDownWidth = 512
        Me.ComboBoxResponse.Location = New System.Drawing.Point(80, 0)
        Me.ComboBoxResponse.MaxDropDownItems = 32
        Me.ComboBoxResponse.Name = "ComboBoxResponse"
        Me.ComboBoxResponse.Size = New System.Drawing.Size(328, 21)
        Me.ComboBoxResponse.TabIndex = 1
        '
        'LabelResponse
        '
        Me.LabelResponse.Location = New System.Drawing.Point(0, 0)
        Me.LabelResponse.Name = "LabelResponse"
        Me.LabelResponse.Size = New System.Drawing.Size(72, 20)
        Me.LabelResponse.TabIndex = 0
        Me.LabelResponse.Text = "Response"
        Me.LabelResponse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel_BOTTOM_FIELDS
        '
        Me.Panel_BOTTOM_FIELDS.BackColor = System.Drawing.Color.NavajoWhite
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtBestTime)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label_BestTime)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtContact)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.LabelContact)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtExtent)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label_Extent)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtLot)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtAddress)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label_Lot)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label22)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtSubdivision)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label21)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Panel_BOTTOM_CHECKS)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtComments)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label_Comments)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCross2)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label17)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtRemarks)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.LabelRemarks)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCompanyPhone)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label20)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtHeader)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label19)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtWorkType)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label16)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCross1)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label8)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtLocation)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label11)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtStreet)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label9)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtPlace)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label_PLACE)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtDoneFor)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label6)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCallerPhone)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label7)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.ComboBox_CallerType)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label5)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCaller)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label4)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.txtCompany)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label3)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.ComboBox_County)
        Me.Panel_BOTTOM_FIELDS.Controls.Add(Me.Label88)
        Me.Panel_BOTTOM_FIELDS.Location = New System.Drawing.Point(8, 224)
        Me.Panel_BOTTOM_FIELDS.Name = "Panel_BOTTOM_FIELDS"
        Me.Panel_BOTTOM_FIELDS.Size = New System.Drawing.Size(712, 272)
        Me.Panel_BOTTOM_FIELDS.TabIndex = 22
        '
        'txtContact
        '
        Me.txtContact.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtContact.Location = New System.Drawing.Point(88, 224)
        Me.txtContact.MaxLength = 80
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(192, 20)
        Me.txtContact.TabIndex = 21
        Me.txtContact.Text = ""
        '
        'LabelContact
        '
        Me.LabelContact.Location = New System.Drawing.Point(8, 224)
        Me.LabelContact.Name = "LabelContact"
        Me.LabelContact.Size = New System.Drawing.Size(72, 20)
        Me.LabelContact.TabIndex = 20
        Me.LabelContact.Text = "Contact"
        Me.LabelContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtExtent
        '
        Me.txtExtent.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtExtent.Location = New System.Drawing.Point(408, 224)
        Me.txtExtent.MaxLength = 64
        Me.txtExtent.Name = "txtExtent"
        Me.txtExtent.Size = New System.Drawing.Size(176, 20)
        Me.txtExtent.TabIndex = 41
        Me.txtExtent.Text = ""
        '
        'Label_Extent
        '
        Me.Label_Extent.Location = New System.Drawing.Point(328, 224)
        Me.Label_Extent.Name = "Label_Extent"
        Me.Label_Extent.Size = New System.Drawing.Size(64, 20)
        Me.Label_Extent.TabIndex = 40
        Me.Label_Extent.Text = "Extent"
        Me.Label_Extent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLot
        '
        Me.txtLot.Location = New System.Drawing.Point(216, 78)
        Me.txtLot.MaxLength = 10
        Me.txtLot.Name = "txtLot"
        Me.txtLot.Size = New System.Drawing.Size(64, 20)
        Me.txtLot.TabIndex = 9
        Me.txtLot.Text = ""
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(88, 78)
        Me.txtAddress.MaxLength = 12
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(88, 20)
        Me.txtAddress.TabIndex = 7
        Me.txtAddress.Text = ""
        '
        'Label_Lot
        '
        Me.Label_Lot.Location = New System.Drawing.Point(184, 78)
        Me.Label_Lot.Name = "Label_Lot"
        Me.Label_Lot.Size = New System.Drawing.Size(24, 24)
        Me.Label_Lot.TabIndex = 8
        Me.Label_Lot.Text = "Lot"
        Me.Label_Lot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 78)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 24)
        Me.Label22.TabIndex = 6
        Me.Label22.Text = "Address"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSubdivision
        '
        Me.txtSubdivision.Location = New System.Drawing.Point(88, 54)
        Me.txtSubdivision.MaxLength = 40
        Me.txtSubdivision.Name = "txtSubdivision"
        Me.txtSubdivision.Size = New System.Drawing.Size(192, 20)
        Me.txtSubdivision.TabIndex = 5
        Me.txtSubdivision.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(16, 54)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(64, 24)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Subdivision"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel_BOTTOM_CHECKS
        '
        Me.Panel_BOTTOM_CHECKS.BackColor = System.Drawing.Color.DarkOrange
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxPreMarked)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxPolygon)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxOnGoing)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxMeet)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxBoring)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxRR)
        Me.Panel_BOTTOM_CHECKS.Controls.Add(Me.CheckBoxBlasting)
        Me.Panel_BOTTOM_CHECKS.Location = New System.Drawing.Point(600, 0)
        Me.Panel_BOTTOM_CHECKS.Name = "Panel_BOTTOM_CHECKS"
        Me.Panel_BOTTOM_CHECKS.Size = New System.Drawing.Size(104, 248)
        Me.Panel_BOTTOM_CHECKS.TabIndex = 0
        '
        'CheckBoxPolygon
        '
        Me.CheckBoxPolygon.Checked = True
        Me.CheckBoxPolygon.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxPolygon.Location = New System.Drawing.Point(8, 176)
        Me.CheckBoxPolygon.Name = "CheckBoxPolygon"
        Me.CheckBoxPolygon.Size = New System.Drawing.Size(80, 16)
        Me.CheckBoxPolygon.TabIndex = 5
        Me.CheckBoxPolygon.Text = "Polygon"
        Me.CheckBoxPolygon.ThreeState = True
        '
        'CheckBoxOnGoing
        '
        Me.CheckBoxOnGoing.Checked = True
        Me.CheckBoxOnGoing.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxOnGoing.Location = New System.Drawing.Point(8, 64)
        Me.CheckBoxOnGoing.Name = "CheckBoxOnGoing"
        Me.CheckBoxOnGoing.Size = New System.Drawing.Size(80, 32)
        Me.CheckBoxOnGoing.TabIndex = 2
        Me.CheckBoxOnGoing.Text = "On-Going Project"
        Me.CheckBoxOnGoing.ThreeState = True
        '
        'CheckBoxMeet
        '
        Me.CheckBoxMeet.Checked = True
        Me.CheckBoxMeet.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxMeet.Location = New System.Drawing.Point(8, 144)
        Me.CheckBoxMeet.Name = "CheckBoxMeet"
        Me.CheckBoxMeet.Size = New System.Drawing.Size(80, 16)
        Me.CheckBoxMeet.TabIndex = 4
        Me.CheckBoxMeet.Text = "Meet"
        Me.CheckBoxMeet.ThreeState = True
        '
        'CheckBoxBoring
        '
        Me.CheckBoxBoring.Checked = True
        Me.CheckBoxBoring.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxBoring.Location = New System.Drawing.Point(8, 40)
        Me.CheckBoxBoring.Name = "CheckBoxBoring"
        Me.CheckBoxBoring.Size = New System.Drawing.Size(80, 16)
        Me.CheckBoxBoring.TabIndex = 1
        Me.CheckBoxBoring.Text = "Boring"
        Me.CheckBoxBoring.ThreeState = True
        '
        'CheckBoxRR
        '
        Me.CheckBoxRR.Checked = True
        Me.CheckBoxRR.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxRR.Location = New System.Drawing.Point(8, 104)
        Me.CheckBoxRR.Name = "CheckBoxRR"
        Me.CheckBoxRR.Size = New System.Drawing.Size(80, 40)
        Me.CheckBoxRR.TabIndex = 3
        Me.CheckBoxRR.Text = "In/Near RR Easement"
        Me.CheckBoxRR.ThreeState = True
        '
        'CheckBoxBlasting
        '
        Me.CheckBoxBlasting.Checked = True
        Me.CheckBoxBlasting.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxBlasting.Location = New System.Drawing.Point(8, 16)
        Me.CheckBoxBlasting.Name = "CheckBoxBlasting"
        Me.CheckBoxBlasting.Size = New System.Drawing.Size(80, 16)
        Me.CheckBoxBlasting.TabIndex = 0
        Me.CheckBoxBlasting.Text = "Blasting"
        Me.CheckBoxBlasting.ThreeState = True
        '
        'txtComments
        '
        Me.txtComments.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtComments.Location = New System.Drawing.Point(408, 198)
        Me.txtComments.MaxLength = 64
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(176, 20)
        Me.txtComments.TabIndex = 39
        Me.txtComments.Text = ""
        '
        'Label_Comments
        '
        Me.Label_Comments.Location = New System.Drawing.Point(328, 198)
        Me.Label_Comments.Name = "Label_Comments"
        Me.Label_Comments.Size = New System.Drawing.Size(64, 20)
        Me.Label_Comments.TabIndex = 38
        Me.Label_Comments.Text = "Comments"
        Me.Label_Comments.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCross2
        '
        Me.txtCross2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCross2.Location = New System.Drawing.Point(88, 150)
        Me.txtCross2.MaxLength = 64
        Me.txtCross2.Name = "txtCross2"
        Me.txtCross2.Size = New System.Drawing.Size(192, 20)
        Me.txtCross2.TabIndex = 15
        Me.txtCross2.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(16, 150)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 20)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "Cross 2"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRemarks
        '
        Me.txtRemarks.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRemarks.Location = New System.Drawing.Point(408, 150)
        Me.txtRemarks.MaxLength = 64
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(176, 20)
        Me.txtRemarks.TabIndex = 35
        Me.txtRemarks.Text = ""
        '
        'LabelRemarks
        '
        Me.LabelRemarks.Location = New System.Drawing.Point(328, 150)
        Me.LabelRemarks.Name = "LabelRemarks"
        Me.LabelRemarks.Size = New System.Drawing.Size(64, 20)
        Me.LabelRemarks.TabIndex = 34
        Me.LabelRemarks.Text = "Remarks"
        Me.LabelRemarks.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCompanyPhone
        '
        Me.txtCompanyPhone.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCompanyPhone.Location = New System.Drawing.Point(408, 30)
        Me.txtCompanyPhone.MaxLength = 12
        Me.txtCompanyPhone.Name = "txtCompanyPhone"
        Me.txtCompanyPhone.Size = New System.Drawing.Size(176, 20)
        Me.txtCompanyPhone.TabIndex = 25
        Me.txtCompanyPhone.Text = ""
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(304, 78)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 20)
        Me.Label20.TabIndex = 28
        Me.Label20.Text = "Caller Phone"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHeader
        '
        Me.txtHeader.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtHeader.Location = New System.Drawing.Point(408, 174)
        Me.txtHeader.MaxLength = 64
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.Size = New System.Drawing.Size(176, 20)
        Me.txtHeader.TabIndex = 37
        Me.txtHeader.Text = ""
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(328, 174)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 20)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "Header"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWorkType
        '
        Me.txtWorkType.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtWorkType.Location = New System.Drawing.Point(408, 126)
        Me.txtWorkType.MaxLength = 80
        Me.txtWorkType.Name = "txtWorkType"
        Me.txtWorkType.Size = New System.Drawing.Size(176, 20)
        Me.txtWorkType.TabIndex = 33
        Me.txtWorkType.Text = ""
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(328, 126)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 20)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "Work Type"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCross1
        '
        Me.txtCross1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCross1.Location = New System.Drawing.Point(88, 126)
        Me.txtCross1.MaxLength = 64
        Me.txtCross1.Name = "txtCross1"
        Me.txtCross1.Size = New System.Drawing.Size(192, 20)
        Me.txtCross1.TabIndex = 13
        Me.txtCross1.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 126)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 20)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Cross 1"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLocation
        '
        Me.txtLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLocation.Location = New System.Drawing.Point(88, 198)
        Me.txtLocation.MaxLength = 80
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(192, 20)
        Me.txtLocation.TabIndex = 19
        Me.txtLocation.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 198)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 20)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Location"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStreet
        '
        Me.txtStreet.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtStreet.Location = New System.Drawing.Point(88, 102)
        Me.txtStreet.MaxLength = 64
        Me.txtStreet.Name = "txtStreet"
        Me.txtStreet.Size = New System.Drawing.Size(192, 20)
        Me.txtStreet.TabIndex = 11
        Me.txtStreet.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 102)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 20)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Street"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPlace
        '
        Me.txtPlace.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPlace.Location = New System.Drawing.Point(88, 30)
        Me.txtPlace.MaxLength = 40
        Me.txtPlace.Name = "txtPlace"
        Me.txtPlace.Size = New System.Drawing.Size(192, 20)
        Me.txtPlace.TabIndex = 3
        Me.txtPlace.Text = ""
        '
        'Label_PLACE
        '
        Me.Label_PLACE.Location = New System.Drawing.Point(16, 30)
        Me.Label_PLACE.Name = "Label_PLACE"
        Me.Label_PLACE.Size = New System.Drawing.Size(64, 20)
        Me.Label_PLACE.TabIndex = 2
        Me.Label_PLACE.Text = "Place"
        Me.Label_PLACE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDoneFor
        '
        Me.txtDoneFor.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDoneFor.Location = New System.Drawing.Point(88, 174)
        Me.txtDoneFor.MaxLength = 40
        Me.txtDoneFor.Name = "txtDoneFor"
        Me.txtDoneFor.Size = New System.Drawing.Size(192, 20)
        Me.txtDoneFor.TabIndex = 17
        Me.txtDoneFor.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 20)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Done For"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCallerPhone
        '
        Me.txtCallerPhone.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCallerPhone.Location = New System.Drawing.Point(408, 78)
        Me.txtCallerPhone.MaxLength = 12
        Me.txtCallerPhone.Name = "txtCallerPhone"
        Me.txtCallerPhone.Size = New System.Drawing.Size(176, 20)
        Me.txtCallerPhone.TabIndex = 29
        Me.txtCallerPhone.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(296, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 20)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Company Phone"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_CallerType
        '
        Me.ComboBox_CallerType.Location = New System.Drawing.Point(408, 102)
        Me.ComboBox_CallerType.Name = "ComboBox_CallerType"
        Me.ComboBox_CallerType.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_CallerType.TabIndex = 31
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(328, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 20)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "Caller Type"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCaller
        '
        Me.txtCaller.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCaller.Location = New System.Drawing.Point(408, 54)
        Me.txtCaller.MaxLength = 40
        Me.txtCaller.Name = "txtCaller"
        Me.txtCaller.Size = New System.Drawing.Size(176, 20)
        Me.txtCaller.TabIndex = 27
        Me.txtCaller.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(328, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 20)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Caller"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCompany
        '
        Me.txtCompany.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCompany.Location = New System.Drawing.Point(408, 6)
        Me.txtCompany.MaxLength = 40
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(176, 20)
        Me.txtCompany.TabIndex = 23
        Me.txtCompany.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(328, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 20)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Company"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_County
        '
        Me.ComboBox_County.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_County.Location = New System.Drawing.Point(88, 6)
        Me.ComboBox_County.MaxDropDownItems = 24
        Me.ComboBox_County.Name = "ComboBox_County"
        Me.ComboBox_County.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox_County.TabIndex = 1
        '
        'Label88
        '
        Me.Label88.Location = New System.Drawing.Point(16, 6)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(64, 20)
        Me.Label88.TabIndex = 0
        Me.Label88.Text = "County"
        Me.Label88.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxLookup
        '
        Me.ComboBoxLookup.Location = New System.Drawing.Point(440, 96)
        Me.ComboBoxLookup.MaxDropDownItems = 16
        Me.ComboBoxLookup.Name = "ComboBoxLookup"
        Me.ComboBoxLookup.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxLookup.TabIndex = 9
        '
        'LabelLookup
        '
        Me.LabelLookup.Location = New System.Drawing.Point(384, 96)
        Me.LabelLookup.Name = "LabelLookup"
        Me.LabelLookup.Size = New System.Drawing.Size(48, 20)
        Me.LabelLookup.TabIndex = 8
        Me.LabelLookup.Text = "Lookup"
        Me.LabelLookup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxUOB
        '
        Me.ComboBoxUOB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUOB.Location = New System.Drawing.Point(248, 152)
        Me.ComboBoxUOB.Name = "ComboBoxUOB"
        Me.ComboBoxUOB.Size = New System.Drawing.Size(80, 21)
        Me.ComboBoxUOB.TabIndex = 21
        '
        'LabelUOB
        '
        Me.LabelUOB.Location = New System.Drawing.Point(200, 152)
        Me.LabelUOB.Name = "LabelUOB"
        Me.LabelUOB.Size = New System.Drawing.Size(40, 20)
        Me.LabelUOB.TabIndex = 20
        Me.LabelUOB.Text = "U/O/B"
        Me.LabelUOB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBoxDatabase
        '
        Me.ComboBoxDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDatabase.Location = New System.Drawing.Point(608, 112)
        Me.ComboBoxDatabase.MaxDropDownItems = 12
        Me.ComboBoxDatabase.Name = "ComboBoxDatabase"
        Me.ComboBoxDatabase.Size = New System.Drawing.Size(112, 21)
        Me.ComboBoxDatabase.TabIndex = 26
        '
        'ComboBoxMaxRows
        '
        Me.ComboBoxMaxRows.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxMaxRows.Location = New System.Drawing.Point(608, 64)
        Me.ComboBoxMaxRows.Name = "ComboBoxMaxRows"
        Me.ComboBoxMaxRows.Size = New System.Drawing.Size(112, 21)
        Me.ComboBoxMaxRows.TabIndex = 24
        '
        'ComboBoxVerified
        '
        Me.ComboBoxVerified.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxVerified.Location = New System.Drawing.Point(440, 120)
        Me.ComboBoxVerified.Name = "ComboBoxVerified"
        Me.ComboBoxVerified.Size = New System.Drawing.Size(96, 21)
        Me.ComboBoxVerified.TabIndex = 17
        '
        'LabelVerified
        '
        Me.LabelVerified.Location = New System.Drawing.Point(376, 120)
        Me.LabelVerified.Name = "LabelVerified"
        Me.LabelVerified.Size = New System.Drawing.Size(56, 20)
        Me.LabelVerified.TabIndex = 15
        Me.LabelVerified.Text = "Verified"
        Me.LabelVerified.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_Database
        '
        Me.Label_Database.Location = New System.Drawing.Point(648, 96)
        Me.Label_Database.Name = "Label_Database"
        Me.Label_Database.Size = New System.Drawing.Size(64, 16)
        Me.Label_Database.TabIndex = 25
        Me.Label_Database.Text = "Database"
        Me.Label_Database.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(664, 48)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 20)
        Me.Label18.TabIndex = 23
        Me.Label18.Text = "Results"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMember
        '
        Me.txtMember.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtMember.Enabled = False
        Me.txtMember.Location = New System.Drawing.Point(640, 160)
        Me.txtMember.MaxLength = 10
        Me.txtMember.Name = "txtMember"
        Me.txtMember.Size = New System.Drawing.Size(72, 20)
        Me.txtMember.TabIndex = 16
        Me.txtMember.Text = ""
        Me.txtMember.Visible = False
        '
        'txtTicketPriority
        '
        Me.txtTicketPriority.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTicketPriority.Enabled = False
        Me.txtTicketPriority.Location = New System.Drawing.Point(640, 136)
        Me.txtTicketPriority.MaxLength = 4
        Me.txtTicketPriority.Name = "txtTicketPriority"
        Me.txtTicketPriority.Size = New System.Drawing.Size(72, 20)
        Me.txtTicketPriority.TabIndex = 11
        Me.txtTicketPriority.Text = ""
        Me.txtTicketPriority.Visible = False
        '
        'btnReset
        '
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Location = New System.Drawing.Point(632, 16)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(88, 21)
        Me.btnReset.TabIndex = 36
        Me.btnReset.Text = "&Reset Form"
        '
        'ComboBox_Member
        '
        Me.ComboBox_Member.Location = New System.Drawing.Point(96, 152)
        Me.ComboBox_Member.MaxDropDownItems = 24
        Me.ComboBox_Member.Name = "ComboBox_Member"
        Me.ComboBox_Member.Size = New System.Drawing.Size(96, 21)
        Me.ComboBox_Member.TabIndex = 19
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 152)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 20)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Member"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox_WorkDate
        '
        Me.CheckBox_WorkDate.Location = New System.Drawing.Point(16, 40)
        Me.CheckBox_WorkDate.Name = "CheckBox_WorkDate"
        Me.CheckBox_WorkDate.Size = New System.Drawing.Size(80, 24)
        Me.CheckBox_WorkDate.TabIndex = 31
        Me.CheckBox_WorkDate.Text = "Work Date"
        Me.CheckBox_WorkDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(272, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 24)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "To"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DateTimePicker_WorkDate_TO
        '
        Me.DateTimePicker_WorkDate_TO.CustomFormat = "ddd, MMM d, yyyy hh:mm tt"
        Me.DateTimePicker_WorkDate_TO.Enabled = False
        Me.DateTimePicker_WorkDate_TO.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_WorkDate_TO.Location = New System.Drawing.Point(296, 40)
        Me.DateTimePicker_WorkDate_TO.Name = "DateTimePicker_WorkDate_TO"
        Me.DateTimePicker_WorkDate_TO.Size = New System.Drawing.Size(176, 20)
        Me.DateTimePicker_WorkDate_TO.TabIndex = 34
        Me.DateTimePicker_WorkDate_TO.Value = New Date(2050, 1, 1, 0, 0, 0, 0)
        '
        'DateTimePicker_WorkDate_FROM
        '
        Me.DateTimePicker_WorkDate_FROM.CustomFormat = "ddd, MMM d, yyyy hh:mm tt"
        Me.DateTimePicker_WorkDate_FROM.Enabled = False
        Me.DateTimePicker_WorkDate_FROM.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_WorkDate_FROM.Location = New System.Drawing.Point(96, 40)
        Me.DateTimePicker_WorkDate_FROM.Name = "DateTimePicker_WorkDate_FROM"
        Me.DateTimePicker_WorkDate_FROM.Size = New System.Drawing.Size(176, 20)
        Me.DateTimePicker_WorkDate_FROM.TabIndex = 32
        Me.DateTimePicker_WorkDate_FROM.Value = New Date(1990, 1, 1, 0, 0, 0, 0)
        '
        'CheckBox_Completed
        '
        Me.CheckBox_Completed.Location = New System.Drawing.Point(16, 16)
        Me.CheckBox_Completed.Name = "CheckBox_Completed"
        Me.CheckBox_Completed.Size = New System.Drawing.Size(80, 24)
        Me.CheckBox_Completed.TabIndex = 27
        Me.CheckBox_Completed.Text = "Completed"
        Me.CheckBox_Completed.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTicket
        '
        Me.txtTicket.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTicket.Location = New System.Drawing.Point(96, 72)
        Me.txtTicket.MaxLength = 20
        Me.txtTicket.Name = "txtTicket"
        Me.txtTicket.TabIndex = 0
        Me.txtTicket.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 20)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Ticket"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_Operator
        '
        Me.ComboBox_Operator.Location = New System.Drawing.Point(248, 120)
        Me.ComboBox_Operator.MaxDropDownItems = 16
        Me.ComboBox_Operator.Name = "ComboBox_Operator"
        Me.ComboBox_Operator.Size = New System.Drawing.Size(128, 21)
        Me.ComboBox_Operator.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(184, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Operator"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_Channel
        '
        Me.ComboBox_Channel.Location = New System.Drawing.Point(96, 120)
        Me.ComboBox_Channel.MaxDropDownItems = 16
        Me.ComboBox_Channel.Name = "ComboBox_Channel"
        Me.ComboBox_Channel.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_Channel.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Channel"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboBox_TicketCategory
        '
        Me.ComboBox_TicketCategory.Location = New System.Drawing.Point(248, 96)
        Me.ComboBox_TicketCategory.MaxDropDownItems = 16
        Me.ComboBox_TicketCategory.Name = "ComboBox_TicketCategory"
        Me.ComboBox_TicketCategory.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_TicketCategory.TabIndex = 7
        '
        'ComboBox_TicketPriority
        '
        Me.ComboBox_TicketPriority.Location = New System.Drawing.Point(96, 96)
        Me.ComboBox_TicketPriority.MaxDropDownItems = 16
        Me.ComboBox_TicketPriority.Name = "ComboBox_TicketPriority"
        Me.ComboBox_TicketPriority.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_TicketPriority.TabIndex = 5
        '
        'ComboBox_TicketType
        '
        Me.ComboBox_TicketType.Location = New System.Drawing.Point(248, 72)
        Me.ComboBox_TicketType.MaxDropDownItems = 16
        Me.ComboBox_TicketType.Name = "ComboBox_TicketType"
        Me.ComboBox_TicketType.Size = New System.Drawing.Size(72, 21)
        Me.ComboBox_TicketType.TabIndex = 2
        '
        'Label_CATEGORY
        '
        Me.Label_CATEGORY.Location = New System.Drawing.Point(184, 96)
        Me.Label_CATEGORY.Name = "Label_CATEGORY"
        Me.Label_CATEGORY.Size = New System.Drawing.Size(56, 20)
        Me.Label_CATEGORY.TabIndex = 6
        Me.Label_CATEGORY.Text = "Category"
        Me.Label_CATEGORY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label86
        '
        Me.Label86.Location = New System.Drawing.Point(16, 96)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(72, 20)
        Me.Label86.TabIndex = 4
        Me.Label86.Text = "Priority"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label85
        '
        Me.Label85.Location = New System.Drawing.Point(200, 72)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(40, 20)
        Me.Label85.TabIndex = 1
        Me.Label85.Text = "Type"
        Me.Label85.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(272, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(24, 24)
        Me.Label33.TabIndex = 29
        Me.Label33.Text = "To"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DateTimePicker_Completed_TO
        '
        Me.DateTimePicker_Completed_TO.CustomFormat = "ddd, MMM d, yyyy hh:mm tt"
        Me.DateTimePicker_Completed_TO.Enabled = False
        Me.DateTimePicker_Completed_TO.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_Completed_TO.Location = New System.Drawing.Point(296, 16)
        Me.DateTimePicker_Completed_TO.Name = "DateTimePicker_Completed_TO"
        Me.DateTimePicker_Completed_TO.Size = New System.Drawing.Size(176, 20)
        Me.DateTimePicker_Completed_TO.TabIndex = 30
        Me.DateTimePicker_Completed_TO.Value = New Date(2050, 1, 1, 0, 0, 0, 0)
        '
        'DateTimePicker_Completed_FROM
        '
        Me.DateTimePicker_Completed_FROM.CustomFormat = "ddd, MMM d, yyyy hh:mm tt"
        Me.DateTimePicker_Completed_FROM.Enabled = False
        Me.DateTimePicker_Completed_FROM.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker_Completed_FROM.Location = New System.Drawing.Point(96, 16)
        Me.DateTimePicker_Completed_FROM.Name = "DateTimePicker_Completed_FROM"
        Me.DateTimePicker_Completed_FROM.Size = New System.Drawing.Size(176, 20)
        Me.DateTimePicker_Completed_FROM.TabIndex = 28
        Me.DateTimePicker_Completed_FROM.Value = New Date(1990, 1, 1, 0, 0, 0, 0)
        '
        'TabPage_COLUMNS
        '
        Me.TabPage_COLUMNS.Controls.Add(Me.LinkLabel_Columns_Check_Default)
        Me.TabPage_COLUMNS.Controls.Add(Me.LinkLabel_Columns_Check_None)
        Me.TabPage_COLUMNS.Controls.Add(Me.LinkLabel_Columns_Check_All)
        Me.TabPage_COLUMNS.Controls.Add(Me.Label15)
        Me.TabPage_COLUMNS.Controls.Add(Me.ListViewColumns)
        Me.TabPage_COLUMNS.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_COLUMNS.Name = "TabPage_COLUMNS"
        Me.TabPage_COLUMNS.Size = New System.Drawing.Size(730, 476)
        Me.TabPage_COLUMNS.TabIndex = 1
        Me.TabPage_COLUMNS.Text = "Output Columns"
        Me.TabPage_COLUMNS.Visible = False
        '
        'LinkLabel_Columns_Check_Default
        '
        Me.LinkLabel_Columns_Check_Default.AutoSize = True
        Me.LinkLabel_Columns_Check_Default.Location = New System.Drawing.Point(496, 32)
        Me.LinkLabel_Columns_Check_Default.Name = "LinkLabel_Columns_Check_Default"
        Me.LinkLabel_Columns_Check_Default.Size = New System.Drawing.Size(46, 16)
        Me.LinkLabel_Columns_Check_Default.TabIndex = 99
        Me.LinkLabel_Columns_Check_Default.TabStop = True
        Me.LinkLabel_Columns_Check_Default.Text = "Defaults"
        '
        'LinkLabel_Columns_Check_None
        '
        Me.LinkLabel_Columns_Check_None.AutoSize = True
        Me.LinkLabel_Columns_Check_None.Location = New System.Drawing.Point(552, 32)
        Me.LinkLabel_Columns_Check_None.Name = "LinkLabel_Columns_Check_None"
        Me.LinkLabel_Columns_Check_None.Size = New System.Drawing.Size(66, 16)
        Me.LinkLabel_Columns_Check_None.TabIndex = 98
        Me.LinkLabel_Columns_Check_None.TabStop = True
        Me.LinkLabel_Columns_Check_None.Text = "Check None"
        '
        'LinkLabel_Columns_Check_All
        '
        Me.LinkLabel_Columns_Check_All.AutoSize = True
        Me.LinkLabel_Columns_Check_All.Location = New System.Drawing.Point(624, 32)
        Me.LinkLabel_Columns_Check_All.Name = "LinkLabel_Columns_Check_All"
        Me.LinkLabel_Columns_Check_All.Size = New System.Drawing.Size(52, 16)
        Me.LinkLabel_Columns_Check_All.TabIndex = 97
        Me.LinkLabel_Columns_Check_All.TabStop = True
        Me.LinkLabel_Columns_Check_All.Text = "Check All"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(16, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(272, 32)
        Me.Label15.TabIndex = 51
        Me.Label15.Text = "Select the output columns to display.  Ticket Number and Revision are always disp" & _
            "layed first."
        '
        'ListViewColumns
        '
        Me.ListViewColumns.CheckBoxes = True
        Me.ListViewColumns.Columns.Add("Output Column", 650, System.Windows.Forms.HorizontalAlignment.Left)
        Me.ListViewColumns.FullRowSelect = True
        Me.ListViewColumns.GridLines = True
        Me.ListViewColumns.HideSelection = False
        Me.ListViewColumns.Location = New System.Drawing.Point(13, 56)
        Me.ListViewColumns.MultiSelect = False
        Me.ListViewColumns.Name = "ListViewColumns"
        Me.ListViewColumns.Size = New System.Drawing.Size(672, 368)
        Me.ListViewColumns.TabIndex = 50
        Me.ListViewColumns.View = System.Windows.Forms.View.Details
        '
        'TabPage_HELP
        '
        Me.TabPage_HELP.Controls.Add(Me.RichTextBox_HELP)
        Me.TabPage_HELP.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_HELP.Name = "TabPage_HELP"
        Me.TabPage_HELP.Size = New System.Drawing.Size(730, 476)
        Me.TabPage_HELP.TabIndex = 2
        Me.TabPage_HELP.Text = "Help"
        '
        'RichTextBox_HELP
        '
        Me.RichTextBox_HELP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_HELP.Location = New System.Drawing.Point(8, 8)
        Me.RichTextBox_HELP.Name = "RichTextBox_HELP"
        Me.RichTextBox_HELP.ReadOnly = True
        Me.RichTextBox_HELP.Size = New System.Drawing.Size(712, 464)
        Me.RichTextBox_HELP.TabIndex = 0
        Me.RichTextBox_HELP.Text = ""
        '
        'CheckBoxPreMarked
        '
        Me.CheckBoxPreMarked.Checked = True
        Me.CheckBoxPreMarked.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.CheckBoxPreMarked.Location = New System.Drawing.Point(8, 208)
        Me.CheckBoxPreMarked.Name = "CheckBoxPreMarked"
        Me.CheckBoxPreMarked.Size = New System.Drawing.Size(80, 16)
        Me.CheckBoxPreMarked.TabIndex = 6
        Me.CheckBoxPreMarked.Text = "Premarked"
        Me.CheckBoxPreMarked.ThreeState = True
        '
        'ComboBoxDepth7ft
        '
        Me.ComboBoxDepth7ft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDepth7ft.Location = New System.Drawing.Point(616, 2)
        Me.ComboBoxDepth7ft.MaxDropDownItems = 16
        Me.ComboBoxDepth7ft.Name = "ComboBoxDepth7ft"
        Me.ComboBoxDepth7ft.Size = New System.Drawing.Size(88, 21)
        Me.ComboBoxDepth7ft.TabIndex = 40
        '
        'Label_Depth
        '
        Me.Label_Depth.Location = New System.Drawing.Point(536, 2)
        Me.Label_Depth.Name = "Label_Depth"
        Me.Label_Depth.Size = New System.Drawing.Size(72, 20)
        Me.Label_Depth.TabIndex = 39
        Me.Label_Depth.Text = "Depth > 7ft"
        Me.Label_Depth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBestTime
        '
        Me.txtBestTime.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtBestTime.Location = New System.Drawing.Point(408, 248)
        Me.txtBestTime.MaxLength = 64
        Me.txtBestTime.Name = "txtBestTime"
        Me.txtBestTime.Size = New System.Drawing.Size(176, 20)
        Me.txtBestTime.TabIndex = 43
        Me.txtBestTime.Text = ""
        '
        'Label_BestTime
        '
        Me.Label_BestTime.Location = New System.Drawing.Point(328, 248)
        Me.Label_BestTime.Name = "Label_BestTime"
        Me.Label_BestTime.Size = New System.Drawing.Size(64, 20)
        Me.Label_BestTime.TabIndex = 42
        Me.Label_BestTime.Text = "Best Time"
        Me.Label_BestTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormSearch
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(738, 576)
        Me.Controls.Add(Me.Panel_BOTTOM)
        Me.Controls.Add(Me.Panel_TOP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TICKET SEARCH   [DataSource]"
        Me.Panel_TOP.ResumeLayout(False)
        Me.Panel_BOTTOM.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_SEARCH.ResumeLayout(False)
        Me.Panel_GRIDS.ResumeLayout(False)
        Me.Panel_RESPONSE.ResumeLayout(False)
        Me.Panel_BOTTOM_FIELDS.ResumeLayout(False)
        Me.Panel_BOTTOM_CHECKS.ResumeLayout(False)
        Me.TabPage_COLUMNS.ResumeLayout(False)
        Me.TabPage_HELP.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
