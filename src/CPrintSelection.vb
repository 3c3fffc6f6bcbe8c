''' <summary>
''' Print option flags. By default tickets print with details and the map, while the ticket list,
''' member deliveries, contacts, in-house comments and selection-only are off.
''' </summary>
Public Class CPrintSelection
    Public m_bPrintTicketList As Boolean = False
    Public m_bPrintTickets As Boolean = True
    Public m_bIncludeDetails As Boolean = True
    Public m_bIncludeMemberDeliveries As Boolean = False
    Public m_bIncludeMemberContacts As Boolean = False
    Public m_bIncludeInHouseComments As Boolean = False
    Public m_bIncludeMap As Boolean = True
    Public m_bPrintSelectionOnly As Boolean = False
End Class
