' Carries one FormGetDataThread run's inputs and outputs between UI and worker: queries, flags,
' the AppData used for querying, per-query DataSets and the overall result.
Option Strict On
Option Explicit On 
Public Class FormGetDataThreadParam
    Public m_bSuccess As Boolean = False
    Public m_AppData As AppData = Nothing
    Public m_bMainServerQueryOverride As Boolean = False
    Public m_bAsBulk As Boolean = False
    Public m_SQLDS_COMMANDS As ArrayList = New ArrayList(8)
    Public m_SQLDS_COMMANDS_RESULTS As ArrayList = New ArrayList(8)
    Public Sub ClearData()
        m_SQLDS_COMMANDS.Clear()
        m_SQLDS_COMMANDS_RESULTS.Clear()
    End Sub
End Class
