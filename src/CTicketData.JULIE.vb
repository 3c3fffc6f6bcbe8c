' Turns short ticket codes into header keywords. The priority helper picks an urgency word, the
' type helper picks a retransmit, cancel, void or extend word, and the lookup helper builds a word
' list from the lookup method and the damage, exposure, meet and second-notice flags. The helpers
' share no state. The first two return words padded with a space on each side, while the lookup
' helper trims its final text.
Option Strict Off
Option Explicit On

Partial Public Class CTicketData

    Private Function HELPER_JULIE_HeaderPriority(ByVal szPriority As String, _
                                                   ByVal szType As String, _
                                                   ByVal szHeader As String, _
                                                   ByVal szRemarks As String) As String
        Dim szStatus As String

        'HEADER1:PRIORITY---------------------------------
        'Priority
        Select Case szPriority.ToUpper()
            Case "EMER", "DAMG"
                szStatus = " EMERGENCY "
            Case "RUSH", "INPR"
                szStatus = " RUSH "
            Case "INSF", "SHRT"
                szStatus = " SHORT "
            Case "DSGN"
                szStatus = " DESIGN "
            Case Else
                szStatus = " NORMAL NOTICE "
        End Select

        ' This type check is case-sensitive, unlike the other helpers. It replaces the priority
        ' word only when the remarks hold the exact phrase and the header starts with neither
        ' NOSHOW nor INCOMPLETE.
        If szType = "2NDR" Then
            If Not szHeader.StartsWith("NOSHOW") And Not szHeader.StartsWith("INCOMPLETE") Then
                If szRemarks.IndexOf("CALLER ADVISED OF LEGAL CONSEQUENCES") >= 0 Then
                    szStatus = " INSUFFICIENT NOTICE "
                End If
            End If
        End If

        Return szStatus
    End Function

    Private Function HELPER_JULIE_HeaderType(ByVal szPriority As String, _
                                                ByVal szType As String, _
                                                ByVal szCategory As String) As String
        Select Case szType.ToUpper()
            ' UPDT gives EXTEND only with category EXTN. Otherwise it falls through to the empty
            ' result.
            Case "UPDT" '-----------------------------------------------
                If szCategory.ToUpper() = "EXTN" Then
                    Return " EXTEND "
                End If
            Case "RXMT", "NSHW", "2NDR", "3RDR" '-----------------------
                Return " RETRAN "
            Case "CNCL" '-----------------------------------------------
                Return " CANCEL "
            Case "VOID" '-----------------------------------------------
                Return " VOID "
            Case "EXTN" '-----------------------------------------------
                Return " EXTEND "
        End Select

        ' Unknown types and non-extension updates give an empty string.
        Return ""
    End Function

    Private Function HELPER_JULIE_HeaderLookup(ByVal szLookup As String, _
                                               ByVal bMeet As Boolean, _
                                               ByVal szPriority As String, _
                                               ByVal szCategory As String, _
                                               ByVal szType As String, _
                                               ByVal szHeader As String) As String
        Dim szResult As String = ""

        ' An unknown lookup code leaves the result empty, so the later words have no leading word.
        Select Case szLookup.ToUpper()
            Case "CNTY"
                szResult = " COUNTY "
            Case "PLCE"
                szResult = " PLACE "
            Case "GRID"
                szResult = " GRID "
            Case "STRT", "QMAP"
                szResult = " STREET "
            Case "*" 'WholeCounty
                szResult = " DIRECT "
        End Select

        ' Each step trims the text built so far before appending a padded word. For example, GRID
        ' with a DAMG priority and bMeet gives " GRID ", then "GRID DAMAGE ", then "GRID DAMAGE
        ' MEET ".
        If szPriority.ToUpper() = "DAMG" Or szCategory.ToUpper() = "DAMG" Then
            szResult = szResult.Trim() & " DAMAGE "
        End If

        If szCategory.ToUpper() = "EXPS" Then
            szResult = szResult.Trim() & " EXPOSED "
        End If

        If bMeet Then
            szResult = szResult.Trim() & " MEET "
        End If
        If szType.ToUpper() = "2NDR" Then
            ' A non-empty header is appended as given. For example, STRT with header INCOMPLETE
            ' gives "STREET INCOMPLETE ".
            If szHeader.Length > 0 Then
                szResult = String.Format("{0} {1} ", szResult.Trim(), szHeader)
            Else
                szResult = szResult.Trim() & " NOSHOW "
            End If
        End If

        ' The final trim drops the outer spaces that the other helpers keep.
        Return (szResult.Trim())
    End Function


End Class
