''' <summary>
''' Checks that the search dialog adapts to the center the server reports. OpenSearch wires a
''' FormSearch to the main window, its app data and its search criteria before Show, as Form1's
''' SEARCH does. For USAS the row-limit combo must offer the extra "Limit 10,000" choice. For JULIE
''' a center-only check box must be visible.
''' </summary>
Public Class CenterTests

    ' The search dialog as Form1's SEARCH opens it, loaded.
    Private Shared Function OpenSearch(ByVal main As TicketSearch.Form1) As TicketSearch.FormSearch
        Dim search As New TicketSearch.FormSearch()
        search.m_Form1 = main
        search.m_AppData = main.m_AppData
        search.m_SearchCriteria = main.m_SearchCriteria
        search.Show()
        Return search
    End Function

    <Theory>
    <InlineData("USAS", "Limit 10,000")>
    <InlineData("JULIE", "CheckBoxPreMarked")>
    Public Sub SearchDialogFollowsTheCenter(ByVal center As String, ByVal centerOnly As String)
        Using server As New StandIn(center)
            Using search As TicketSearch.FormSearch = OpenSearch(StandIn.MainWindow(server.Login()))
                If center = "USAS" Then
                    Assert.Contains(centerOnly, StandIn.Find(Of ComboBox)(search, "ComboBoxMaxRows").Items.Cast(Of Object).Select(Function(o) o.ToString()))
                Else
                    Assert.True(StandIn.Find(Of CheckBox)(search, centerOnly).Visible)
                End If
            End Using
        End Using
    End Sub

End Class
