Partial Class FormQueryInfoDlg
    Inherits System.Windows.Forms.Form

    '
    ' Clean up any resources being used.
    '
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    '
    ' Required method for Designer support - do not modify
    ' the contents of this method with the code editor.
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSearchLimit_E = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSearchLimit_A = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtMemberAccess = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtChannel = New System.Windows.Forms.TextBox
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Label_GroupChan = New System.Windows.Forms.Label
        Me.ListViewRules = New System.Windows.Forms.ListView
        Me.LinkLabel_RefreshRules = New System.Windows.Forms.LinkLabel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.txtQuery = New System.Windows.Forms.TextBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label_TicketsByDay = New System.Windows.Forms.Label
        Me.ListViewTicketsByDay = New System.Windows.Forms.ListView
        Me.LinkLabelCountTickets = New System.Windows.Forms.LinkLabel
        Me.ListViewTicketsByMonth = New System.Windows.Forms.ListView
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.txtLanletraINI = New System.Windows.Forms.TextBox
        Me.ListBoxAccess = New System.Windows.Forms.ListBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(514, 336)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListBoxAccess)
        Me.TabPage1.Controls.Add(Me.txtCompany)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtSearchLimit_E)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtSearchLimit_A)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtMemberAccess)
        Me.TabPage1.Controls.Add(Me.txtPhone)
        Me.TabPage1.Controls.Add(Me.txtChannel)
        Me.TabPage1.Controls.Add(Me.txtGroup)
        Me.TabPage1.Controls.Add(Me.txtUser)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(506, 310)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "User"
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(104, 72)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(392, 20)
        Me.txtCompany.TabIndex = 8
        Me.txtCompany.Text = ""
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 20)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Company"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 248)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 20)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Effective"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSearchLimit_E
        '
        Me.txtSearchLimit_E.Location = New System.Drawing.Point(104, 248)
        Me.txtSearchLimit_E.Name = "txtSearchLimit_E"
        Me.txtSearchLimit_E.ReadOnly = True
        Me.txtSearchLimit_E.Size = New System.Drawing.Size(152, 20)
        Me.txtSearchLimit_E.TabIndex = 15
        Me.txtSearchLimit_E.Text = ""
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 224)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Actual"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSearchLimit_A
        '
        Me.txtSearchLimit_A.Location = New System.Drawing.Point(104, 224)
        Me.txtSearchLimit_A.Name = "txtSearchLimit_A"
        Me.txtSearchLimit_A.ReadOnly = True
        Me.txtSearchLimit_A.Size = New System.Drawing.Size(152, 20)
        Me.txtSearchLimit_A.TabIndex = 13
        Me.txtSearchLimit_A.Text = ""
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(104, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 20)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Search Limit"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMemberAccess
        '
        Me.txtMemberAccess.Location = New System.Drawing.Point(104, 96)
        Me.txtMemberAccess.Multiline = True
        Me.txtMemberAccess.Name = "txtMemberAccess"
        Me.txtMemberAccess.ReadOnly = True
        Me.txtMemberAccess.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMemberAccess.Size = New System.Drawing.Size(392, 96)
        Me.txtMemberAccess.TabIndex = 10
        Me.txtMemberAccess.Text = ""
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(368, 40)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.ReadOnly = True
        Me.txtPhone.Size = New System.Drawing.Size(128, 20)
        Me.txtPhone.TabIndex = 6
        Me.txtPhone.Text = ""
        '
        'txtChannel
        '
        Me.txtChannel.Location = New System.Drawing.Point(368, 16)
        Me.txtChannel.Name = "txtChannel"
        Me.txtChannel.ReadOnly = True
        Me.txtChannel.Size = New System.Drawing.Size(56, 20)
        Me.txtChannel.TabIndex = 4
        Me.txtChannel.Text = ""
        '
        'txtGroup
        '
        Me.txtGroup.Location = New System.Drawing.Point(104, 40)
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.ReadOnly = True
        Me.txtGroup.Size = New System.Drawing.Size(168, 20)
        Me.txtGroup.TabIndex = 2
        Me.txtGroup.Text = ""
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(104, 16)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.ReadOnly = True
        Me.txtUser.Size = New System.Drawing.Size(168, 20)
        Me.txtUser.TabIndex = 0
        Me.txtUser.Text = ""
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 24)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Member Access"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(280, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Phone"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(280, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Channel"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Group"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "User"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label_GroupChan)
        Me.TabPage3.Controls.Add(Me.ListViewRules)
        Me.TabPage3.Controls.Add(Me.LinkLabel_RefreshRules)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(506, 310)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "SearchLimit Rules"
        '
        'Label_GroupChan
        '
        Me.Label_GroupChan.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_GroupChan.Location = New System.Drawing.Point(16, 8)
        Me.Label_GroupChan.Name = "Label_GroupChan"
        Me.Label_GroupChan.Size = New System.Drawing.Size(336, 24)
        Me.Label_GroupChan.TabIndex = 2
        Me.Label_GroupChan.Text = "Group: ABC     Chan: 123"
        Me.Label_GroupChan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListViewRules
        '
        Me.ListViewRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewRules.HideSelection = False
        Me.ListViewRules.Location = New System.Drawing.Point(16, 40)
        Me.ListViewRules.MultiSelect = False
        Me.ListViewRules.Name = "ListViewRules"
        Me.ListViewRules.Size = New System.Drawing.Size(474, 258)
        Me.ListViewRules.TabIndex = 1
        Me.ListViewRules.View = System.Windows.Forms.View.Details
        '
        'LinkLabel_RefreshRules
        '
        Me.LinkLabel_RefreshRules.Location = New System.Drawing.Point(360, 8)
        Me.LinkLabel_RefreshRules.Name = "LinkLabel_RefreshRules"
        Me.LinkLabel_RefreshRules.Size = New System.Drawing.Size(96, 16)
        Me.LinkLabel_RefreshRules.TabIndex = 0
        Me.LinkLabel_RefreshRules.TabStop = True
        Me.LinkLabel_RefreshRules.Text = "&Refresh Rules"
        Me.LinkLabel_RefreshRules.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtQuery)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(506, 310)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Query"
        '
        'txtQuery
        '
        Me.txtQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuery.Location = New System.Drawing.Point(0, 0)
        Me.txtQuery.Multiline = True
        Me.txtQuery.Name = "txtQuery"
        Me.txtQuery.ReadOnly = True
        Me.txtQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtQuery.Size = New System.Drawing.Size(506, 310)
        Me.txtQuery.TabIndex = 24
        Me.txtQuery.Text = ""
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.Label_TicketsByDay)
        Me.TabPage4.Controls.Add(Me.ListViewTicketsByDay)
        Me.TabPage4.Controls.Add(Me.LinkLabelCountTickets)
        Me.TabPage4.Controls.Add(Me.ListViewTicketsByMonth)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(506, 310)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Tickets"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 16)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Tickets by Month"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label_TicketsByDay
        '
        Me.Label_TicketsByDay.Location = New System.Drawing.Point(248, 16)
        Me.Label_TicketsByDay.Name = "Label_TicketsByDay"
        Me.Label_TicketsByDay.Size = New System.Drawing.Size(80, 16)
        Me.Label_TicketsByDay.TabIndex = 4
        Me.Label_TicketsByDay.Text = "Tickets by Day"
        Me.Label_TicketsByDay.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListViewTicketsByDay
        '
        Me.ListViewTicketsByDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListViewTicketsByDay.FullRowSelect = True
        Me.ListViewTicketsByDay.GridLines = True
        Me.ListViewTicketsByDay.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewTicketsByDay.HideSelection = False
        Me.ListViewTicketsByDay.Location = New System.Drawing.Point(248, 40)
        Me.ListViewTicketsByDay.MultiSelect = False
        Me.ListViewTicketsByDay.Name = "ListViewTicketsByDay"
        Me.ListViewTicketsByDay.Size = New System.Drawing.Size(192, 258)
        Me.ListViewTicketsByDay.TabIndex = 2
        Me.ListViewTicketsByDay.View = System.Windows.Forms.View.Details
        '
        'LinkLabelCountTickets
        '
        Me.LinkLabelCountTickets.Location = New System.Drawing.Point(376, 8)
        Me.LinkLabelCountTickets.Name = "LinkLabelCountTickets"
        Me.LinkLabelCountTickets.Size = New System.Drawing.Size(80, 16)
        Me.LinkLabelCountTickets.TabIndex = 1
        Me.LinkLabelCountTickets.TabStop = True
        Me.LinkLabelCountTickets.Text = "Count Tickets"
        Me.LinkLabelCountTickets.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ListViewTicketsByMonth
        '
        Me.ListViewTicketsByMonth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListViewTicketsByMonth.FullRowSelect = True
        Me.ListViewTicketsByMonth.GridLines = True
        Me.ListViewTicketsByMonth.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewTicketsByMonth.HideSelection = False
        Me.ListViewTicketsByMonth.Location = New System.Drawing.Point(24, 40)
        Me.ListViewTicketsByMonth.MultiSelect = False
        Me.ListViewTicketsByMonth.Name = "ListViewTicketsByMonth"
        Me.ListViewTicketsByMonth.Size = New System.Drawing.Size(192, 258)
        Me.ListViewTicketsByMonth.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewTicketsByMonth.TabIndex = 0
        Me.ListViewTicketsByMonth.View = System.Windows.Forms.View.Details
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.txtLanletraINI)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(506, 310)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "INI"
        '
        'txtLanletraINI
        '
        Me.txtLanletraINI.AcceptsReturn = True
        Me.txtLanletraINI.BackColor = System.Drawing.Color.White
        Me.txtLanletraINI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLanletraINI.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLanletraINI.Location = New System.Drawing.Point(0, 0)
        Me.txtLanletraINI.Multiline = True
        Me.txtLanletraINI.Name = "txtLanletraINI"
        Me.txtLanletraINI.ReadOnly = True
        Me.txtLanletraINI.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLanletraINI.Size = New System.Drawing.Size(506, 310)
        Me.txtLanletraINI.TabIndex = 0
        Me.txtLanletraINI.Text = ""
        Me.txtLanletraINI.WordWrap = False
        '
        'ListBoxAccess
        '
        Me.ListBoxAccess.Location = New System.Drawing.Point(264, 200)
        Me.ListBoxAccess.Name = "ListBoxAccess"
        Me.ListBoxAccess.Size = New System.Drawing.Size(232, 95)
        Me.ListBoxAccess.TabIndex = 20
        '
        'FormQueryInfoDlg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(514, 336)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "FormQueryInfoDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User Query Information"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMemberAccess As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel_RefreshRules As System.Windows.Forms.LinkLabel
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtChannel As System.Windows.Forms.TextBox
    Friend WithEvents txtGroup As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSearchLimit_E As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSearchLimit_A As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtQuery As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ListViewRules As System.Windows.Forms.ListView
    Friend WithEvents Label_GroupChan As System.Windows.Forms.Label
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ListViewTicketsByMonth As System.Windows.Forms.ListView
    Friend WithEvents LinkLabelCountTickets As System.Windows.Forms.LinkLabel
    Friend WithEvents ListViewTicketsByDay As System.Windows.Forms.ListView
    Friend WithEvents Label_TicketsByDay As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents txtLanletraINI As System.Windows.Forms.TextBox
    Friend WithEvents ListBoxAccess As System.Windows.Forms.ListBox

End Class
