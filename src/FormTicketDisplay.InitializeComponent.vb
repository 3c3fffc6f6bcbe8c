Option Strict Off
Option Explicit On 

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel_TOP = New System.Windows.Forms.Panel
        Me.btnSaveTicket = New System.Windows.Forms.Button
        Me.btnPrintTicket = New System.Windows.Forms.Button
        Me.TabControlTicket = New System.Windows.Forms.TabControl
        Me.TabPage_Ticket = New System.Windows.Forms.TabPage
        Me.CheckBoxShowMemberDeliveries = New System.Windows.Forms.CheckBox
        Me.CheckBoxShowMemberContacts = New System.Windows.Forms.CheckBox
        Me.CheckBoxShowTicketDetails = New System.Windows.Forms.CheckBox
        Me.txtTicket = New System.Windows.Forms.TextBox
        Me.TabPage_Verifies = New System.Windows.Forms.TabPage
        Me.ListViewVerifies = New System.Windows.Forms.ListView
        Me.TabPage_Updates = New System.Windows.Forms.TabPage
        Me.ListViewUpdates = New System.Windows.Forms.ListView
        Me.TabPage_Comments = New System.Windows.Forms.TabPage
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.TabPage_RENREREL_Remarks = New System.Windows.Forms.TabPage
        Me.txtRemarksRENREREL = New System.Windows.Forms.TextBox
        Me.TabPage_Members = New System.Windows.Forms.TabPage
        Me.ListViewMembers = New System.Windows.Forms.ListView
        Me.TabPage_Polygons = New System.Windows.Forms.TabPage
        Me.ListViewPolygons = New System.Windows.Forms.ListView
        Me.TabPage_Deliveries = New System.Windows.Forms.TabPage
        Me.ListViewDeliveries = New System.Windows.Forms.ListView
        Me.TabPage_Responses = New System.Windows.Forms.TabPage
        Me.ListViewResponses = New System.Windows.Forms.ListView
        Me.ListViewResponseTypes = New System.Windows.Forms.ListView
        Me.TabPage_Appointments = New System.Windows.Forms.TabPage
        Me.ListViewAppointments = New System.Windows.Forms.ListView
        Me.TabPage_Map = New System.Windows.Forms.TabPage
        Me.btnRefreshMap = New System.Windows.Forms.Button
        Me.Map = New System.Windows.Forms.PictureBox
        Me.Panel_MAP_BOTTOM = New System.Windows.Forms.Panel
        Me.btnDistance = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.BtnZoomIn = New System.Windows.Forms.Button
        Me.btnZoomOut = New System.Windows.Forms.Button
        Me.btnArea = New System.Windows.Forms.Button
        Me.btnGridZoom = New System.Windows.Forms.Button
        Me.btnCounty = New System.Windows.Forms.Button
        Me.btnAlt1 = New System.Windows.Forms.Button
        Me.btnAlt2 = New System.Windows.Forms.Button
        Me.btnAlt3 = New System.Windows.Forms.Button
        Me.btnAlt4 = New System.Windows.Forms.Button
        Me.btnAlt5 = New System.Windows.Forms.Button
        Me.btnGrids = New System.Windows.Forms.Button
        Me.btnStreet = New System.Windows.Forms.Button
        Me.btnStreets = New System.Windows.Forms.Button
        Me.btnPlace = New System.Windows.Forms.Button
        Me.btnCross = New System.Windows.Forms.Button
        Me.btnBullseye = New System.Windows.Forms.Button
        Me.btnNear = New System.Windows.Forms.Button
        Me.btnMove = New System.Windows.Forms.Button
        Me.btnPoint = New System.Windows.Forms.Button
        Me.btnDisplayLatLong = New System.Windows.Forms.Button
        Me.btnInterGet = New System.Windows.Forms.Button
        Me.Panel_MAP_LEFT = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabFind = New System.Windows.Forms.TabPage
        Me.Streets = New System.Windows.Forms.ListBox
        Me.btnFindStreet = New System.Windows.Forms.Button
        Me.btnFindCross = New System.Windows.Forms.Button
        Me.btnCopyStreet = New System.Windows.Forms.Button
        Me.btnCopyCross = New System.Windows.Forms.Button
        Me.tabParcel = New System.Windows.Forms.TabPage
        Me.ParcelList = New System.Windows.Forms.ListBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtParcelOwner = New System.Windows.Forms.TextBox
        Me.btnParcelShow = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtParcelName = New System.Windows.Forms.TextBox
        Me.txtParcelClass = New System.Windows.Forms.TextBox
        Me.btnParcelInfo = New System.Windows.Forms.Button
        Me.txtParcelSearch = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.btnParcelSearch = New System.Windows.Forms.Button
        Me.btnParcelFind = New System.Windows.Forms.Button
        Me.btnOwner = New System.Windows.Forms.Button
        Me.btnParcelCopyFromStreet = New System.Windows.Forms.Button
        Me.btnParcelUse = New System.Windows.Forms.Button
        Me.btnParcelHide = New System.Windows.Forms.Button
        Me.tabSearch = New System.Windows.Forms.TabPage
        Me.btnCopyStreet2 = New System.Windows.Forms.Button
        Me.btnCopyCross2 = New System.Windows.Forms.Button
        Me.Streets2 = New System.Windows.Forms.ListBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.Searches = New System.Windows.Forms.ListBox
        Me.Search = New System.Windows.Forms.TextBox
        Me.btnCopyFromStreet = New System.Windows.Forms.Button
        Me.btnCopyFromCross = New System.Windows.Forms.Button
        Me.tabIntersection = New System.Windows.Forms.TabPage
        Me.Intersections = New System.Windows.Forms.ListBox
        Me.btnFindIntersect = New System.Windows.Forms.Button
        Me.btnSearchIntersection = New System.Windows.Forms.Button
        Me.btnCopyIntesection = New System.Windows.Forms.Button
        Me.tabGrid = New System.Windows.Forms.TabPage
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnGridFind = New System.Windows.Forms.Button
        Me.GridList = New System.Windows.Forms.ListBox
        Me.btnGridSearch = New System.Windows.Forms.Button
        Me.GridSearch = New System.Windows.Forms.TextBox
        Me.lstGridsSelected = New System.Windows.Forms.ListBox
        Me.btnGridsSelectedClear = New System.Windows.Forms.Button
        Me.btnGridAdd = New System.Windows.Forms.Button
        Me.btnGridDelete = New System.Windows.Forms.Button
        Me.btnGridSearchAdd = New System.Windows.Forms.Button
        Me.tabPlace = New System.Windows.Forms.TabPage
        Me.btnPlaceFind = New System.Windows.Forms.Button
        Me.PlaceList = New System.Windows.Forms.ListBox
        Me.btnPlaceSearch = New System.Windows.Forms.Button
        Me.PlaceSearch = New System.Windows.Forms.TextBox
        Me.btnCopyFromPlace = New System.Windows.Forms.Button
        Me.btnCopyToPlace = New System.Windows.Forms.Button
        Me.tabLatLong = New System.Windows.Forms.TabPage
        Me.btnJumpToLatLong = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.JumpToLat = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.JumpToLong = New System.Windows.Forms.TextBox
        Me.btnJumpToLatLongClear = New System.Windows.Forms.Button
        Me.btnJumpToLatLongRemove = New System.Windows.Forms.Button
        Me.tabRRMarkers = New System.Windows.Forms.TabPage
        Me.btnRRFind = New System.Windows.Forms.Button
        Me.RRMarkerList = New System.Windows.Forms.ListBox
        Me.btnRRSearch = New System.Windows.Forms.Button
        Me.txtRRSearch = New System.Windows.Forms.TextBox
        Me.btnRRShow = New System.Windows.Forms.Button
        Me.tabLocation = New System.Windows.Forms.TabPage
        Me.tktLocation = New System.Windows.Forms.TextBox
        Me.tabImage = New System.Windows.Forms.TabPage
        Me.btnImageShowVGIN = New System.Windows.Forms.Button
        Me.cbOrthoStreets = New System.Windows.Forms.CheckBox
        Me.btnImageColorReset = New System.Windows.Forms.Button
        Me.txtImageTransparency = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtImageRed = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.tbImageRed = New System.Windows.Forms.TrackBar
        Me.Label17 = New System.Windows.Forms.Label
        Me.tbImageGreen = New System.Windows.Forms.TrackBar
        Me.Label18 = New System.Windows.Forms.Label
        Me.tbImageBlue = New System.Windows.Forms.TrackBar
        Me.lbl235243 = New System.Windows.Forms.Label
        Me.tbImageGamma = New System.Windows.Forms.TrackBar
        Me.txtImageGreen = New System.Windows.Forms.TextBox
        Me.txtImageBlue = New System.Windows.Forms.TextBox
        Me.txtImageGamma = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tbImageTransparency = New System.Windows.Forms.TrackBar
        Me.btnImageShow = New System.Windows.Forms.Button
        Me.btnImageHide = New System.Windows.Forms.Button
        Me.tabMembers = New System.Windows.Forms.TabPage
        Me.Label_Map_LimitedMemberDataAccess = New System.Windows.Forms.Label
        Me.lvMembers = New System.Windows.Forms.ListView
        Me.Label19 = New System.Windows.Forms.Label
        Me.btnMemberClear = New System.Windows.Forms.Button
        Me.btnGetMembers = New System.Windows.Forms.Button
        Me.grpLookup = New System.Windows.Forms.GroupBox
        Me.btnRestore = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Cross = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Address = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Street = New System.Windows.Forms.TextBox
        Me.State = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSwap = New System.Windows.Forms.Button
        Me.County = New System.Windows.Forms.TextBox
        Me.Place = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDocumentTicket = New System.Drawing.Printing.PrintDocument
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.btnVoiceRecording = New System.Windows.Forms.Button
        Me.Label_RecordingTime = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel_TOP.SuspendLayout()
        Me.TabControlTicket.SuspendLayout()
        Me.TabPage_Ticket.SuspendLayout()
        Me.TabPage_Verifies.SuspendLayout()
        Me.TabPage_Updates.SuspendLayout()
        Me.TabPage_Comments.SuspendLayout()
        Me.TabPage_RENREREL_Remarks.SuspendLayout()
        Me.TabPage_Members.SuspendLayout()
        Me.TabPage_Polygons.SuspendLayout()
        Me.TabPage_Deliveries.SuspendLayout()
        Me.TabPage_Responses.SuspendLayout()
        Me.TabPage_Appointments.SuspendLayout()
        Me.TabPage_Map.SuspendLayout()
        Me.Panel_MAP_BOTTOM.SuspendLayout()
        Me.Panel_MAP_LEFT.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabFind.SuspendLayout()
        Me.tabParcel.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.tabIntersection.SuspendLayout()
        Me.tabGrid.SuspendLayout()
        Me.tabPlace.SuspendLayout()
        Me.tabLatLong.SuspendLayout()
        Me.tabRRMarkers.SuspendLayout()
        Me.tabLocation.SuspendLayout()
        Me.tabImage.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tbImageRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbImageGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbImageBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbImageGamma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbImageTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMembers.SuspendLayout()
        Me.grpLookup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_TOP
        '
        Me.Panel_TOP.Controls.Add(Me.Label_RecordingTime)
        Me.Panel_TOP.Controls.Add(Me.btnVoiceRecording)
        Me.Panel_TOP.Controls.Add(Me.btnSaveTicket)
        Me.Panel_TOP.Controls.Add(Me.btnPrintTicket)
        Me.Panel_TOP.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_TOP.Location = New System.Drawing.Point(0, 0)
        Me.Panel_TOP.Name = "Panel_TOP"
        Me.Panel_TOP.Size = New System.Drawing.Size(920, 40)
        Me.Panel_TOP.TabIndex = 0
        '
        'btnSaveTicket
        '
        Me.btnSaveTicket.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveTicket.Location = New System.Drawing.Point(784, 8)
        Me.btnSaveTicket.Name = "btnSaveTicket"
        Me.btnSaveTicket.Size = New System.Drawing.Size(56, 24)
        Me.btnSaveTicket.TabIndex = 1
        Me.btnSaveTicket.Text = "&Save"
        '
        'btnPrintTicket
        '
        Me.btnPrintTicket.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintTicket.Location = New System.Drawing.Point(848, 8)
        Me.btnPrintTicket.Name = "btnPrintTicket"
        Me.btnPrintTicket.Size = New System.Drawing.Size(64, 24)
        Me.btnPrintTicket.TabIndex = 0
        Me.btnPrintTicket.Text = "&Print"
        '
        'TabControlTicket
        '
        Me.TabControlTicket.Controls.Add(Me.TabPage_Ticket)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Verifies)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Updates)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Comments)
        Me.TabControlTicket.Controls.Add(Me.TabPage_RENREREL_Remarks)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Members)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Polygons)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Deliveries)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Responses)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Appointments)
        Me.TabControlTicket.Controls.Add(Me.TabPage_Map)
        Me.TabControlTicket.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlTicket.Location = New System.Drawing.Point(0, 40)
        Me.TabControlTicket.Name = "TabControlTicket"
        Me.TabControlTicket.SelectedIndex = 0
        Me.TabControlTicket.Size = New System.Drawing.Size(920, 590)
        Me.TabControlTicket.TabIndex = 1
        '
        'TabPage_Ticket
        '
        Me.TabPage_Ticket.Controls.Add(Me.CheckBoxShowMemberDeliveries)
        Me.TabPage_Ticket.Controls.Add(Me.CheckBoxShowMemberContacts)
        Me.TabPage_Ticket.Controls.Add(Me.CheckBoxShowTicketDetails)
        Me.TabPage_Ticket.Controls.Add(Me.txtTicket)
        Me.TabPage_Ticket.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage_Ticket.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Ticket.Name = "TabPage_Ticket"
        Me.TabPage_Ticket.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Ticket.TabIndex = 0
        Me.TabPage_Ticket.Text = "Ticket"
        '
        'CheckBoxShowMemberDeliveries
        '
        Me.CheckBoxShowMemberDeliveries.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxShowMemberDeliveries.Location = New System.Drawing.Point(176, 8)
        Me.CheckBoxShowMemberDeliveries.Name = "CheckBoxShowMemberDeliveries"
        Me.CheckBoxShowMemberDeliveries.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxShowMemberDeliveries.TabIndex = 2
        Me.CheckBoxShowMemberDeliveries.Text = "Include Deliveries"
        '
        'CheckBoxShowMemberContacts
        '
        Me.CheckBoxShowMemberContacts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxShowMemberContacts.Location = New System.Drawing.Point(312, 8)
        Me.CheckBoxShowMemberContacts.Name = "CheckBoxShowMemberContacts"
        Me.CheckBoxShowMemberContacts.Size = New System.Drawing.Size(152, 16)
        Me.CheckBoxShowMemberContacts.TabIndex = 3
        Me.CheckBoxShowMemberContacts.Text = "Show Member Contacts"
        '
        'CheckBoxShowTicketDetails
        '
        Me.CheckBoxShowTicketDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxShowTicketDetails.Location = New System.Drawing.Point(16, 8)
        Me.CheckBoxShowTicketDetails.Name = "CheckBoxShowTicketDetails"
        Me.CheckBoxShowTicketDetails.Size = New System.Drawing.Size(152, 16)
        Me.CheckBoxShowTicketDetails.TabIndex = 1
        Me.CheckBoxShowTicketDetails.Text = "Include All Ticket Details"
        '
        'txtTicket
        '
        Me.txtTicket.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTicket.BackColor = System.Drawing.Color.White
        Me.txtTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTicket.Location = New System.Drawing.Point(9, 32)
        Me.txtTicket.Multiline = True
        Me.txtTicket.Name = "txtTicket"
        Me.txtTicket.ReadOnly = True
        Me.txtTicket.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtTicket.Size = New System.Drawing.Size(894, 520)
        Me.txtTicket.TabIndex = 0
        Me.txtTicket.Text = ""
        '
        'TabPage_Verifies
        '
        Me.TabPage_Verifies.Controls.Add(Me.ListViewVerifies)
        Me.TabPage_Verifies.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Verifies.Name = "TabPage_Verifies"
        Me.TabPage_Verifies.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Verifies.TabIndex = 8
        Me.TabPage_Verifies.Text = "Verifies"
        '
        'ListViewVerifies
        '
        Me.ListViewVerifies.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewVerifies.FullRowSelect = True
        Me.ListViewVerifies.GridLines = True
        Me.ListViewVerifies.Location = New System.Drawing.Point(9, 7)
        Me.ListViewVerifies.MultiSelect = False
        Me.ListViewVerifies.Name = "ListViewVerifies"
        Me.ListViewVerifies.Size = New System.Drawing.Size(894, 550)
        Me.ListViewVerifies.TabIndex = 4
        Me.ListViewVerifies.View = System.Windows.Forms.View.Details
        '
        'TabPage_Updates
        '
        Me.TabPage_Updates.Controls.Add(Me.ListViewUpdates)
        Me.TabPage_Updates.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Updates.Name = "TabPage_Updates"
        Me.TabPage_Updates.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Updates.TabIndex = 7
        Me.TabPage_Updates.Text = "Updates"
        '
        'ListViewUpdates
        '
        Me.ListViewUpdates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewUpdates.FullRowSelect = True
        Me.ListViewUpdates.GridLines = True
        Me.ListViewUpdates.Location = New System.Drawing.Point(9, 7)
        Me.ListViewUpdates.MultiSelect = False
        Me.ListViewUpdates.Name = "ListViewUpdates"
        Me.ListViewUpdates.Size = New System.Drawing.Size(894, 550)
        Me.ListViewUpdates.TabIndex = 4
        Me.ListViewUpdates.View = System.Windows.Forms.View.Details
        '
        'TabPage_Comments
        '
        Me.TabPage_Comments.Controls.Add(Me.txtComments)
        Me.TabPage_Comments.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Comments.Name = "TabPage_Comments"
        Me.TabPage_Comments.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Comments.TabIndex = 1
        Me.TabPage_Comments.Text = "Comments"
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.BackColor = System.Drawing.Color.White
        Me.txtComments.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComments.Location = New System.Drawing.Point(9, 11)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ReadOnly = True
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComments.Size = New System.Drawing.Size(894, 542)
        Me.txtComments.TabIndex = 1
        Me.txtComments.Text = ""
        '
        'TabPage_RENREREL_Remarks
        '
        Me.TabPage_RENREREL_Remarks.Controls.Add(Me.txtRemarksRENREREL)
        Me.TabPage_RENREREL_Remarks.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_RENREREL_Remarks.Name = "TabPage_RENREREL_Remarks"
        Me.TabPage_RENREREL_Remarks.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_RENREREL_Remarks.TabIndex = 10
        Me.TabPage_RENREREL_Remarks.Text = "In-House Comments"
        '
        'txtRemarksRENREREL
        '
        Me.txtRemarksRENREREL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemarksRENREREL.BackColor = System.Drawing.Color.White
        Me.txtRemarksRENREREL.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemarksRENREREL.Location = New System.Drawing.Point(9, 11)
        Me.txtRemarksRENREREL.Multiline = True
        Me.txtRemarksRENREREL.Name = "txtRemarksRENREREL"
        Me.txtRemarksRENREREL.ReadOnly = True
        Me.txtRemarksRENREREL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtRemarksRENREREL.Size = New System.Drawing.Size(894, 542)
        Me.txtRemarksRENREREL.TabIndex = 2
        Me.txtRemarksRENREREL.Text = ""
        '
        'TabPage_Members
        '
        Me.TabPage_Members.Controls.Add(Me.ListViewMembers)
        Me.TabPage_Members.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Members.Name = "TabPage_Members"
        Me.TabPage_Members.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Members.TabIndex = 2
        Me.TabPage_Members.Text = "Members"
        '
        'ListViewMembers
        '
        Me.ListViewMembers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewMembers.FullRowSelect = True
        Me.ListViewMembers.GridLines = True
        Me.ListViewMembers.Location = New System.Drawing.Point(8, 8)
        Me.ListViewMembers.MultiSelect = False
        Me.ListViewMembers.Name = "ListViewMembers"
        Me.ListViewMembers.Size = New System.Drawing.Size(894, 550)
        Me.ListViewMembers.TabIndex = 0
        Me.ListViewMembers.View = System.Windows.Forms.View.Details
        '
        'TabPage_Polygons
        '
        Me.TabPage_Polygons.Controls.Add(Me.ListViewPolygons)
        Me.TabPage_Polygons.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Polygons.Name = "TabPage_Polygons"
        Me.TabPage_Polygons.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Polygons.TabIndex = 3
        Me.TabPage_Polygons.Text = "Grids"
        '
        'ListViewPolygons
        '
        Me.ListViewPolygons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewPolygons.FullRowSelect = True
        Me.ListViewPolygons.GridLines = True
        Me.ListViewPolygons.Location = New System.Drawing.Point(9, 7)
        Me.ListViewPolygons.MultiSelect = False
        Me.ListViewPolygons.Name = "ListViewPolygons"
        Me.ListViewPolygons.Size = New System.Drawing.Size(894, 550)
        Me.ListViewPolygons.TabIndex = 1
        Me.ListViewPolygons.View = System.Windows.Forms.View.Details
        '
        'TabPage_Deliveries
        '
        Me.TabPage_Deliveries.Controls.Add(Me.ListViewDeliveries)
        Me.TabPage_Deliveries.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Deliveries.Name = "TabPage_Deliveries"
        Me.TabPage_Deliveries.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Deliveries.TabIndex = 4
        Me.TabPage_Deliveries.Text = "Deliveries"
        '
        'ListViewDeliveries
        '
        Me.ListViewDeliveries.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewDeliveries.FullRowSelect = True
        Me.ListViewDeliveries.GridLines = True
        Me.ListViewDeliveries.Location = New System.Drawing.Point(9, 7)
        Me.ListViewDeliveries.MultiSelect = False
        Me.ListViewDeliveries.Name = "ListViewDeliveries"
        Me.ListViewDeliveries.Size = New System.Drawing.Size(894, 550)
        Me.ListViewDeliveries.TabIndex = 2
        Me.ListViewDeliveries.View = System.Windows.Forms.View.Details
        '
        'TabPage_Responses
        '
        Me.TabPage_Responses.Controls.Add(Me.ListViewResponses)
        Me.TabPage_Responses.Controls.Add(Me.ListViewResponseTypes)
        Me.TabPage_Responses.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Responses.Name = "TabPage_Responses"
        Me.TabPage_Responses.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Responses.TabIndex = 5
        Me.TabPage_Responses.Text = "Responses"
        '
        'ListViewResponses
        '
        Me.ListViewResponses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewResponses.FullRowSelect = True
        Me.ListViewResponses.GridLines = True
        Me.ListViewResponses.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewResponses.HideSelection = False
        Me.ListViewResponses.Location = New System.Drawing.Point(0, 0)
        Me.ListViewResponses.MultiSelect = False
        Me.ListViewResponses.Name = "ListViewResponses"
        Me.ListViewResponses.Size = New System.Drawing.Size(912, 404)
        Me.ListViewResponses.TabIndex = 1
        Me.ListViewResponses.View = System.Windows.Forms.View.Details
        '
        'ListViewResponseTypes
        '
        Me.ListViewResponseTypes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ListViewResponseTypes.FullRowSelect = True
        Me.ListViewResponseTypes.GridLines = True
        Me.ListViewResponseTypes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewResponseTypes.HideSelection = False
        Me.ListViewResponseTypes.Location = New System.Drawing.Point(0, 404)
        Me.ListViewResponseTypes.MultiSelect = False
        Me.ListViewResponseTypes.Name = "ListViewResponseTypes"
        Me.ListViewResponseTypes.Size = New System.Drawing.Size(912, 160)
        Me.ListViewResponseTypes.TabIndex = 0
        Me.ListViewResponseTypes.View = System.Windows.Forms.View.Details
        '
        'TabPage_Appointments
        '
        Me.TabPage_Appointments.Controls.Add(Me.ListViewAppointments)
        Me.TabPage_Appointments.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Appointments.Name = "TabPage_Appointments"
        Me.TabPage_Appointments.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Appointments.TabIndex = 6
        Me.TabPage_Appointments.Text = "Appointments"
        '
        'ListViewAppointments
        '
        Me.ListViewAppointments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewAppointments.FullRowSelect = True
        Me.ListViewAppointments.GridLines = True
        Me.ListViewAppointments.Location = New System.Drawing.Point(9, 7)
        Me.ListViewAppointments.MultiSelect = False
        Me.ListViewAppointments.Name = "ListViewAppointments"
        Me.ListViewAppointments.Size = New System.Drawing.Size(894, 550)
        Me.ListViewAppointments.TabIndex = 4
        Me.ListViewAppointments.View = System.Windows.Forms.View.Details
        '
        'TabPage_Map
        '
        Me.TabPage_Map.Controls.Add(Me.btnRefreshMap)
        Me.TabPage_Map.Controls.Add(Me.Map)
        Me.TabPage_Map.Controls.Add(Me.Panel_MAP_BOTTOM)
        Me.TabPage_Map.Controls.Add(Me.Panel_MAP_LEFT)
        Me.TabPage_Map.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Map.Name = "TabPage_Map"
        Me.TabPage_Map.Size = New System.Drawing.Size(912, 564)
        Me.TabPage_Map.TabIndex = 9
        Me.TabPage_Map.Text = "MAP"
        '
        'btnRefreshMap
        '
        Me.btnRefreshMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefreshMap.Location = New System.Drawing.Point(624, 248)
        Me.btnRefreshMap.Name = "btnRefreshMap"
        Me.btnRefreshMap.Size = New System.Drawing.Size(72, 32)
        Me.btnRefreshMap.TabIndex = 3
        Me.btnRefreshMap.Text = "REFRESH"
        Me.btnRefreshMap.Visible = False
        '
        'Map
        '
        Me.Map.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Map.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Map.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Map.Location = New System.Drawing.Point(360, 0)
        Me.Map.Name = "Map"
        Me.Map.Size = New System.Drawing.Size(552, 476)
        Me.Map.TabIndex = 2
        Me.Map.TabStop = False
        '
        'Panel_MAP_BOTTOM
        '
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnDistance)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.StatusBar1)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.BtnZoomIn)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnZoomOut)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnArea)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnGridZoom)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnCounty)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnAlt1)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnAlt2)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnAlt3)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnAlt4)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnAlt5)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnGrids)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnStreet)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnStreets)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnPlace)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnCross)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnBullseye)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnNear)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnMove)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnPoint)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnDisplayLatLong)
        Me.Panel_MAP_BOTTOM.Controls.Add(Me.btnInterGet)
        Me.Panel_MAP_BOTTOM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_MAP_BOTTOM.Location = New System.Drawing.Point(360, 476)
        Me.Panel_MAP_BOTTOM.Name = "Panel_MAP_BOTTOM"
        Me.Panel_MAP_BOTTOM.Size = New System.Drawing.Size(552, 88)
        Me.Panel_MAP_BOTTOM.TabIndex = 1
        '
        'btnDistance
        '
        Me.btnDistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDistance.Location = New System.Drawing.Point(264, 8)
        Me.btnDistance.Name = "btnDistance"
        Me.btnDistance.Size = New System.Drawing.Size(40, 24)
        Me.btnDistance.TabIndex = 39
        Me.btnDistance.Text = "Dist"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 68)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(552, 20)
        Me.StatusBar1.TabIndex = 37
        Me.StatusBar1.Text = "[STATUS BAR AREA]"
        '
        'BtnZoomIn
        '
        Me.BtnZoomIn.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.BtnZoomIn.ForeColor = System.Drawing.Color.Black
        Me.BtnZoomIn.Location = New System.Drawing.Point(448, 36)
        Me.BtnZoomIn.Name = "BtnZoomIn"
        Me.BtnZoomIn.Size = New System.Drawing.Size(24, 24)
        Me.BtnZoomIn.TabIndex = 36
        Me.BtnZoomIn.Text = "+"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnZoomOut.ForeColor = System.Drawing.Color.Black
        Me.btnZoomOut.Location = New System.Drawing.Point(472, 36)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(24, 24)
        Me.btnZoomOut.TabIndex = 35
        Me.btnZoomOut.Text = "-"
        '
        'btnArea
        '
        Me.btnArea.Location = New System.Drawing.Point(336, 8)
        Me.btnArea.Name = "btnArea"
        Me.btnArea.Size = New System.Drawing.Size(56, 24)
        Me.btnArea.TabIndex = 33
        Me.btnArea.Text = "&Area"
        '
        'btnGridZoom
        '
        Me.btnGridZoom.Location = New System.Drawing.Point(336, 36)
        Me.btnGridZoom.Name = "btnGridZoom"
        Me.btnGridZoom.Size = New System.Drawing.Size(56, 24)
        Me.btnGridZoom.TabIndex = 34
        Me.btnGridZoom.Text = "&Grids"
        '
        'btnCounty
        '
        Me.btnCounty.Location = New System.Drawing.Point(520, 8)
        Me.btnCounty.Name = "btnCounty"
        Me.btnCounty.Size = New System.Drawing.Size(24, 24)
        Me.btnCounty.TabIndex = 31
        Me.btnCounty.Text = "C"
        '
        'btnAlt1
        '
        Me.btnAlt1.Location = New System.Drawing.Point(400, 8)
        Me.btnAlt1.Name = "btnAlt1"
        Me.btnAlt1.Size = New System.Drawing.Size(24, 24)
        Me.btnAlt1.TabIndex = 26
        Me.btnAlt1.Text = "1"
        '
        'btnAlt2
        '
        Me.btnAlt2.Location = New System.Drawing.Point(424, 8)
        Me.btnAlt2.Name = "btnAlt2"
        Me.btnAlt2.Size = New System.Drawing.Size(24, 24)
        Me.btnAlt2.TabIndex = 27
        Me.btnAlt2.Text = "2"
        '
        'btnAlt3
        '
        Me.btnAlt3.Location = New System.Drawing.Point(448, 8)
        Me.btnAlt3.Name = "btnAlt3"
        Me.btnAlt3.Size = New System.Drawing.Size(24, 24)
        Me.btnAlt3.TabIndex = 28
        Me.btnAlt3.Text = "3"
        '
        'btnAlt4
        '
        Me.btnAlt4.Location = New System.Drawing.Point(472, 8)
        Me.btnAlt4.Name = "btnAlt4"
        Me.btnAlt4.Size = New System.Drawing.Size(24, 24)
        Me.btnAlt4.TabIndex = 29
        Me.btnAlt4.Text = "4"
        '
        'btnAlt5
        '
        Me.btnAlt5.Location = New System.Drawing.Point(496, 8)
        Me.btnAlt5.Name = "btnAlt5"
        Me.btnAlt5.Size = New System.Drawing.Size(24, 24)
        Me.btnAlt5.TabIndex = 30
        Me.btnAlt5.Text = "5"
        '
        'btnGrids
        '
        Me.btnGrids.Location = New System.Drawing.Point(50, 8)
        Me.btnGrids.Name = "btnGrids"
        Me.btnGrids.Size = New System.Drawing.Size(42, 24)
        Me.btnGrids.TabIndex = 12
        Me.btnGrids.Text = "Grids"
        '
        'btnStreet
        '
        Me.btnStreet.Location = New System.Drawing.Point(8, 36)
        Me.btnStreet.Name = "btnStreet"
        Me.btnStreet.Size = New System.Drawing.Size(48, 24)
        Me.btnStreet.TabIndex = 17
        Me.btnStreet.Text = "Street"
        '
        'btnStreets
        '
        Me.btnStreets.Location = New System.Drawing.Point(104, 36)
        Me.btnStreets.Name = "btnStreets"
        Me.btnStreets.Size = New System.Drawing.Size(48, 24)
        Me.btnStreets.TabIndex = 21
        Me.btnStreets.Text = "Streets"
        '
        'btnPlace
        '
        Me.btnPlace.Location = New System.Drawing.Point(176, 8)
        Me.btnPlace.Name = "btnPlace"
        Me.btnPlace.Size = New System.Drawing.Size(42, 24)
        Me.btnPlace.TabIndex = 15
        Me.btnPlace.Text = "Place"
        '
        'btnCross
        '
        Me.btnCross.Location = New System.Drawing.Point(56, 36)
        Me.btnCross.Name = "btnCross"
        Me.btnCross.Size = New System.Drawing.Size(48, 24)
        Me.btnCross.TabIndex = 18
        Me.btnCross.Text = "Cross"
        '
        'btnBullseye
        '
        Me.btnBullseye.BackColor = System.Drawing.SystemColors.Control
        Me.btnBullseye.Location = New System.Drawing.Point(92, 8)
        Me.btnBullseye.Name = "btnBullseye"
        Me.btnBullseye.Size = New System.Drawing.Size(42, 24)
        Me.btnBullseye.TabIndex = 13
        Me.btnBullseye.Text = "Bulls"
        '
        'btnNear
        '
        Me.btnNear.Location = New System.Drawing.Point(134, 8)
        Me.btnNear.Name = "btnNear"
        Me.btnNear.Size = New System.Drawing.Size(42, 24)
        Me.btnNear.TabIndex = 14
        Me.btnNear.Text = "Near"
        '
        'btnMove
        '
        Me.btnMove.Location = New System.Drawing.Point(8, 8)
        Me.btnMove.Name = "btnMove"
        Me.btnMove.Size = New System.Drawing.Size(42, 24)
        Me.btnMove.TabIndex = 11
        Me.btnMove.Text = "&Move"
        '
        'btnPoint
        '
        Me.btnPoint.Location = New System.Drawing.Point(218, 8)
        Me.btnPoint.Name = "btnPoint"
        Me.btnPoint.Size = New System.Drawing.Size(42, 24)
        Me.btnPoint.TabIndex = 16
        Me.btnPoint.Text = "Point"
        '
        'btnDisplayLatLong
        '
        Me.btnDisplayLatLong.Location = New System.Drawing.Point(152, 36)
        Me.btnDisplayLatLong.Name = "btnDisplayLatLong"
        Me.btnDisplayLatLong.Size = New System.Drawing.Size(56, 24)
        Me.btnDisplayLatLong.TabIndex = 20
        Me.btnDisplayLatLong.Text = "Lat/Long"
        '
        'btnInterGet
        '
        Me.btnInterGet.Location = New System.Drawing.Point(208, 36)
        Me.btnInterGet.Name = "btnInterGet"
        Me.btnInterGet.Size = New System.Drawing.Size(40, 24)
        Me.btnInterGet.TabIndex = 19
        Me.btnInterGet.Text = "Ints"
        '
        'Panel_MAP_LEFT
        '
        Me.Panel_MAP_LEFT.Controls.Add(Me.TabControl1)
        Me.Panel_MAP_LEFT.Controls.Add(Me.grpLookup)
        Me.Panel_MAP_LEFT.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel_MAP_LEFT.Location = New System.Drawing.Point(0, 0)
        Me.Panel_MAP_LEFT.Name = "Panel_MAP_LEFT"
        Me.Panel_MAP_LEFT.Size = New System.Drawing.Size(360, 564)
        Me.Panel_MAP_LEFT.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabFind)
        Me.TabControl1.Controls.Add(Me.tabParcel)
        Me.TabControl1.Controls.Add(Me.tabSearch)
        Me.TabControl1.Controls.Add(Me.tabIntersection)
        Me.TabControl1.Controls.Add(Me.tabGrid)
        Me.TabControl1.Controls.Add(Me.tabPlace)
        Me.TabControl1.Controls.Add(Me.tabLatLong)
        Me.TabControl1.Controls.Add(Me.tabRRMarkers)
        Me.TabControl1.Controls.Add(Me.tabLocation)
        Me.TabControl1.Controls.Add(Me.tabImage)
        Me.TabControl1.Controls.Add(Me.tabMembers)
        Me.TabControl1.Location = New System.Drawing.Point(12, 184)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(336, 376)
        Me.TabControl1.TabIndex = 2
        '
        'tabFind
        '
        Me.tabFind.Controls.Add(Me.Streets)
        Me.tabFind.Controls.Add(Me.btnFindStreet)
        Me.tabFind.Controls.Add(Me.btnFindCross)
        Me.tabFind.Controls.Add(Me.btnCopyStreet)
        Me.tabFind.Controls.Add(Me.btnCopyCross)
        Me.tabFind.Location = New System.Drawing.Point(4, 40)
        Me.tabFind.Name = "tabFind"
        Me.tabFind.Size = New System.Drawing.Size(328, 332)
        Me.tabFind.TabIndex = 0
        Me.tabFind.Text = "0-Find"
        '
        'Streets
        '
        Me.Streets.HorizontalScrollbar = True
        Me.Streets.Location = New System.Drawing.Point(8, 40)
        Me.Streets.Name = "Streets"
        Me.Streets.Size = New System.Drawing.Size(312, 277)
        Me.Streets.TabIndex = 4
        '
        'btnFindStreet
        '
        Me.btnFindStreet.Location = New System.Drawing.Point(8, 8)
        Me.btnFindStreet.Name = "btnFindStreet"
        Me.btnFindStreet.Size = New System.Drawing.Size(56, 24)
        Me.btnFindStreet.TabIndex = 0
        Me.btnFindStreet.Text = "&Find"
        '
        'btnFindCross
        '
        Me.btnFindCross.Location = New System.Drawing.Point(72, 8)
        Me.btnFindCross.Name = "btnFindCross"
        Me.btnFindCross.Size = New System.Drawing.Size(56, 24)
        Me.btnFindCross.TabIndex = 1
        Me.btnFindCross.Text = "&Cross"
        '
        'btnCopyStreet
        '
        Me.btnCopyStreet.Location = New System.Drawing.Point(136, 8)
        Me.btnCopyStreet.Name = "btnCopyStreet"
        Me.btnCopyStreet.Size = New System.Drawing.Size(88, 24)
        Me.btnCopyStreet.TabIndex = 2
        Me.btnCopyStreet.Text = "Copy to Street"
        '
        'btnCopyCross
        '
        Me.btnCopyCross.Location = New System.Drawing.Point(232, 8)
        Me.btnCopyCross.Name = "btnCopyCross"
        Me.btnCopyCross.Size = New System.Drawing.Size(88, 24)
        Me.btnCopyCross.TabIndex = 3
        Me.btnCopyCross.Text = "Copy to Cross"
        '
        'tabParcel
        '
        Me.tabParcel.Controls.Add(Me.ParcelList)
        Me.tabParcel.Controls.Add(Me.Label14)
        Me.tabParcel.Controls.Add(Me.Label11)
        Me.tabParcel.Controls.Add(Me.txtParcelOwner)
        Me.tabParcel.Controls.Add(Me.btnParcelShow)
        Me.tabParcel.Controls.Add(Me.Label12)
        Me.tabParcel.Controls.Add(Me.txtParcelName)
        Me.tabParcel.Controls.Add(Me.txtParcelClass)
        Me.tabParcel.Controls.Add(Me.btnParcelInfo)
        Me.tabParcel.Controls.Add(Me.txtParcelSearch)
        Me.tabParcel.Controls.Add(Me.Label15)
        Me.tabParcel.Controls.Add(Me.btnParcelSearch)
        Me.tabParcel.Controls.Add(Me.btnParcelFind)
        Me.tabParcel.Controls.Add(Me.btnOwner)
        Me.tabParcel.Controls.Add(Me.btnParcelCopyFromStreet)
        Me.tabParcel.Controls.Add(Me.btnParcelUse)
        Me.tabParcel.Controls.Add(Me.btnParcelHide)
        Me.tabParcel.Location = New System.Drawing.Point(4, 40)
        Me.tabParcel.Name = "tabParcel"
        Me.tabParcel.Size = New System.Drawing.Size(328, 332)
        Me.tabParcel.TabIndex = 7
        Me.tabParcel.Text = "8-Parcel"
        Me.tabParcel.ToolTipText = "Parcel layer tools"
        Me.tabParcel.Visible = False
        '
        'ParcelList
        '
        Me.ParcelList.HorizontalScrollbar = True
        Me.ParcelList.Location = New System.Drawing.Point(8, 208)
        Me.ParcelList.Name = "ParcelList"
        Me.ParcelList.Size = New System.Drawing.Size(312, 108)
        Me.ParcelList.TabIndex = 39
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(56, 40)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(256, 16)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "Parcel Information"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(0, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 16)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Owner"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtParcelOwner
        '
        Me.txtParcelOwner.BackColor = System.Drawing.Color.White
        Me.txtParcelOwner.ForeColor = System.Drawing.Color.Black
        Me.txtParcelOwner.Location = New System.Drawing.Point(48, 88)
        Me.txtParcelOwner.Name = "txtParcelOwner"
        Me.txtParcelOwner.ReadOnly = True
        Me.txtParcelOwner.Size = New System.Drawing.Size(264, 20)
        Me.txtParcelOwner.TabIndex = 32
        Me.txtParcelOwner.TabStop = False
        Me.txtParcelOwner.Text = ""
        '
        'btnParcelShow
        '
        Me.btnParcelShow.Location = New System.Drawing.Point(24, 8)
        Me.btnParcelShow.Name = "btnParcelShow"
        Me.btnParcelShow.Size = New System.Drawing.Size(64, 24)
        Me.btnParcelShow.TabIndex = 31
        Me.btnParcelShow.Text = "Sho&w"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(0, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Name"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtParcelName
        '
        Me.txtParcelName.BackColor = System.Drawing.Color.White
        Me.txtParcelName.ForeColor = System.Drawing.Color.Black
        Me.txtParcelName.Location = New System.Drawing.Point(48, 64)
        Me.txtParcelName.Name = "txtParcelName"
        Me.txtParcelName.ReadOnly = True
        Me.txtParcelName.Size = New System.Drawing.Size(264, 20)
        Me.txtParcelName.TabIndex = 32
        Me.txtParcelName.TabStop = False
        Me.txtParcelName.Text = ""
        '
        'txtParcelClass
        '
        Me.txtParcelClass.BackColor = System.Drawing.Color.White
        Me.txtParcelClass.ForeColor = System.Drawing.Color.Black
        Me.txtParcelClass.Location = New System.Drawing.Point(48, 112)
        Me.txtParcelClass.Name = "txtParcelClass"
        Me.txtParcelClass.ReadOnly = True
        Me.txtParcelClass.Size = New System.Drawing.Size(264, 20)
        Me.txtParcelClass.TabIndex = 32
        Me.txtParcelClass.TabStop = False
        Me.txtParcelClass.Text = ""
        '
        'btnParcelInfo
        '
        Me.btnParcelInfo.Location = New System.Drawing.Point(168, 8)
        Me.btnParcelInfo.Name = "btnParcelInfo"
        Me.btnParcelInfo.Size = New System.Drawing.Size(64, 24)
        Me.btnParcelInfo.TabIndex = 32
        Me.btnParcelInfo.Text = "&Info"
        '
        'txtParcelSearch
        '
        Me.txtParcelSearch.Location = New System.Drawing.Point(8, 184)
        Me.txtParcelSearch.Name = "txtParcelSearch"
        Me.txtParcelSearch.Size = New System.Drawing.Size(312, 20)
        Me.txtParcelSearch.TabIndex = 38
        Me.txtParcelSearch.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(0, 112)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 16)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "Class"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnParcelSearch
        '
        Me.btnParcelSearch.Location = New System.Drawing.Point(200, 152)
        Me.btnParcelSearch.Name = "btnParcelSearch"
        Me.btnParcelSearch.Size = New System.Drawing.Size(56, 24)
        Me.btnParcelSearch.TabIndex = 36
        Me.btnParcelSearch.Text = "S&earch"
        '
        'btnParcelFind
        '
        Me.btnParcelFind.Location = New System.Drawing.Point(136, 152)
        Me.btnParcelFind.Name = "btnParcelFind"
        Me.btnParcelFind.Size = New System.Drawing.Size(56, 24)
        Me.btnParcelFind.TabIndex = 35
        Me.btnParcelFind.Text = "&Find"
        '
        'btnOwner
        '
        Me.btnOwner.Location = New System.Drawing.Point(264, 152)
        Me.btnOwner.Name = "btnOwner"
        Me.btnOwner.Size = New System.Drawing.Size(56, 24)
        Me.btnOwner.TabIndex = 37
        Me.btnOwner.Text = "Ow&ner"
        '
        'btnParcelCopyFromStreet
        '
        Me.btnParcelCopyFromStreet.Location = New System.Drawing.Point(8, 152)
        Me.btnParcelCopyFromStreet.Name = "btnParcelCopyFromStreet"
        Me.btnParcelCopyFromStreet.Size = New System.Drawing.Size(120, 24)
        Me.btnParcelCopyFromStreet.TabIndex = 34
        Me.btnParcelCopyFromStreet.Text = "C&opy from Street"
        '
        'btnParcelUse
        '
        Me.btnParcelUse.Location = New System.Drawing.Point(240, 8)
        Me.btnParcelUse.Name = "btnParcelUse"
        Me.btnParcelUse.Size = New System.Drawing.Size(64, 24)
        Me.btnParcelUse.TabIndex = 33
        Me.btnParcelUse.Text = "&Use"
        '
        'btnParcelHide
        '
        Me.btnParcelHide.Location = New System.Drawing.Point(96, 8)
        Me.btnParcelHide.Name = "btnParcelHide"
        Me.btnParcelHide.Size = New System.Drawing.Size(64, 24)
        Me.btnParcelHide.TabIndex = 31
        Me.btnParcelHide.Text = "&Hide"
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.btnCopyStreet2)
        Me.tabSearch.Controls.Add(Me.btnCopyCross2)
        Me.tabSearch.Controls.Add(Me.Streets2)
        Me.tabSearch.Controls.Add(Me.btnSearch)
        Me.tabSearch.Controls.Add(Me.Searches)
        Me.tabSearch.Controls.Add(Me.Search)
        Me.tabSearch.Controls.Add(Me.btnCopyFromStreet)
        Me.tabSearch.Controls.Add(Me.btnCopyFromCross)
        Me.tabSearch.Location = New System.Drawing.Point(4, 40)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Size = New System.Drawing.Size(328, 332)
        Me.tabSearch.TabIndex = 1
        Me.tabSearch.Text = "1-Street Search"
        Me.tabSearch.ToolTipText = "Search for street or cross street"
        Me.tabSearch.Visible = False
        '
        'btnCopyStreet2
        '
        Me.btnCopyStreet2.Location = New System.Drawing.Point(8, 176)
        Me.btnCopyStreet2.Name = "btnCopyStreet2"
        Me.btnCopyStreet2.Size = New System.Drawing.Size(104, 24)
        Me.btnCopyStreet2.TabIndex = 5
        Me.btnCopyStreet2.Text = "Copy to Street"
        '
        'btnCopyCross2
        '
        Me.btnCopyCross2.Location = New System.Drawing.Point(120, 176)
        Me.btnCopyCross2.Name = "btnCopyCross2"
        Me.btnCopyCross2.Size = New System.Drawing.Size(104, 24)
        Me.btnCopyCross2.TabIndex = 6
        Me.btnCopyCross2.Text = "Copy to Cross"
        '
        'Streets2
        '
        Me.Streets2.HorizontalScrollbar = True
        Me.Streets2.Location = New System.Drawing.Point(8, 208)
        Me.Streets2.Name = "Streets2"
        Me.Streets2.Size = New System.Drawing.Size(312, 108)
        Me.Streets2.TabIndex = 7
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(8, 8)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(88, 24)
        Me.btnSearch.TabIndex = 0
        Me.btnSearch.Text = "S&earch"
        '
        'Searches
        '
        Me.Searches.Location = New System.Drawing.Point(8, 64)
        Me.Searches.Name = "Searches"
        Me.Searches.Size = New System.Drawing.Size(312, 108)
        Me.Searches.Sorted = True
        Me.Searches.TabIndex = 4
        '
        'Search
        '
        Me.Search.Location = New System.Drawing.Point(8, 40)
        Me.Search.Name = "Search"
        Me.Search.Size = New System.Drawing.Size(312, 20)
        Me.Search.TabIndex = 3
        Me.Search.Text = ""
        '
        'btnCopyFromStreet
        '
        Me.btnCopyFromStreet.Location = New System.Drawing.Point(104, 8)
        Me.btnCopyFromStreet.Name = "btnCopyFromStreet"
        Me.btnCopyFromStreet.Size = New System.Drawing.Size(104, 24)
        Me.btnCopyFromStreet.TabIndex = 1
        Me.btnCopyFromStreet.Text = "Copy from Street"
        '
        'btnCopyFromCross
        '
        Me.btnCopyFromCross.Location = New System.Drawing.Point(216, 8)
        Me.btnCopyFromCross.Name = "btnCopyFromCross"
        Me.btnCopyFromCross.Size = New System.Drawing.Size(104, 24)
        Me.btnCopyFromCross.TabIndex = 2
        Me.btnCopyFromCross.Text = "Copy from Cross"
        '
        'tabIntersection
        '
        Me.tabIntersection.Controls.Add(Me.Intersections)
        Me.tabIntersection.Controls.Add(Me.btnFindIntersect)
        Me.tabIntersection.Controls.Add(Me.btnSearchIntersection)
        Me.tabIntersection.Controls.Add(Me.btnCopyIntesection)
        Me.tabIntersection.Location = New System.Drawing.Point(4, 40)
        Me.tabIntersection.Name = "tabIntersection"
        Me.tabIntersection.Size = New System.Drawing.Size(328, 332)
        Me.tabIntersection.TabIndex = 2
        Me.tabIntersection.Text = "2-Intersection"
        Me.tabIntersection.ToolTipText = "Street intersection find/search"
        Me.tabIntersection.Visible = False
        '
        'Intersections
        '
        Me.Intersections.HorizontalScrollbar = True
        Me.Intersections.Location = New System.Drawing.Point(8, 40)
        Me.Intersections.Name = "Intersections"
        Me.Intersections.Size = New System.Drawing.Size(312, 277)
        Me.Intersections.TabIndex = 3
        '
        'btnFindIntersect
        '
        Me.btnFindIntersect.Location = New System.Drawing.Point(8, 8)
        Me.btnFindIntersect.Name = "btnFindIntersect"
        Me.btnFindIntersect.Size = New System.Drawing.Size(72, 24)
        Me.btnFindIntersect.TabIndex = 0
        Me.btnFindIntersect.Text = "&Find"
        '
        'btnSearchIntersection
        '
        Me.btnSearchIntersection.Location = New System.Drawing.Point(88, 8)
        Me.btnSearchIntersection.Name = "btnSearchIntersection"
        Me.btnSearchIntersection.Size = New System.Drawing.Size(72, 24)
        Me.btnSearchIntersection.TabIndex = 1
        Me.btnSearchIntersection.Text = "S&earch"
        '
        'btnCopyIntesection
        '
        Me.btnCopyIntesection.Location = New System.Drawing.Point(168, 8)
        Me.btnCopyIntesection.Name = "btnCopyIntesection"
        Me.btnCopyIntesection.Size = New System.Drawing.Size(152, 24)
        Me.btnCopyIntesection.TabIndex = 2
        Me.btnCopyIntesection.Text = "Copy to Street/Cross"
        '
        'tabGrid
        '
        Me.tabGrid.Controls.Add(Me.Label8)
        Me.tabGrid.Controls.Add(Me.Label7)
        Me.tabGrid.Controls.Add(Me.btnGridFind)
        Me.tabGrid.Controls.Add(Me.GridList)
        Me.tabGrid.Controls.Add(Me.btnGridSearch)
        Me.tabGrid.Controls.Add(Me.GridSearch)
        Me.tabGrid.Controls.Add(Me.lstGridsSelected)
        Me.tabGrid.Controls.Add(Me.btnGridsSelectedClear)
        Me.tabGrid.Controls.Add(Me.btnGridAdd)
        Me.tabGrid.Controls.Add(Me.btnGridDelete)
        Me.tabGrid.Controls.Add(Me.btnGridSearchAdd)
        Me.tabGrid.Location = New System.Drawing.Point(4, 40)
        Me.tabGrid.Name = "tabGrid"
        Me.tabGrid.Size = New System.Drawing.Size(328, 332)
        Me.tabGrid.TabIndex = 4
        Me.tabGrid.Text = "3-Grid"
        Me.tabGrid.ToolTipText = "Grid find, search, add and delete"
        Me.tabGrid.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Selected Grids"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(8, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(312, 3)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Label7"
        '
        'btnGridFind
        '
        Me.btnGridFind.Location = New System.Drawing.Point(8, 176)
        Me.btnGridFind.Name = "btnGridFind"
        Me.btnGridFind.Size = New System.Drawing.Size(72, 24)
        Me.btnGridFind.TabIndex = 4
        Me.btnGridFind.Text = "&Find"
        '
        'GridList
        '
        Me.GridList.HorizontalScrollbar = True
        Me.GridList.Location = New System.Drawing.Point(8, 232)
        Me.GridList.Name = "GridList"
        Me.GridList.Size = New System.Drawing.Size(312, 82)
        Me.GridList.Sorted = True
        Me.GridList.TabIndex = 8
        '
        'btnGridSearch
        '
        Me.btnGridSearch.Location = New System.Drawing.Point(88, 176)
        Me.btnGridSearch.Name = "btnGridSearch"
        Me.btnGridSearch.Size = New System.Drawing.Size(72, 24)
        Me.btnGridSearch.TabIndex = 5
        Me.btnGridSearch.Text = "S&earch"
        '
        'GridSearch
        '
        Me.GridSearch.Location = New System.Drawing.Point(8, 208)
        Me.GridSearch.Name = "GridSearch"
        Me.GridSearch.Size = New System.Drawing.Size(312, 20)
        Me.GridSearch.TabIndex = 7
        Me.GridSearch.Text = ""
        '
        'lstGridsSelected
        '
        Me.lstGridsSelected.HorizontalScrollbar = True
        Me.lstGridsSelected.Location = New System.Drawing.Point(8, 40)
        Me.lstGridsSelected.Name = "lstGridsSelected"
        Me.lstGridsSelected.Size = New System.Drawing.Size(312, 121)
        Me.lstGridsSelected.Sorted = True
        Me.lstGridsSelected.TabIndex = 3
        '
        'btnGridsSelectedClear
        '
        Me.btnGridsSelectedClear.Enabled = False
        Me.btnGridsSelectedClear.Location = New System.Drawing.Point(248, 8)
        Me.btnGridsSelectedClear.Name = "btnGridsSelectedClear"
        Me.btnGridsSelectedClear.Size = New System.Drawing.Size(72, 24)
        Me.btnGridsSelectedClear.TabIndex = 2
        Me.btnGridsSelectedClear.Text = "Clear"
        '
        'btnGridAdd
        '
        Me.btnGridAdd.Enabled = False
        Me.btnGridAdd.Location = New System.Drawing.Point(88, 8)
        Me.btnGridAdd.Name = "btnGridAdd"
        Me.btnGridAdd.Size = New System.Drawing.Size(72, 24)
        Me.btnGridAdd.TabIndex = 0
        Me.btnGridAdd.Text = "Add"
        '
        'btnGridDelete
        '
        Me.btnGridDelete.Enabled = False
        Me.btnGridDelete.Location = New System.Drawing.Point(168, 8)
        Me.btnGridDelete.Name = "btnGridDelete"
        Me.btnGridDelete.Size = New System.Drawing.Size(72, 24)
        Me.btnGridDelete.TabIndex = 1
        Me.btnGridDelete.Text = "Delete"
        '
        'btnGridSearchAdd
        '
        Me.btnGridSearchAdd.Enabled = False
        Me.btnGridSearchAdd.Location = New System.Drawing.Point(168, 176)
        Me.btnGridSearchAdd.Name = "btnGridSearchAdd"
        Me.btnGridSearchAdd.Size = New System.Drawing.Size(72, 24)
        Me.btnGridSearchAdd.TabIndex = 6
        Me.btnGridSearchAdd.Text = "A&dd"
        '
        'tabPlace
        '
        Me.tabPlace.Controls.Add(Me.btnPlaceFind)
        Me.tabPlace.Controls.Add(Me.PlaceList)
        Me.tabPlace.Controls.Add(Me.btnPlaceSearch)
        Me.tabPlace.Controls.Add(Me.PlaceSearch)
        Me.tabPlace.Controls.Add(Me.btnCopyFromPlace)
        Me.tabPlace.Controls.Add(Me.btnCopyToPlace)
        Me.tabPlace.Location = New System.Drawing.Point(4, 40)
        Me.tabPlace.Name = "tabPlace"
        Me.tabPlace.Size = New System.Drawing.Size(328, 332)
        Me.tabPlace.TabIndex = 3
        Me.tabPlace.Text = "4-Place"
        Me.tabPlace.ToolTipText = "Place find/search"
        Me.tabPlace.Visible = False
        '
        'btnPlaceFind
        '
        Me.btnPlaceFind.Location = New System.Drawing.Point(8, 8)
        Me.btnPlaceFind.Name = "btnPlaceFind"
        Me.btnPlaceFind.Size = New System.Drawing.Size(72, 24)
        Me.btnPlaceFind.TabIndex = 0
        Me.btnPlaceFind.Text = "&Find"
        '
        'PlaceList
        '
        Me.PlaceList.HorizontalScrollbar = True
        Me.PlaceList.Location = New System.Drawing.Point(8, 96)
        Me.PlaceList.Name = "PlaceList"
        Me.PlaceList.Size = New System.Drawing.Size(312, 225)
        Me.PlaceList.TabIndex = 5
        '
        'btnPlaceSearch
        '
        Me.btnPlaceSearch.Location = New System.Drawing.Point(88, 8)
        Me.btnPlaceSearch.Name = "btnPlaceSearch"
        Me.btnPlaceSearch.Size = New System.Drawing.Size(72, 24)
        Me.btnPlaceSearch.TabIndex = 1
        Me.btnPlaceSearch.Text = "S&earch"
        '
        'PlaceSearch
        '
        Me.PlaceSearch.Location = New System.Drawing.Point(8, 40)
        Me.PlaceSearch.Name = "PlaceSearch"
        Me.PlaceSearch.Size = New System.Drawing.Size(312, 20)
        Me.PlaceSearch.TabIndex = 3
        Me.PlaceSearch.Text = ""
        '
        'btnCopyFromPlace
        '
        Me.btnCopyFromPlace.Location = New System.Drawing.Point(208, 8)
        Me.btnCopyFromPlace.Name = "btnCopyFromPlace"
        Me.btnCopyFromPlace.Size = New System.Drawing.Size(112, 24)
        Me.btnCopyFromPlace.TabIndex = 2
        Me.btnCopyFromPlace.Text = "Copy from Place"
        '
        'btnCopyToPlace
        '
        Me.btnCopyToPlace.Location = New System.Drawing.Point(208, 66)
        Me.btnCopyToPlace.Name = "btnCopyToPlace"
        Me.btnCopyToPlace.Size = New System.Drawing.Size(112, 24)
        Me.btnCopyToPlace.TabIndex = 4
        Me.btnCopyToPlace.Text = "Copy To Place"
        '
        'tabLatLong
        '
        Me.tabLatLong.Controls.Add(Me.btnJumpToLatLong)
        Me.tabLatLong.Controls.Add(Me.Label9)
        Me.tabLatLong.Controls.Add(Me.JumpToLat)
        Me.tabLatLong.Controls.Add(Me.Label10)
        Me.tabLatLong.Controls.Add(Me.JumpToLong)
        Me.tabLatLong.Controls.Add(Me.btnJumpToLatLongClear)
        Me.tabLatLong.Controls.Add(Me.btnJumpToLatLongRemove)
        Me.tabLatLong.Location = New System.Drawing.Point(4, 40)
        Me.tabLatLong.Name = "tabLatLong"
        Me.tabLatLong.Size = New System.Drawing.Size(328, 332)
        Me.tabLatLong.TabIndex = 5
        Me.tabLatLong.Text = "5-Lat/Lon"
        Me.tabLatLong.ToolTipText = "Latitude and Longitude tools"
        Me.tabLatLong.Visible = False
        '
        'btnJumpToLatLong
        '
        Me.btnJumpToLatLong.Location = New System.Drawing.Point(184, 8)
        Me.btnJumpToLatLong.Name = "btnJumpToLatLong"
        Me.btnJumpToLatLong.Size = New System.Drawing.Size(64, 24)
        Me.btnJumpToLatLong.TabIndex = 1
        Me.btnJumpToLatLong.Text = "&Jump to"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Latitude"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JumpToLat
        '
        Me.JumpToLat.Location = New System.Drawing.Point(72, 8)
        Me.JumpToLat.Name = "JumpToLat"
        Me.JumpToLat.Size = New System.Drawing.Size(96, 20)
        Me.JumpToLat.TabIndex = 0
        Me.JumpToLat.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Longitude"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JumpToLong
        '
        Me.JumpToLong.Location = New System.Drawing.Point(72, 32)
        Me.JumpToLong.Name = "JumpToLong"
        Me.JumpToLong.Size = New System.Drawing.Size(96, 20)
        Me.JumpToLong.TabIndex = 3
        Me.JumpToLong.Text = ""
        '
        'btnJumpToLatLongClear
        '
        Me.btnJumpToLatLongClear.Location = New System.Drawing.Point(256, 8)
        Me.btnJumpToLatLongClear.Name = "btnJumpToLatLongClear"
        Me.btnJumpToLatLongClear.Size = New System.Drawing.Size(56, 24)
        Me.btnJumpToLatLongClear.TabIndex = 2
        Me.btnJumpToLatLongClear.Text = "C&lear"
        '
        'btnJumpToLatLongRemove
        '
        Me.btnJumpToLatLongRemove.Location = New System.Drawing.Point(256, 40)
        Me.btnJumpToLatLongRemove.Name = "btnJumpToLatLongRemove"
        Me.btnJumpToLatLongRemove.Size = New System.Drawing.Size(56, 24)
        Me.btnJumpToLatLongRemove.TabIndex = 4
        Me.btnJumpToLatLongRemove.Text = "&Remove"
        '
        'tabRRMarkers
        '
        Me.tabRRMarkers.Controls.Add(Me.btnRRFind)
        Me.tabRRMarkers.Controls.Add(Me.RRMarkerList)
        Me.tabRRMarkers.Controls.Add(Me.btnRRSearch)
        Me.tabRRMarkers.Controls.Add(Me.txtRRSearch)
        Me.tabRRMarkers.Controls.Add(Me.btnRRShow)
        Me.tabRRMarkers.Location = New System.Drawing.Point(4, 40)
        Me.tabRRMarkers.Name = "tabRRMarkers"
        Me.tabRRMarkers.Size = New System.Drawing.Size(328, 332)
        Me.tabRRMarkers.TabIndex = 8
        Me.tabRRMarkers.Text = "6-RR Mk"
        Me.tabRRMarkers.ToolTipText = "Railroad Milepost tools"
        Me.tabRRMarkers.Visible = False
        '
        'btnRRFind
        '
        Me.btnRRFind.Location = New System.Drawing.Point(8, 6)
        Me.btnRRFind.Name = "btnRRFind"
        Me.btnRRFind.Size = New System.Drawing.Size(72, 24)
        Me.btnRRFind.TabIndex = 6
        Me.btnRRFind.Text = "&Find"
        '
        'RRMarkerList
        '
        Me.RRMarkerList.HorizontalScrollbar = True
        Me.RRMarkerList.Location = New System.Drawing.Point(8, 64)
        Me.RRMarkerList.Name = "RRMarkerList"
        Me.RRMarkerList.Size = New System.Drawing.Size(312, 251)
        Me.RRMarkerList.TabIndex = 9
        '
        'btnRRSearch
        '
        Me.btnRRSearch.Location = New System.Drawing.Point(88, 6)
        Me.btnRRSearch.Name = "btnRRSearch"
        Me.btnRRSearch.Size = New System.Drawing.Size(72, 24)
        Me.btnRRSearch.TabIndex = 7
        Me.btnRRSearch.Text = "S&earch"
        '
        'txtRRSearch
        '
        Me.txtRRSearch.Location = New System.Drawing.Point(8, 38)
        Me.txtRRSearch.Name = "txtRRSearch"
        Me.txtRRSearch.Size = New System.Drawing.Size(312, 20)
        Me.txtRRSearch.TabIndex = 8
        Me.txtRRSearch.Text = ""
        '
        'btnRRShow
        '
        Me.btnRRShow.Location = New System.Drawing.Point(248, 8)
        Me.btnRRShow.Name = "btnRRShow"
        Me.btnRRShow.Size = New System.Drawing.Size(72, 24)
        Me.btnRRShow.TabIndex = 7
        Me.btnRRShow.Text = "Sho&w"
        '
        'tabLocation
        '
        Me.tabLocation.Controls.Add(Me.tktLocation)
        Me.tabLocation.Location = New System.Drawing.Point(4, 40)
        Me.tabLocation.Name = "tabLocation"
        Me.tabLocation.Size = New System.Drawing.Size(328, 332)
        Me.tabLocation.TabIndex = 6
        Me.tabLocation.Text = "7-Location"
        Me.tabLocation.ToolTipText = "Ticket location description"
        Me.tabLocation.Visible = False
        '
        'tktLocation
        '
        Me.tktLocation.BackColor = System.Drawing.Color.White
        Me.tktLocation.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tktLocation.ForeColor = System.Drawing.Color.Black
        Me.tktLocation.Location = New System.Drawing.Point(8, 8)
        Me.tktLocation.Multiline = True
        Me.tktLocation.Name = "tktLocation"
        Me.tktLocation.Size = New System.Drawing.Size(312, 312)
        Me.tktLocation.TabIndex = 0
        Me.tktLocation.Text = ""
        '
        'tabImage
        '
        Me.tabImage.Controls.Add(Me.btnImageShowVGIN)
        Me.tabImage.Controls.Add(Me.cbOrthoStreets)
        Me.tabImage.Controls.Add(Me.btnImageColorReset)
        Me.tabImage.Controls.Add(Me.txtImageTransparency)
        Me.tabImage.Controls.Add(Me.GroupBox1)
        Me.tabImage.Controls.Add(Me.Label13)
        Me.tabImage.Controls.Add(Me.tbImageTransparency)
        Me.tabImage.Controls.Add(Me.btnImageShow)
        Me.tabImage.Controls.Add(Me.btnImageHide)
        Me.tabImage.Location = New System.Drawing.Point(4, 40)
        Me.tabImage.Name = "tabImage"
        Me.tabImage.Size = New System.Drawing.Size(328, 332)
        Me.tabImage.TabIndex = 9
        Me.tabImage.Text = "9-Image"
        Me.tabImage.Visible = False
        '
        'btnImageShowVGIN
        '
        Me.btnImageShowVGIN.Location = New System.Drawing.Point(8, 8)
        Me.btnImageShowVGIN.Name = "btnImageShowVGIN"
        Me.btnImageShowVGIN.Size = New System.Drawing.Size(72, 24)
        Me.btnImageShowVGIN.TabIndex = 14
        Me.btnImageShowVGIN.Text = "&VGIN"
        '
        'cbOrthoStreets
        '
        Me.cbOrthoStreets.Location = New System.Drawing.Point(248, 16)
        Me.cbOrthoStreets.Name = "cbOrthoStreets"
        Me.cbOrthoStreets.Size = New System.Drawing.Size(64, 16)
        Me.cbOrthoStreets.TabIndex = 13
        Me.cbOrthoStreets.Text = "Streets"
        '
        'btnImageColorReset
        '
        Me.btnImageColorReset.Location = New System.Drawing.Point(280, 80)
        Me.btnImageColorReset.Name = "btnImageColorReset"
        Me.btnImageColorReset.Size = New System.Drawing.Size(40, 24)
        Me.btnImageColorReset.TabIndex = 12
        Me.btnImageColorReset.Text = "&RST"
        '
        'txtImageTransparency
        '
        Me.txtImageTransparency.BackColor = System.Drawing.Color.White
        Me.txtImageTransparency.ForeColor = System.Drawing.Color.Black
        Me.txtImageTransparency.Location = New System.Drawing.Point(232, 64)
        Me.txtImageTransparency.Name = "txtImageTransparency"
        Me.txtImageTransparency.ReadOnly = True
        Me.txtImageTransparency.Size = New System.Drawing.Size(40, 20)
        Me.txtImageTransparency.TabIndex = 11
        Me.txtImageTransparency.TabStop = False
        Me.txtImageTransparency.Text = "0.5"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtImageRed)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.tbImageRed)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.tbImageGreen)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.tbImageBlue)
        Me.GroupBox1.Controls.Add(Me.lbl235243)
        Me.GroupBox1.Controls.Add(Me.tbImageGamma)
        Me.GroupBox1.Controls.Add(Me.txtImageGreen)
        Me.GroupBox1.Controls.Add(Me.txtImageBlue)
        Me.GroupBox1.Controls.Add(Me.txtImageGamma)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 96)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 224)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Colors"
        '
        'txtImageRed
        '
        Me.txtImageRed.BackColor = System.Drawing.Color.White
        Me.txtImageRed.ForeColor = System.Drawing.Color.Black
        Me.txtImageRed.Location = New System.Drawing.Point(200, 26)
        Me.txtImageRed.Name = "txtImageRed"
        Me.txtImageRed.ReadOnly = True
        Me.txtImageRed.Size = New System.Drawing.Size(40, 20)
        Me.txtImageRed.TabIndex = 10
        Me.txtImageRed.TabStop = False
        Me.txtImageRed.Text = "1.0"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 24)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Red"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImageRed
        '
        Me.tbImageRed.Location = New System.Drawing.Point(64, 24)
        Me.tbImageRed.Maximum = 20
        Me.tbImageRed.Name = "tbImageRed"
        Me.tbImageRed.Size = New System.Drawing.Size(128, 45)
        Me.tbImageRed.TabIndex = 3
        Me.tbImageRed.Value = 10
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(16, 72)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 24)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Green"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImageGreen
        '
        Me.tbImageGreen.Location = New System.Drawing.Point(64, 72)
        Me.tbImageGreen.Maximum = 20
        Me.tbImageGreen.Name = "tbImageGreen"
        Me.tbImageGreen.Size = New System.Drawing.Size(128, 45)
        Me.tbImageGreen.TabIndex = 4
        Me.tbImageGreen.Value = 10
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(16, 120)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(40, 24)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Blue"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImageBlue
        '
        Me.tbImageBlue.Location = New System.Drawing.Point(64, 120)
        Me.tbImageBlue.Maximum = 20
        Me.tbImageBlue.Name = "tbImageBlue"
        Me.tbImageBlue.Size = New System.Drawing.Size(128, 45)
        Me.tbImageBlue.TabIndex = 5
        Me.tbImageBlue.Value = 10
        '
        'lbl235243
        '
        Me.lbl235243.Location = New System.Drawing.Point(8, 168)
        Me.lbl235243.Name = "lbl235243"
        Me.lbl235243.Size = New System.Drawing.Size(48, 24)
        Me.lbl235243.TabIndex = 9
        Me.lbl235243.Text = "Gamma"
        Me.lbl235243.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImageGamma
        '
        Me.tbImageGamma.Location = New System.Drawing.Point(64, 168)
        Me.tbImageGamma.Maximum = 50
        Me.tbImageGamma.Minimum = 1
        Me.tbImageGamma.Name = "tbImageGamma"
        Me.tbImageGamma.Size = New System.Drawing.Size(128, 45)
        Me.tbImageGamma.TabIndex = 6
        Me.tbImageGamma.TickFrequency = 5
        Me.tbImageGamma.Value = 10
        '
        'txtImageGreen
        '
        Me.txtImageGreen.BackColor = System.Drawing.Color.White
        Me.txtImageGreen.ForeColor = System.Drawing.Color.Black
        Me.txtImageGreen.Location = New System.Drawing.Point(200, 74)
        Me.txtImageGreen.Name = "txtImageGreen"
        Me.txtImageGreen.ReadOnly = True
        Me.txtImageGreen.Size = New System.Drawing.Size(40, 20)
        Me.txtImageGreen.TabIndex = 10
        Me.txtImageGreen.TabStop = False
        Me.txtImageGreen.Text = "1.0"
        '
        'txtImageBlue
        '
        Me.txtImageBlue.BackColor = System.Drawing.Color.White
        Me.txtImageBlue.ForeColor = System.Drawing.Color.Black
        Me.txtImageBlue.Location = New System.Drawing.Point(200, 122)
        Me.txtImageBlue.Name = "txtImageBlue"
        Me.txtImageBlue.ReadOnly = True
        Me.txtImageBlue.Size = New System.Drawing.Size(40, 20)
        Me.txtImageBlue.TabIndex = 10
        Me.txtImageBlue.TabStop = False
        Me.txtImageBlue.Text = "1.0"
        '
        'txtImageGamma
        '
        Me.txtImageGamma.BackColor = System.Drawing.Color.White
        Me.txtImageGamma.ForeColor = System.Drawing.Color.Black
        Me.txtImageGamma.Location = New System.Drawing.Point(200, 170)
        Me.txtImageGamma.Name = "txtImageGamma"
        Me.txtImageGamma.ReadOnly = True
        Me.txtImageGamma.Size = New System.Drawing.Size(40, 20)
        Me.txtImageGamma.TabIndex = 10
        Me.txtImageGamma.TabStop = False
        Me.txtImageGamma.Text = "1.0"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 24)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Transparency"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbImageTransparency
        '
        Me.tbImageTransparency.AutoSize = False
        Me.tbImageTransparency.Location = New System.Drawing.Point(96, 56)
        Me.tbImageTransparency.Name = "tbImageTransparency"
        Me.tbImageTransparency.Size = New System.Drawing.Size(128, 32)
        Me.tbImageTransparency.TabIndex = 2
        Me.tbImageTransparency.Value = 5
        '
        'btnImageShow
        '
        Me.btnImageShow.Location = New System.Drawing.Point(88, 8)
        Me.btnImageShow.Name = "btnImageShow"
        Me.btnImageShow.Size = New System.Drawing.Size(72, 24)
        Me.btnImageShow.TabIndex = 0
        Me.btnImageShow.Text = "Sho&w"
        '
        'btnImageHide
        '
        Me.btnImageHide.Location = New System.Drawing.Point(168, 8)
        Me.btnImageHide.Name = "btnImageHide"
        Me.btnImageHide.Size = New System.Drawing.Size(72, 24)
        Me.btnImageHide.TabIndex = 1
        Me.btnImageHide.Text = "&Hide"
        '
        'tabMembers
        '
        Me.tabMembers.Controls.Add(Me.Label_Map_LimitedMemberDataAccess)
        Me.tabMembers.Controls.Add(Me.lvMembers)
        Me.tabMembers.Controls.Add(Me.Label19)
        Me.tabMembers.Controls.Add(Me.btnMemberClear)
        Me.tabMembers.Controls.Add(Me.btnGetMembers)
        Me.tabMembers.Location = New System.Drawing.Point(4, 40)
        Me.tabMembers.Name = "tabMembers"
        Me.tabMembers.Size = New System.Drawing.Size(328, 332)
        Me.tabMembers.TabIndex = 10
        Me.tabMembers.Text = "M-Mbrs"
        '
        'Label_Map_LimitedMemberDataAccess
        '
        Me.Label_Map_LimitedMemberDataAccess.BackColor = System.Drawing.Color.Gold
        Me.Label_Map_LimitedMemberDataAccess.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_Map_LimitedMemberDataAccess.Location = New System.Drawing.Point(208, 8)
        Me.Label_Map_LimitedMemberDataAccess.Name = "Label_Map_LimitedMemberDataAccess"
        Me.Label_Map_LimitedMemberDataAccess.Size = New System.Drawing.Size(88, 40)
        Me.Label_Map_LimitedMemberDataAccess.TabIndex = 5
        Me.Label_Map_LimitedMemberDataAccess.Text = "Limited member data access."
        Me.Label_Map_LimitedMemberDataAccess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvMembers
        '
        Me.lvMembers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvMembers.FullRowSelect = True
        Me.lvMembers.Location = New System.Drawing.Point(16, 72)
        Me.lvMembers.MultiSelect = False
        Me.lvMembers.Name = "lvMembers"
        Me.lvMembers.Size = New System.Drawing.Size(280, 248)
        Me.lvMembers.TabIndex = 4
        Me.lvMembers.View = System.Windows.Forms.View.Details
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(16, 56)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(280, 16)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Grid and Shape Members"
        '
        'btnMemberClear
        '
        Me.btnMemberClear.Location = New System.Drawing.Point(104, 16)
        Me.btnMemberClear.Name = "btnMemberClear"
        Me.btnMemberClear.Size = New System.Drawing.Size(80, 24)
        Me.btnMemberClear.TabIndex = 1
        Me.btnMemberClear.Text = "Clear Mbrs"
        '
        'btnGetMembers
        '
        Me.btnGetMembers.Location = New System.Drawing.Point(16, 16)
        Me.btnGetMembers.Name = "btnGetMembers"
        Me.btnGetMembers.Size = New System.Drawing.Size(80, 24)
        Me.btnGetMembers.TabIndex = 0
        Me.btnGetMembers.Text = "Get Mbrs"
        '
        'grpLookup
        '
        Me.grpLookup.Controls.Add(Me.btnRestore)
        Me.grpLookup.Controls.Add(Me.Label3)
        Me.grpLookup.Controls.Add(Me.Cross)
        Me.grpLookup.Controls.Add(Me.Label5)
        Me.grpLookup.Controls.Add(Me.Label4)
        Me.grpLookup.Controls.Add(Me.Address)
        Me.grpLookup.Controls.Add(Me.Label6)
        Me.grpLookup.Controls.Add(Me.Street)
        Me.grpLookup.Controls.Add(Me.State)
        Me.grpLookup.Controls.Add(Me.Label1)
        Me.grpLookup.Controls.Add(Me.Label2)
        Me.grpLookup.Controls.Add(Me.btnSwap)
        Me.grpLookup.Controls.Add(Me.County)
        Me.grpLookup.Controls.Add(Me.Place)
        Me.grpLookup.Location = New System.Drawing.Point(8, 8)
        Me.grpLookup.Name = "grpLookup"
        Me.grpLookup.Size = New System.Drawing.Size(336, 162)
        Me.grpLookup.TabIndex = 1
        Me.grpLookup.TabStop = False
        Me.grpLookup.Text = "Lookup"
        '
        'btnRestore
        '
        Me.btnRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRestore.Location = New System.Drawing.Point(192, 12)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(128, 24)
        Me.btnRestore.TabIndex = 12
        Me.btnRestore.Text = "Restore From Ticket"
        '
        'Label3
        '
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Place"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cross
        '
        Me.Cross.Location = New System.Drawing.Point(72, 136)
        Me.Cross.Name = "Cross"
        Me.Cross.Size = New System.Drawing.Size(200, 20)
        Me.Cross.TabIndex = 5
        Me.Cross.Text = ""
        '
        'Label5
        '
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(8, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Street"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(8, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Address"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Address
        '
        Me.Address.Location = New System.Drawing.Point(72, 88)
        Me.Address.Name = "Address"
        Me.Address.Size = New System.Drawing.Size(56, 20)
        Me.Address.TabIndex = 3
        Me.Address.Text = ""
        '
        'Label6
        '
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(8, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Cross"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Street
        '
        Me.Street.Location = New System.Drawing.Point(72, 112)
        Me.Street.Name = "Street"
        Me.Street.Size = New System.Drawing.Size(200, 20)
        Me.Street.TabIndex = 4
        Me.Street.Text = ""
        '
        'State
        '
        Me.State.BackColor = System.Drawing.Color.White
        Me.State.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.State.Location = New System.Drawing.Point(72, 16)
        Me.State.Name = "State"
        Me.State.ReadOnly = True
        Me.State.Size = New System.Drawing.Size(32, 20)
        Me.State.TabIndex = 0
        Me.State.Text = ""
        '
        'Label1
        '
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "State"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "County"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnSwap
        '
        Me.btnSwap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSwap.Location = New System.Drawing.Point(280, 122)
        Me.btnSwap.Name = "btnSwap"
        Me.btnSwap.Size = New System.Drawing.Size(48, 24)
        Me.btnSwap.TabIndex = 6
        Me.btnSwap.Text = "Swap"
        '
        'County
        '
        Me.County.BackColor = System.Drawing.Color.White
        Me.County.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.County.Location = New System.Drawing.Point(72, 40)
        Me.County.Name = "County"
        Me.County.ReadOnly = True
        Me.County.Size = New System.Drawing.Size(248, 20)
        Me.County.TabIndex = 1
        Me.County.Text = ""
        '
        'Place
        '
        Me.Place.BackColor = System.Drawing.Color.White
        Me.Place.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Place.Location = New System.Drawing.Point(72, 64)
        Me.Place.Name = "Place"
        Me.Place.Size = New System.Drawing.Size(248, 20)
        Me.Place.TabIndex = 2
        Me.Place.Text = ""
        '
        'btnVoiceRecording
        '
        Me.btnVoiceRecording.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVoiceRecording.Location = New System.Drawing.Point(632, 8)
        Me.btnVoiceRecording.Name = "btnVoiceRecording"
        Me.btnVoiceRecording.Size = New System.Drawing.Size(144, 24)
        Me.btnVoiceRecording.TabIndex = 2
        Me.btnVoiceRecording.Text = "Load &Voice Recording"
        '
        'Label_RecordingTime
        '
        Me.Label_RecordingTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_RecordingTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_RecordingTime.Location = New System.Drawing.Point(552, 8)
        Me.Label_RecordingTime.Name = "Label_RecordingTime"
        Me.Label_RecordingTime.Size = New System.Drawing.Size(72, 24)
        Me.Label_RecordingTime.TabIndex = 3
        Me.Label_RecordingTime.Text = "00:00:00"
        Me.Label_RecordingTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label_RecordingTime.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 250
        '
        'FormTicketDisplay
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(920, 630)
        Me.Controls.Add(Me.TabControlTicket)
        Me.Controls.Add(Me.Panel_TOP)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(928, 664)
        Me.Name = "FormTicketDisplay"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "TICKET"
        Me.Panel_TOP.ResumeLayout(False)
        Me.TabControlTicket.ResumeLayout(False)
        Me.TabPage_Ticket.ResumeLayout(False)
        Me.TabPage_Verifies.ResumeLayout(False)
        Me.TabPage_Updates.ResumeLayout(False)
        Me.TabPage_Comments.ResumeLayout(False)
        Me.TabPage_RENREREL_Remarks.ResumeLayout(False)
        Me.TabPage_Members.ResumeLayout(False)
        Me.TabPage_Polygons.ResumeLayout(False)
        Me.TabPage_Deliveries.ResumeLayout(False)
        Me.TabPage_Responses.ResumeLayout(False)
        Me.TabPage_Appointments.ResumeLayout(False)
        Me.TabPage_Map.ResumeLayout(False)
        Me.Panel_MAP_BOTTOM.ResumeLayout(False)
        Me.Panel_MAP_LEFT.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabFind.ResumeLayout(False)
        Me.tabParcel.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.tabIntersection.ResumeLayout(False)
        Me.tabGrid.ResumeLayout(False)
        Me.tabPlace.ResumeLayout(False)
        Me.tabLatLong.ResumeLayout(False)
        Me.tabRRMarkers.ResumeLayout(False)
        Me.tabLocation.ResumeLayout(False)
        Me.tabImage.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.tbImageRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbImageGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbImageBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbImageGamma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbImageTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMembers.ResumeLayout(False)
        Me.grpLookup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
