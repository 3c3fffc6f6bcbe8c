' Compiles a text filter query into a tree of interp_engine0 nodes and tests attribute records
' against it. The constructor upper-cases the query and tokenizes it into a queue that always ends
' with an eos token. A recursive-descent parse then builds nodes that are a term, an and, an or, a
' not, or an op_left wrapper that only forwards to its left child, and scrublefttypenodes removes
' nested wrappers. eval is called once per record, with either a Shapefiles and row number or a
' MapLayerStructure and a value array; its first call resolves every attribute name to a column
' index and caches it on the nodes. print renders the tree as a fully parenthesized string.
Namespace PolyMap
Public Class interp_engine0
    ''' <summary>
    ''' One lexical unit; for term tokens attrib holds the field name, rop the comparison and value
    ''' the operand, and numeric is True only for an unquoted operand that IsNumeric accepts.
    ''' </summary>
    Private Structure token
        Enum tokentype
            lpar
            rpar
            land
            lor
            lnot
            term
            eos
        End Enum
        Dim type As tokentype
        Dim attrib As String
        Dim rop As ie_relop
        Dim numeric As Boolean
        Dim value As String
    End Structure
    ''' <summary>
    ''' op_left marks a scaffolding node that parse creates and parseA may later overwrite with
    ''' op_and or op_or; any op_left left behind is evaluated by delegating to left.
    ''' </summary>
    Enum IE_logical_op
        op_left
        op_and
        op_or
        op_not
        op_term
    End Enum
    ''' <summary>
    ''' LK is written "~" in a query and evaluated with the VB Like operator.
    ''' </summary>
    Enum ie_relop
        LT
        LE
        EQ
        NE
        GT
        GE
        LK
    End Enum
    ''' <summary>
    ''' Set on each node by setattribindexes; the root's resolution walk also sets it on every
    ''' child, so nested eval calls skip the lookup.
    ''' </summary>
    Public attribindexesset As Boolean = False

    Public parse_success As Boolean
    Public errors As String
    ''' <summary>
    ''' With no query parse_success stays False, so any eval on this instance throws.
    ''' </summary>
    Sub New()
        parse_success = False
        errors = "No query provided during new"
    End Sub
    Sub New(ByVal query As String)
        Dim q As New Queue
        If Not tokenize(q, query) Then Throw New Exception("cannot tokenize query")
        ' The parse must also stop exactly at eos, so "A=1 )" fails because the stray ")" is left
        ' in the queue.
        parse_success = parse(q) AndAlso CType(q.Peek(), token).type = token.tokentype.eos
        If parse_success Then
            scrublefttypenodes()
        End If
    End Sub
    ''' <summary>
    ''' Handles E -&gt; T A: this node is reset to an op_left wrapper, its new left child parses one
    ''' T, and parseA may turn this node into a binary operator. "a &amp; b | c" becomes and(a,
    ''' or(b, c)), so operators group to the right with no precedence between &amp; and |.
    ''' </summary>
    Private Function parse(ByRef q As Queue) As Boolean
        logical_op = IE_logical_op.op_left
        left = New interp_engine0()
        If Not left.parseT(q) Then Return False
        If Not parseA(q) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' A parenthesized group is parsed into this same node by calling parse on Me, so it adds no
    ''' tree level. After "-" the child parses a whole expression up to ")" or the end, so "-A=1
    ''' &amp; B=2" negates the conjunction, not just A=1.
    ''' </summary>
    Private Function parseT(ByRef q As Queue) As Boolean
        Dim t As token
        Select Case CType(q.Peek(), token).type
            Case token.tokentype.lpar
                q.Dequeue()
                If Not parse(q) Then Return False
                ' Peek cannot hit an empty queue because the eos token is never dequeued by any
                ' parse method.
                t = CType(q.Peek(), token)
                If t.type <> token.tokentype.rpar Then Return False
                q.Dequeue()
                Return True
            Case token.tokentype.lnot
                logical_op = IE_logical_op.op_not
                left = New interp_engine0()
                q.Dequeue()
                If Not left.parse(q) Then Return False
                Return True
            Case token.tokentype.term
                logical_op = IE_logical_op.op_term
                attribname = CType(q.Peek(), token).attrib
                relop = CType(q.Peek(), token).rop
                value = CType(q.Peek(), token).value
                relopnumeric = CType(q.Peek(), token).numeric
                q.Dequeue()
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' On &amp; or | it makes this node binary and builds right as an op_left wrapper holding the
    ''' next T, then recurses on that wrapper so further operators nest to the right. On any other
    ''' token it consumes nothing and returns True, leaving ")" or eos for the caller.
    ''' </summary>
    Private Function parseA(ByRef q As Queue) As Boolean
        Dim t1 As Boolean = CType(q.Peek(), token).type = token.tokentype.land
        Dim t As token = CType(q.Peek(), token)
        If t1 Or t.type = token.tokentype.lor Then
            t = CType(q.Peek(), token)
            If t.type = token.tokentype.land Then logical_op = IE_logical_op.op_and Else logical_op = IE_logical_op.op_or
            q.Dequeue()
            right = New interp_engine0()
            right.logical_op = IE_logical_op.op_left
            right.left = New interp_engine0()
            If Not right.left.parseT(q) Then Return False
            If Not right.parseA(q) Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Replaces each chain of op_left children with the first non-wrapper node beneath it, then
    ''' recurses into that node. The node itself is never replaced, so the root can remain op_left.
    ''' </summary>
    Private Sub scrublefttypenodes()
        If logical_op <> IE_logical_op.op_term Then
            While left.logical_op = IE_logical_op.op_left
                left = left.left
            End While
            left.scrublefttypenodes()
            If logical_op = IE_logical_op.op_and Or logical_op = IE_logical_op.op_or Then
                While right.logical_op = IE_logical_op.op_left
                    right = right.left
                End While
                right.scrublefttypenodes()
            End If
        End If
    End Sub


    ''' <summary>
    ''' left is used by every non-term node, right only by op_and and op_or, and attribname, relop,
    ''' relopnumeric and value only by op_term nodes.
    ''' </summary>
    Public logical_op As IE_logical_op
    Public left As interp_engine0
    Public right As interp_engine0
    Public attribname As String
    Public relop As ie_relop
    Public relopnumeric As Boolean
    Public value As String

    ''' <summary>
    ''' Every node is wrapped in " ( " and " ) ", so a lone term under an op_left root prints as " (
    ''' ( A=1 )  ) "; quotes from the query are not reproduced.
    ''' </summary>
    Function print() As String
        Dim s As String
        Dim t As String
        s = " ( "
        Select Case logical_op
            Case IE_logical_op.op_term
                s &= attribname
                Select Case relop
                    Case ie_relop.EQ : s &= "="
                    Case ie_relop.GE : s &= ">="
                    Case ie_relop.GT : s &= ">"
                    Case ie_relop.LE : s &= "<="
                    Case ie_relop.LK : s &= " ~ "
                    Case ie_relop.LT : s &= "<"
                    Case ie_relop.NE : s &= "<>"
                End Select
                s &= value
            Case IE_logical_op.op_and
                s &= left.print & " & "
                s &= right.print
            Case IE_logical_op.op_or
                s &= left.print & " | "
                s &= right.print
            Case IE_logical_op.op_not
                s &= "- " & left.print
            Case IE_logical_op.op_left
                s &= left.print
        End Select
        s &= " ) "
        Return s
    End Function
    ''' <summary>
    ''' Column index for this term's attribname, valid only on op_term nodes after setattribindexes
    ''' succeeds.
    ''' </summary>
    Public attribindx As Integer
    ''' <summary>
    ''' Resolves each term's column through getattribcol, where -1 means not found. The
    ''' non-short-circuit And resolves both subtrees even after one fails, and each node's flag
    ''' records whether its whole subtree resolved.
    ''' </summary>
    Public Function setattribindexes(ByRef sf As Shapefiles) As Boolean
        parse_success = True
        Select Case logical_op
            Case IE_logical_op.op_term
                attribindx = sf.getattribcol(attribname)
                attribindexesset = (attribindx > -1)
                Return attribindexesset
            Case IE_logical_op.op_and, IE_logical_op.op_or
                attribindexesset = (left.setattribindexes(sf) And right.setattribindexes(sf))
                Return attribindexesset
            Case IE_logical_op.op_left, IE_logical_op.op_not
                attribindexesset = left.setattribindexes(sf)
                Return attribindexesset
        End Select
    End Function
    ''' <summary>
    ''' Same walk against a MapLayerStructure; the FindAttribIndex result is what eval(mls, attribs)
    ''' uses to subscript attribs, so that array must follow the same field order.
    ''' </summary>
    Public Function setattribindexes(ByRef mls As MapLayerStructure) As Boolean
        parse_success = True
        Select Case logical_op
            Case IE_logical_op.op_term
                attribindx = mls.FindAttribIndex(attribname)
                attribindexesset = (attribindx > -1)
                Return attribindexesset
            Case IE_logical_op.op_and, IE_logical_op.op_or
                attribindexesset = (left.setattribindexes(mls) And right.setattribindexes(mls))
                Return attribindexesset
            Case IE_logical_op.op_left, IE_logical_op.op_not
                attribindexesset = left.setattribindexes(mls)
                Return attribindexesset
        End Select
    End Function

    ''' <summary>
    ''' Evaluates one shapefile row. Indexes are resolved once, on the first call, and later calls
    ''' reuse them whatever sf is passed.
    ''' </summary>
    Function eval(ByRef sf As Shapefiles, ByVal row As Integer) As Boolean
        If Not parse_success Then Throw New Exception("Can not evaluate because parse failed")
        If Not attribindexesset Then
            If Me.setattribindexes(sf) Then attribindexesset = True Else Throw New Exception("Unable to find all attributes used: " & errors)
        End If
        Select Case logical_op
            Case IE_logical_op.op_term
                ' The numeric path needs both an unquoted numeric operand and a column of type
                ' "N"c. For POP >= 1000 and a record holding 950, CDbl gives 950 >= 1000, which is
                ' False, whereas the text comparison "950" >= "1000" would be True.
                If relopnumeric AndAlso sf.attribtype(attribindx) = "N"c Then
                    Select Case relop
                        Case ie_relop.EQ : Return CDbl(sf.attrib(row, attribindx)) = CDbl(value)
                        Case ie_relop.GE : Return CDbl(sf.attrib(row, attribindx)) >= CDbl(value)
                        Case ie_relop.GT : Return CDbl(sf.attrib(row, attribindx)) > CDbl(value)
                        Case ie_relop.LE : Return CDbl(sf.attrib(row, attribindx)) <= CDbl(value)
                        ' In the numeric branch "~" matches the raw record text with Like, without
                        ' upper-casing it.
                        Case ie_relop.LK : Return sf.attrib(row, attribindx) Like value
                        Case ie_relop.LT : Return CDbl(sf.attrib(row, attribindx)) < CDbl(value)
                        Case ie_relop.NE : Return CDbl(sf.attrib(row, attribindx)) <> CDbl(value)
                        Case Else : Throw New Exception("un-evaluatable numeric relop")
                    End Select
                Else
                    Select Case relop
                        ' The query was upper-cased in tokenize, so the record text is upper-cased too
                        ' and the comparison ignores case.
                        Case ie_relop.EQ : Return sf.attrib(row, attribindx).ToUpper = value
                        Case ie_relop.GE : Return sf.attrib(row, attribindx).ToUpper >= value
                        Case ie_relop.GT : Return sf.attrib(row, attribindx).ToUpper > value
                        Case ie_relop.LE : Return sf.attrib(row, attribindx).ToUpper <= value
                        Case ie_relop.LK : Return sf.attrib(row, attribindx).ToUpper Like value
                        Case ie_relop.LT : Return sf.attrib(row, attribindx).ToUpper < value
                        Case ie_relop.NE : Return sf.attrib(row, attribindx).ToUpper <> value
                        Case Else : Throw New Exception("un-evaluatable string relop")
                    End Select
                End If
            Case IE_logical_op.op_and
                ' OrElse skips the right subtree whenever the left one is False.
                If Not left.eval(sf, row) OrElse Not right.eval(sf, row) Then Return False Else Return True
            Case IE_logical_op.op_or
                ' AndAlso evaluates the right subtree only when the left one is False.
                If Not left.eval(sf, row) AndAlso Not right.eval(sf, row) Then Return False Else Return True
            Case IE_logical_op.op_left
                Return left.eval(sf, row)
            Case IE_logical_op.op_not
                Return Not left.eval(sf, row)
            Case Else
                Throw New Exception("un-evaluatable logop")
        End Select
    End Function
    ''' <summary>
    ''' Mirrors the Shapefiles overload, taking values from attribs and the column type from
    ''' mls.fields at the cached index.
    ''' </summary>
    Function eval(ByRef mls As MapLayerStructure, ByVal attribs() As String) As Boolean
        If Not parse_success Then Throw New Exception("Can not evaluate because parse failed")
        If Not attribindexesset Then
            If Me.setattribindexes(mls) Then attribindexesset = True Else Throw New Exception("Unable to find all attributes used: " & errors)
        End If
        Select Case logical_op
            Case IE_logical_op.op_term
                If relopnumeric AndAlso mls.fields(attribindx).fieldtyp = "N"c Then
                    Select Case relop
                        Case ie_relop.EQ : Return CDbl(attribs(attribindx)) = CDbl(value)
                        Case ie_relop.GE : Return CDbl(attribs(attribindx)) >= CDbl(value)
                        Case ie_relop.GT : Return CDbl(attribs(attribindx)) > CDbl(value)
                        Case ie_relop.LE : Return CDbl(attribs(attribindx)) <= CDbl(value)
                        Case ie_relop.LK : Return attribs(attribindx) Like value
                        Case ie_relop.LT : Return CDbl(attribs(attribindx)) < CDbl(value)
                        Case ie_relop.NE : Return CDbl(attribs(attribindx)) <> CDbl(value)
                        Case Else : Throw New Exception("un-evaluatable numeric relop")
                    End Select
                Else
                    Select Case relop
                        Case ie_relop.EQ : Return attribs(attribindx).ToUpper = value
                        Case ie_relop.GE : Return attribs(attribindx).ToUpper >= value
                        Case ie_relop.GT : Return attribs(attribindx).ToUpper > value
                        Case ie_relop.LE : Return attribs(attribindx).ToUpper <= value
                        Case ie_relop.LK : Return attribs(attribindx).ToUpper Like value
                        Case ie_relop.LT : Return attribs(attribindx).ToUpper < value
                        Case ie_relop.NE : Return attribs(attribindx).ToUpper <> value
                        Case Else : Throw New Exception("un-evaluatable string relop")
                    End Select
                End If
            Case IE_logical_op.op_and
                If Not left.eval(mls, attribs) OrElse Not right.eval(mls, attribs) Then Return False Else Return True
            Case IE_logical_op.op_or
                If Not left.eval(mls, attribs) AndAlso Not right.eval(mls, attribs) Then Return False Else Return True
            Case IE_logical_op.op_left
                Return left.eval(mls, attribs)
            Case IE_logical_op.op_not
                Return Not left.eval(mls, attribs)
            Case Else
                Throw New Exception("un-evaluatable logop")
        End Select
    End Function


    ''' <summary>
    ''' Upper-cases the whole query first, so names and quoted values are matched in upper case.
    ''' Problems are raised as exceptions rather than through the return value, and the final eos
    ''' token is what the parser relies on to detect the end.
    ''' </summary>
    Private Function tokenize(ByRef q As Queue, ByVal s As String) As Boolean
        Dim i As Integer = 0, t As token, c As String
        s = s.ToUpper
        parse_over_spaces(s, i)
        While i < s.Length
            t = New token
            c = s.Substring(i, 1)
            If c = "(" Then
                t.type = token.tokentype.lpar
                i += 1
            ElseIf c = ")" Then
                t.type = token.tokentype.rpar
                i += 1
            ElseIf c = "&" Then
                t.type = token.tokentype.land
                i += 1
            ElseIf c = "|" Then
                t.type = token.tokentype.lor
                i += 1
            ElseIf c = "-" Then
                t.type = token.tokentype.lnot
                i += 1
            ElseIf c = """" Then
                t.type = token.tokentype.term
                parsequotedstring(s, i, t.attrib)
                parse_over_spaces(s, i)
                If i = s.Length Then Throw New Exception("unexpected end of query")
                parse_relop(s, i, t.rop)
                parse_over_spaces(s, i)
                If i = s.Length Then Throw New Exception("unexpected end of query")
                ' A quoted operand keeps numeric False, so A = "10" is always compared as text.
                If (s.Substring(i, 1)) = """" Then
                    parsequotedstring(s, i, t.value)
                Else
                    parse_unquoted_string(s, i, t.value)
                    t.numeric = IsNumeric(t.value)
                End If
            ElseIf (c >= "0" And c <= "9") OrElse (c >= "A" And c <= "Z") OrElse (c >= "a" And c <= "z") Then
                t.type = token.tokentype.term
                parse_unquoted_string(s, i, t.attrib)
                parse_over_spaces(s, i)
                If i = s.Length Then Throw New Exception("unexpected end of query")
                parse_relop(s, i, t.rop)
                parse_over_spaces(s, i)
                If i = s.Length Then Throw New Exception("unexpected end of query")
                If (s.Substring(i, 1)) = """" Then
                    parsequotedstring(s, i, t.value)
                Else
                    parse_unquoted_string(s, i, t.value)
                    t.numeric = IsNumeric(t.value)
                End If
                parse_over_spaces(s, i)
            Else : Throw New Exception("unexpected character " & s.Substring(i, 1))
            End If
            parse_over_spaces(s, i)
            q.Enqueue(t)
        End While

        t = New token
        t.type = token.tokentype.eos
        q.Enqueue(t)
        Return True
    End Function
    ''' <summary>
    ''' Expects i on the opening quote and returns the text up to the next quote, with no escape;
    ''' for s = """AB""=1" and i = 0 it yields AB and leaves i at 4.
    ''' </summary>
    Private Sub parsequotedstring(ByVal s As String, ByRef i As Integer, ByRef q As String)
        Dim j As Integer
        i += 1
        j = s.IndexOf(""""c, i)
        If j = -1 Then Throw New Exception("unclosed string")
        q = s.Substring(i, j - i)
        i = j + 1
    End Sub
    ''' <summary>
    ''' The two-character forms &lt;=, &lt;&gt; and &gt;= are checked before single ones, and i is
    ''' left just past the operator; "&lt;&gt;5" gives NE and advances i by 2. Any other character
    ''' throws with its position.
    ''' </summary>
    Private Sub parse_relop(ByVal s As String, ByRef i As Integer, ByRef rop As ie_relop)
        Dim c As String, d As String
        c = s.Substring(i, 1)
        If c = "~" Then
            rop = ie_relop.LK
        ElseIf c = "=" Then
            rop = ie_relop.EQ
        ElseIf c = "<" Then
            If i + 1 = s.Length Then
                rop = ie_relop.LT
            Else
                d = s.Substring(i + 1, 1)
                If d = "=" Then
                    rop = ie_relop.LE
                    i += 1
                ElseIf d = ">" Then
                    rop = ie_relop.NE
                    i += 1
                Else
                    rop = ie_relop.LT
                End If
            End If
        ElseIf c = ">" Then
            If i + 1 < s.Length AndAlso s.Substring(i + 1, 1) = "=" Then
                rop = ie_relop.GE
                i += 1
            Else
                rop = ie_relop.GT
            End If
        Else
            Throw New Exception("expected comparison operator at " & i)
        End If
        i += 1
    End Sub
    Private Sub parse_over_spaces(ByVal s As String, ByRef i As Integer)
        While i < s.Length AndAlso s.Substring(i, 1) = " "
            i += 1
        End While
    End Sub
    ''' <summary>
    ''' The first character is taken unconditionally, and later ones must be letters, digits, "+",
    ''' "-" or ".". Thus "-5" reads as a numeric value, but "X*" stops before "*", which the
    ''' tokenizer then rejects, so a Like pattern with a wildcard after its first character must be
    ''' quoted.
    ''' </summary>
    Private Sub parse_unquoted_string(ByVal s As String, ByRef i As Integer, ByRef q As String)
        Dim j As Integer
        j = i + 1
        While (j < s.Length) AndAlso ((s.Substring(j, 1) >= "0" And s.Substring(j, 1) <= "9") Or (s.Substring(j, 1) >= "a" And s.Substring(j, 1) <= "z") Or (s.Substring(j, 1) >= "A" And s.Substring(j, 1) <= "Z") Or "+-.".IndexOf(s.Substring(j, 1)) >= 0)
            j += 1
        End While
        q = s.Substring(i, j - i)
        i = j
    End Sub


End Class
End Namespace
