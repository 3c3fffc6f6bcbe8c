' Holds the state of a Windows Forms dialog: public references to other application objects that
' callers assign, WithEvents fields for its controls, and private flags and counters with initial
' values. Construction runs the base Form constructor, then the field initializers, then
' InitializeComponent to build the controls. Disposal releases the designer component container
' before the base Form cleans up.
Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These public fields have no initializer, so each stays Nothing until outside code assigns
    ''' it.
    ''' </summary>
    Public m_AppData As AppData
    Public m_SearchCriteria As TicketSearchCriteria
    Public m_Form1 As Form1

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls' events. Each field stays Nothing
    ''' until InitializeComponent assigns it, so event code cannot run before construction ends.
    ''' </summary>
    Friend WithEvents txtGrids2 As System.Windows.Forms.TextBox
    Friend WithEvents Label_BestTime As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtMember As System.Windows.Forms.TextBox
    Friend WithEvents txtTicketPriority As System.Windows.Forms.TextBox
    Friend WithEvents txtBestTime As System.Windows.Forms.TextBox
    Friend WithEvents Label_Depth As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents ComboBox_Member As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_WorkDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDepth7ft As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker_WorkDate_TO As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker_WorkDate_FROM As System.Windows.Forms.DateTimePicker
    Friend WithEvents CheckBox_Completed As System.Windows.Forms.CheckBox
    Friend WithEvents txtTicket As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Operator As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_Channel As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxPreMarked As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxMeet_VUPS As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_TicketCategory As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox_TicketPriority As System.Windows.Forms.ComboBox
    Friend WithEvents LabelContact As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents Label_Extent As System.Windows.Forms.Label
    Friend WithEvents txtExtent As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxPolygon As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel_Columns_Check_Default As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel_Columns_Check_None As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel_Columns_Check_All As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPage_COLUMNS As System.Windows.Forms.TabPage
    Friend WithEvents Panel_BOTTOM As System.Windows.Forms.Panel
    Friend WithEvents TabPage_SEARCH As System.Windows.Forms.TabPage
    Friend WithEvents Panel_TOP As System.Windows.Forms.Panel
    Friend WithEvents Panel_GRIDS As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtGrids1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' The initializers of these private fields run right after MyBase.New and before
    ''' InitializeComponent. They already hold True, 0 or (0,0) when the controls are created.
    ''' </summary>
    Private m_bTicketNumberClearDates As Boolean = True
    Private m_bInitialActivation As Boolean = True
    Private m_nMaxSearchDays As Integer = 0

    Private m_nCheckBoxesVisible As Integer = 0
    ''' <summary>
    ''' Starts as the origin point (0,0), not Nothing, because Point is a value type.
    ''' </summary>
    Private m_ptCheckBoxPosition As System.Drawing.Point = New System.Drawing.Point(0, 0)

    Private m_bDropListCountyCombo As Boolean = True

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' The base Form must be built first; VB then runs the field initializers before the next
        ' statement.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are disposed only on an explicit Dispose call, where disposing is
        ' True, and never from the finalizer path, where it is False.
        If disposing Then
            ' The container is only there if the designer created one, so a Nothing check avoids a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether disposing is True or False, so the base Form always does its own cleanup.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

End Class
