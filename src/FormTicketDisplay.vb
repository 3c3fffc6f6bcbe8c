' Holds the state and the child controls of a Windows Forms window that shows one ticket on tab
' pages. The state covers a recorded sound buffer and its play timing, quick map data, four status
' bar panels, print options with fonts and a page counter, and a sorted list of member
' notifications. The controls are declared Friend WithEvents, so event handlers can attach to them
' through Handles clauses. Disposal releases the component container before the base Form cleans
' itself up.
Imports System
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Button
Imports System.Math
Imports System.DirectoryServices
Imports System.Web.Mail

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' These three fields start empty and are Public, so whoever creates the form can assign them
    ''' after New returns; nothing in this class sets them.
    ''' </summary>
    Public m_AppData As AppData = Nothing
    Public m_TicketData As CTicketData = Nothing
    Public m_szLTSDB As String = ""
    ''' <summary>
    ''' This flag starts True, unlike the print flags below, which default to False.
    ''' </summary>
    Private m_bInitialActivate As Boolean = True
    ''' <summary>
    ''' The byte array stays Nothing unless it is assigned, because it has no empty default, so code
    ''' that reads it must check for Nothing first.
    ''' </summary>
    Private m_WAV_Recording As Byte() = Nothing
    Private m_WAV_PlayStarted As DateTime = DateTime.MinValue
    ''' <summary>
    ''' New TimeSpan(0L) is zero ticks, the same value as TimeSpan.Zero. An unset length therefore
    ''' adds nothing to m_WAV_PlayStarted: DateTime.MinValue plus zero is still DateTime.MinValue.
    ''' </summary>
    Private m_WAV_PlayLength As TimeSpan = New TimeSpan(0L)
    Public m_bMapTabHit As Boolean = False
    ''' <summary>
    ''' This object is created inline rather than left as Nothing, so it exists before
    ''' InitializeComponent runs and before any outside caller reaches the Public field.
    ''' </summary>
    Public m_QMAP As CQuickMapData = New CQuickMapData()
    ''' <summary>
    ''' The four status bar panels are created by field initializers, so they exist before
    ''' InitializeComponent runs. Each one stays an empty StatusBarPanel until it is added to a
    ''' StatusBar and given text.
    ''' </summary>
    Private pnlInfo As System.Windows.Forms.StatusBarPanel = New System.Windows.Forms.StatusBarPanel()
    Private pnlLat As System.Windows.Forms.StatusBarPanel = New System.Windows.Forms.StatusBarPanel()
    Private pnlLong As System.Windows.Forms.StatusBarPanel = New System.Windows.Forms.StatusBarPanel()
    Private pnlAltitude As System.Windows.Forms.StatusBarPanel = New System.Windows.Forms.StatusBarPanel()
    ''' <summary>
    ''' All six print flags default to False, so nothing is selected for printing until they are
    ''' set.
    ''' </summary>
    Private m_bPrintTicket As Boolean
    Private m_bPrintTicketDetails As Boolean
    Private m_bPrintTicketDeliveries As Boolean
    Private m_bPrintMemberContacts As Boolean
    Private m_bPrintInHouseComments As Boolean
    Private m_bPrintMap As Boolean
    Private m_szPrintTicketText As String
    ''' <summary>
    ''' A StringReader reads its string forward only once, and ReadLine returns Nothing at the end.
    ''' Reading m_szPrintTicketText a second time needs a new reader.
    ''' </summary>
    Private m_SR_TicketText As System.IO.StringReader = Nothing
    Private m_FontHeader As System.Drawing.Font = Nothing
    Private m_FontDetail As System.Drawing.Font = Nothing
    ''' <summary>
    ''' Both heights default to 16 while the fonts are still Nothing, so a line height is available
    ''' before either font exists.
    ''' </summary>
    Private m_nFontDetailHeight As Integer = 16
    Private m_nFontHeaderHeight As Integer = 16
    Private m_nPrintPage As Integer = 0
    ''' <summary>
    ''' A SortedList keeps its entries ordered by key. Add throws ArgumentException on a duplicate
    ''' key and ArgumentNullException on a Nothing key, while assigning through the Item property
    ''' replaces the existing entry instead.
    ''' </summary>
    Private MemberNotifications As System.Collections.SortedList = New System.Collections.SortedList()

    ''' <summary>
    ''' In Visual Basic the field initializers above run right after MyBase.New() and before the
    ''' rest of this body, so the inline objects are ready when InitializeComponent builds the
    ''' controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True for an explicit Dispose call and False when this is reached from the
        ' finalizer; other managed objects such as components may be touched only in the first
        ' case.
        If disposing Then
            ' components stays Nothing when the form owns no container-held components, and this
            ' check avoids a NullReferenceException in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form is disposed last in both cases, so it releases its own handle and
        ' resources after the components are already gone.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' Friend WithEvents lets methods handle these controls' events through Handles clauses.
    ''' Assigning a different instance to one of these fields moves those handlers onto the new
    ''' control.
    ''' </summary>
    Friend WithEvents TabPage_Deliveries As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

    Friend WithEvents txtImageGreen As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A TrackBar keeps its Value between Minimum and Maximum, and setting Value outside that range
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents tbImageGamma As System.Windows.Forms.TrackBar
    Friend WithEvents lbl235243 As System.Windows.Forms.Label
    Friend WithEvents tbImageBlue As System.Windows.Forms.TrackBar
    Friend WithEvents tbImageGreen As System.Windows.Forms.TrackBar
    Friend WithEvents tbImageRed As System.Windows.Forms.TrackBar

    Friend WithEvents txtImageRed As System.Windows.Forms.TextBox
    Friend WithEvents txtImageTransparency As System.Windows.Forms.TextBox
    Friend WithEvents tabImage As System.Windows.Forms.TabPage
    Friend WithEvents btnParcelHide As System.Windows.Forms.Button
    Friend WithEvents btnParcelUse As System.Windows.Forms.Button
    Friend WithEvents btnParcelCopyFromStreet As System.Windows.Forms.Button
    Friend WithEvents btnOwner As System.Windows.Forms.Button
    Friend WithEvents btnParcelFind As System.Windows.Forms.Button
    Friend WithEvents btnParcelSearch As System.Windows.Forms.Button
    Friend WithEvents txtParcelSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnParcelInfo As System.Windows.Forms.Button
    Friend WithEvents txtParcelClass As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtParcelName As System.Windows.Forms.TextBox
    Friend WithEvents btnParcelShow As System.Windows.Forms.Button
    Friend WithEvents txtParcelOwner As System.Windows.Forms.TextBox
    Friend WithEvents Label_RecordingTime As System.Windows.Forms.Label
    ''' <summary>
    ''' A ListBox reports SelectedIndex as -1 when nothing is selected, and SelectedItem is then
    ''' Nothing, so code reading these lists must handle that case.
    ''' </summary>
    Friend WithEvents ParcelList As System.Windows.Forms.ListBox
    Friend WithEvents tabParcel As System.Windows.Forms.TabPage
    Friend WithEvents tktLocation As System.Windows.Forms.TextBox
    Friend WithEvents tabLocation As System.Windows.Forms.TabPage
    Friend WithEvents btnRRShow As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRRSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnRRSearch As System.Windows.Forms.Button
    Friend WithEvents RRMarkerList As System.Windows.Forms.ListBox
    Friend WithEvents Panel_TOP As System.Windows.Forms.Panel
    Friend WithEvents btnRRFind As System.Windows.Forms.Button
    Friend WithEvents tabRRMarkers As System.Windows.Forms.TabPage
    Friend WithEvents btnJumpToLatLongRemove As System.Windows.Forms.Button
    Friend WithEvents TabPage_USAS_Remarks As System.Windows.Forms.TabPage
    Friend WithEvents btnJumpToLatLongClear As System.Windows.Forms.Button
    Friend WithEvents btnVoiceRecording As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' These text boxes hold only strings, so coordinates typed here must be parsed before use.
    ''' Text that is not a number makes Double.Parse throw FormatException.
    ''' </summary>
    Friend WithEvents JumpToLong As System.Windows.Forms.TextBox
    Friend WithEvents JumpToLat As System.Windows.Forms.TextBox
    Friend WithEvents btnJumpToLatLong As System.Windows.Forms.Button
    Friend WithEvents tabLatLong As System.Windows.Forms.TabPage
    Friend WithEvents btnCopyToPlace As System.Windows.Forms.Button
    Friend WithEvents btnCopyFromPlace As System.Windows.Forms.Button
    Friend WithEvents PlaceSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnPlaceSearch As System.Windows.Forms.Button
    Friend WithEvents PlaceList As System.Windows.Forms.ListBox
    Friend WithEvents txtRemarksUSAS As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label_Map_LimitedMemberDataAccess As System.Windows.Forms.Label
    Friend WithEvents btnPlaceFind As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tabPlace As System.Windows.Forms.TabPage
    Friend WithEvents btnGridSearchAdd As System.Windows.Forms.Button
    Friend WithEvents btnGridDelete As System.Windows.Forms.Button
    Friend WithEvents btnGridAdd As System.Windows.Forms.Button
    Friend WithEvents btnGridsSelectedClear As System.Windows.Forms.Button
    Friend WithEvents lstGridsSelected As System.Windows.Forms.ListBox
    Friend WithEvents GridSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnGridSearch As System.Windows.Forms.Button
    Friend WithEvents GridList As System.Windows.Forms.ListBox
    Friend WithEvents btnImageShowVGIN As System.Windows.Forms.Button
    Friend WithEvents btnGridFind As System.Windows.Forms.Button
    Friend WithEvents tabGrid As System.Windows.Forms.TabPage
    Friend WithEvents btnCopyIntesection As System.Windows.Forms.Button
    Friend WithEvents btnSearchIntersection As System.Windows.Forms.Button
    Friend WithEvents btnFindIntersect As System.Windows.Forms.Button
    Friend WithEvents Intersections As System.Windows.Forms.ListBox
    Friend WithEvents tabIntersection As System.Windows.Forms.TabPage
    Friend WithEvents btnCopyFromCross As System.Windows.Forms.Button
    Friend WithEvents btnCopyFromStreet As System.Windows.Forms.Button
    Friend WithEvents Search As System.Windows.Forms.TextBox
    Friend WithEvents Searches As System.Windows.Forms.ListBox
    Friend WithEvents cbOrthoStreets As System.Windows.Forms.CheckBox
    Friend WithEvents Streets2 As System.Windows.Forms.ListBox
    Friend WithEvents btnCopyCross2 As System.Windows.Forms.Button
    Friend WithEvents btnCopyStreet2 As System.Windows.Forms.Button
    Friend WithEvents tabSearch As System.Windows.Forms.TabPage
    Friend WithEvents btnCopyCross As System.Windows.Forms.Button
    Friend WithEvents btnCopyStreet As System.Windows.Forms.Button
    Friend WithEvents btnFindCross As System.Windows.Forms.Button
    Friend WithEvents btnFindStreet As System.Windows.Forms.Button
    Friend WithEvents Streets As System.Windows.Forms.ListBox
    Friend WithEvents tabFind As System.Windows.Forms.TabPage
    Friend WithEvents lvMembers As System.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Place As System.Windows.Forms.TextBox
    Friend WithEvents County As System.Windows.Forms.TextBox
    Friend WithEvents btnSwap As System.Windows.Forms.Button
    Friend WithEvents State As System.Windows.Forms.TextBox
    Friend WithEvents Street As System.Windows.Forms.TextBox
    Friend WithEvents Address As System.Windows.Forms.TextBox
    Friend WithEvents Cross As System.Windows.Forms.TextBox
    Friend WithEvents grpLookup As System.Windows.Forms.GroupBox
    Friend WithEvents Panel_MAP_BOTTOM As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel_MAP_LEFT As System.Windows.Forms.Panel
    Friend WithEvents TabControlTicket As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_Map As System.Windows.Forms.TabPage
    Friend WithEvents ListViewVerifies As System.Windows.Forms.ListView
    Friend WithEvents ListViewUpdates As System.Windows.Forms.ListView
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ListViewAppointments As System.Windows.Forms.ListView
    Friend WithEvents ListViewDeliveries As System.Windows.Forms.ListView
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ListViewPolygons As System.Windows.Forms.ListView
    Friend WithEvents ListViewMembers As System.Windows.Forms.ListView
    Friend WithEvents TabPage_Verifies As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Updates As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPage_Appointments As System.Windows.Forms.TabPage
    Friend WithEvents TabPage_Responses As System.Windows.Forms.TabPage
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage_Polygons As System.Windows.Forms.TabPage
    Friend WithEvents txtTicket As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TabPage_Members As System.Windows.Forms.TabPage
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents TabPage_Comments As System.Windows.Forms.TabPage
    ''' <summary>
    ''' System.Windows.Forms is imported but neither System.Timers nor System.Threading is, so Timer
    ''' here is the Windows Forms timer. Its Tick event runs on the UI thread and fires only while
    ''' Enabled is True.
    ''' </summary>
    Friend WithEvents Timer1 As Timer
    ''' <summary>
    ''' TabPage resolves through the same import to System.Windows.Forms.TabPage, the same type as
    ''' the fully qualified tab pages declared above.
    ''' </summary>
    Friend WithEvents TabPage_Ticket As TabPage
End Class
