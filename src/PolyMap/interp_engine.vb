' Forwards every call to a single interp_engine0 created by the constructor, optionally with a
' query string. Parse status, error text, print output and both eval overloads come straight from
' it, evaluating against either a Shapefiles row or a structure with attribute values.
Namespace PolyMap
    Public Class interp_engine
        Dim ie0 As interp_engine0

        Public Sub New()
            ie0 = New interp_engine0
        End Sub

        Public Sub New(ByVal query As String)
            ie0 = New interp_engine0(query)
        End Sub

        Public ReadOnly Property parse_success() As Boolean
            Get
                Return ie0.parse_success
            End Get
        End Property

        Public ReadOnly Property errors() As String
            Get
                Return ie0.errors
            End Get
        End Property

        Public Function print() As String
            Return ie0.print()
        End Function

        Public Function eval(ByRef sf As Shapefiles, ByVal row As Integer) As Boolean
            Return ie0.eval(sf, row)
        End Function

        Public Function eval(ByRef mls As MapLayerStructure, ByVal attribs As String()) As Boolean
            Return ie0.eval(mls, attribs)
        End Function
    End Class
End Namespace
