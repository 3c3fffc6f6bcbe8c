' Reads a layer stored as a .shp/.shx/.dbf file set one record at a time, keeping the current
' record's shape, extent and attribute strings in fields that the public properties expose.
' FindFirst and findnext walk the records either sequentially or through candidate lists of record
' numbers that search builds from optional spatial (.si1/.si2) and attribute (.di<n>) index files.
' Each candidate is accepted only after the optional shape test and the optional expression both
' pass, in the order the chosen SearchTestOrders value dictates. The constructor opens all files
' and positions on the first record, search replaces the filter state and restarts at the first
' match, and close or Dispose releases the files. BuildpSpatialIndex and BuildAttribIndex write
' the index files that search reads, each as an 8-byte header followed by fixed-length entries.
Imports System.IO

Namespace PolyMap
    Public Class MapLayerReader
        Inherits MapLayerBase
        Implements IDisposable

#Region " Public methods "
        Public Sub New(ByVal filename As String)
            Me.filename = filename
            shpfs = New System.IO.FileStream(filename & ".shp", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            shpbr = New BinaryReaderExtended(shpfs)
            shapehdr = GetHeader(shpbr)
            ' verify checks the header against the stream length; a non-empty message means the
            ' main file is rejected and becomes the exception text.
            Dim msg As String = verify(shapehdr, CInt(shpfs.Length))
            If msg <> "" Then
                ' Only the .shp stream exists at this point, so closing it is all the cleanup this
                ' failure needs.
                shpfs.Close()
                Throw New Exception(msg)
            End If
            ' A missing .shx or .dbf file, or an index file with a wrong identifier or version
            ' from open_spatial_indexs, lands in the Catch below and its original exception is
            ' rethrown.
            Try
                shxfs = New System.IO.FileStream(filename & ".shx", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                shxbr = New BinaryReaderExtended(shxfs)
                indexhdr = GetHeader(shxbr)
                dbffs = New System.IO.FileStream(filename & ".dbf", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                dbfbr = New BinaryReaderExtended(dbffs)
                dbhdr = GetDbHeader(dbfbr)
                ' One string slot per .dbf field; getdbf refills this array for each record and
                ' the attrib properties read it, and zero fields gives an empty array.
                ReDim RecordAttribs(dbhdr.numflds - 1)
                skip_instead_of_remove_index = False
                ' Spatial index files are optional: when .si1 is absent si1br stays Nothing and
                ' search falls back to an attribute-index or sequential scan.
                open_spatial_indexs()
            Catch
                ' The caller gets no object to close, so the streams opened so far are released.
                If Not dbffs Is Nothing Then dbffs.Close()
                If Not shxfs Is Nothing Then shxfs.Close()
                shpfs.Close()
                close_indexs()
                Throw
            End Try
            ' No search is set yet, so this is a plain sequential scan: the reader starts on
            ' record 0 with its shape and attributes loaded, or at end of file when the layer has
            ' no records.
            FindFirst()
        End Sub
        ''' <summary>
        ''' .si2 is looked for only when .si1 exists; from each file the identifier, the version,
        ''' the first entry's key at byte 8 and the last entry's key are read.
        ''' </summary>
        Private Sub open_spatial_indexs()
            If System.IO.File.Exists(filename & ".si1") Then
                si1fs = New System.IO.FileStream(filename & ".si1", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                si1br = New BinaryReader(si1fs)
                SI1hdrMagic = si1br.ReadInt32
                ' The identifier must equal the value BuildpSpatialIndex writes; on a mismatch the
                ' reader and stream are closed before throwing.
                If SI1hdrMagic <> &H25FB4725 Then
                    si1br.Close()
                    si1fs.Close()
                    Throw New Exception(".SI1 header ID is wrong")
                End If
                SI1hdrVersion = si1br.ReadInt32
                If SI1hdrVersion <> &H0 Then
                    si1br.Close()
                    si1fs.Close()
                    Throw New Exception(".SI1 unsupported version")
                End If
                ' Entries start at byte 8 as Int32 pairs of grid and record number, so this third
                ' Int32 is the grid of the first entry.
                SI1hdrfirst = si1br.ReadInt32
                ' Seeking 8 bytes before the end lands on the last entry, so Position + 8 is the
                ' file length and the next read gives that entry's grid. Example: a 40-byte file
                ' holds 4 entries and SI1hdrSize becomes 40.
                si1br.BaseStream.Seek(-8, SeekOrigin.End)
                SI1hdrSize = CInt(si1br.BaseStream.Position + 8)
                SI1hdrLast = si1br.ReadInt32
                'Get the SI2 file open if it exists
                If System.IO.File.Exists(filename & ".si2") Then
                    si2fs = New System.IO.FileStream(filename & ".si2", System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                    si2br = New BinaryReader(si2fs)
                    SI2hdrMagic = si2br.ReadInt32
                    If SI2hdrMagic <> &H25FB4726 Then
                        si2br.Close()
                        si2fs.Close()
                        Throw New Exception(".SI2 header ID is wrong")
                    End If
                    SI2hdrVersion = si2br.ReadInt32
                    If SI2hdrVersion <> &H0 Then
                        si2br.Close()
                        si2fs.Close()
                        Throw New Exception(".SI1 unsupported version")
                    End If
                    ' Each .si2 entry pairs a row with the index of that row's first .si1 entry;
                    ' BuildpSpatialIndex writes rows in ascending order, so these are the lowest
                    ' and highest rows present.
                    SI2hdrfirst = si2br.ReadInt32
                    si2br.BaseStream.Seek(-8, SeekOrigin.End)
                    SI2hdrSize = CInt(si2br.BaseStream.Position + 8)
                    SI2hdrLast = si2br.ReadInt32
                End If
            End If
        End Sub

        ''' <summary>
        ''' Assumes the constructor succeeded: the main, index and attribute readers are closed
        ''' unconditionally, while the optional spatial index handles go through close_indexs and
        ''' its Nothing checks.
        ''' </summary>
        Public Sub close()
            shpbr.Close()
            shpfs.Close()
            shxbr.Close()
            shxfs.Close()
            dbfbr.Close()
            dbffs.Close()
            close_indexs()
        End Sub
        ''' <summary>
        ''' Each optional handle is tested for Nothing because .si1 and .si2 may be absent;
        ''' BuildpSpatialIndex also calls this before rewriting the index files, since these streams
        ''' hold them open.
        ''' </summary>
        Private Sub close_indexs()
            If Not si1br Is Nothing Then
                si1br.Close()
            End If
            If Not si1fs Is Nothing Then
                si1fs.Close()
            End If
            If Not si2br Is Nothing Then
                si2br.Close()
            End If
            If Not si2fs Is Nothing Then
                si2fs.Close()
            End If
        End Sub

        ''' <summary>
        ''' True before the first step, after the last record, and after findnext or a search runs
        ''' out of matches, because those set RecordNumber to number_of_shapes. Example: with 10
        ''' shapes, RecordNumber 10 gives True.
        ''' </summary>
        Public ReadOnly Property eof() As Boolean
            Get
                If RecordNumber >= number_of_shapes OrElse RecordNumber < 0 Then
                    Return True
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns the current record's value for a zero-based field index as filled by the last
        ''' getdbf; an index outside 0 to NumberOfAttributes - 1 raises the array's bounds
        ''' exception.
        ''' </summary>
        Default Public ReadOnly Property attrib(ByVal index As Integer) As String
            Get
                Return RecordAttribs(index)
            End Get
        End Property
        ''' <summary>
        ''' The name is resolved through the .dbf header's lookup, and an unknown name throws rather
        ''' than returning an empty value.
        ''' </summary>
        Default Public ReadOnly Property attrib(ByVal field As String) As String
            Get
                Dim indx As Integer = dbhdr.FindAttribIndex(field)
                If indx = -1 Then Throw New Exception("Unknown attribute requested")
                Return attrib(indx)
            End Get
        End Property

        Public ReadOnly Property shape() As Object
            Get
                Return RecordShape
            End Get
        End Property
        ''' <summary>
        ''' Reports the runtime class name of the shape object loaded for the current record.
        ''' </summary>
        Public ReadOnly Property shape_type() As String
            Get
                Return RecordShape.GetType.Name
            End Get
        End Property

        Public ReadOnly Property extent() As MapRect
            Get
                Return RecordExtent
            End Get
        End Property

        Public ReadOnly Property NumberOfAttributes() As Integer
            Get
                Return dbhdr.numflds
            End Get
        End Property
        ''' <summary>
        ''' The index is zero-based into the .dbf field list, the same numbering attrib(index) and
        ''' the .di&lt;n&gt; file names use.
        ''' </summary>
        Public ReadOnly Property AttribName(ByVal index As Integer) As String
            Get
                Return dbhdr.fields(index).fldname
            End Get
        End Property
        ''' <summary>
        ''' Zero-based position of the current record, the same numbering the index files store and
        ''' findrecnum accepts.
        ''' </summary>
        Public ReadOnly Property recnum() As Integer
            Get
                Return RecordNumber
            End Get
        End Property

        ''' <summary>
        ''' When False, findnext deletes a rejected candidate from SIL or AIL, so the list shrinks
        ''' toward the matches and a later FindFirst on the same search rechecks fewer records; when
        ''' True, rejected entries stay and are stepped over. The constructor sets it to False.
        ''' </summary>
        Private skip_instead_of_remove_index As Boolean
        Public Property skip_instead_of_remove_index_property() As Boolean
            Set(ByVal Value As Boolean)
                skip_instead_of_remove_index = Value
            End Set
            Get
                Return skip_instead_of_remove_index
            End Get
        End Property

        ''' <summary>
        ''' Copies the shape type and each field's name, type, length and decimal count into a new
        ''' MapLayerStructure with its own field array.
        ''' </summary>
        Public Function struct() As MapLayerStructure
            Dim lstruct As New MapLayerStructure
            lstruct.tablecode = CType(shapehdr.shapetype, shapetypes)
            ' attributes
            lstruct.numflds = dbhdr.numflds
            ReDim lstruct.fields(lstruct.numflds - 1)
            Dim i As Integer
            For i = 0 To lstruct.numflds - 1
                lstruct.fields(i).fldname = dbhdr.fields(i).fldname
                lstruct.fields(i).fieldtyp = dbhdr.fields(i).fieldtyp
                lstruct.fields(i).fieldlength = dbhdr.fields(i).fieldlength
                lstruct.fields(i).fielddecimalcount = dbhdr.fields(i).fielddecimalcount
            Next
            Return lstruct
        End Function

        ' searching - optionally using index files
        Enum SearchMethods
            ''' <summary>
            ''' Extents_Overlap compares bounding rectangles only, Areas_Intersect asks the search
            ''' shape whether it intersects the record shape, and Within_Tolerance compares
            ''' distancetoinmiles against the tolerance; check_the_shape applies them.
            ''' </summary>
            SM_Extents_Overlap
            SM_Areas_Intersect
            SM_Within_Tolerance
        End Enum
        Enum SearchTestOrders
            ''' <summary>
            ''' The spatial index orders build SIL, the expression index orders build AIL, and the
            ''' BothIndex orders build both and intersect them; the order also decides whether the
            ''' attribute read or the shape read comes first.
            ''' </summary>
            Shapefirst = 0
            ExprFirst = 1
            SpatialIndexFirst = 2
            SpatialIndex_Expression_Shape = 3
            ExpressionIndexFirst = 4
            ExpressionIndex_Shape_Expression = 5
            BothIndex_Shape_Expr = 6
            BothIndex_Expr_Shape = 7
        End Enum
        Public Function search(ByVal expression As String, ByVal shape As Object, ByVal searchmethod As SearchMethods, ByVal testorder As SearchTestOrders) As Boolean
            ' Passes tolerance 0, attribute index -1 and empty index bounds; get_AIL receives
            ' these only when testorder is an expression index or BothIndex order.
            Return search(expression, shape, searchmethod, testorder, 0, -1, "", "")
        End Function
        Public Function search(ByVal expression As String, ByVal shape As Object, ByVal searchmethod As SearchMethods, ByVal testorder As SearchTestOrders, ByVal tolerance As Double) As Boolean
            Return search(expression, shape, searchmethod, testorder, tolerance, -1, "", "")
        End Function
        Public Function search(ByVal expression As String, ByVal shape As Object, ByVal searchmethod As SearchMethods, ByVal testorder As SearchTestOrders, ByVal tolerance As Double, ByVal attribname As String, ByVal attribindexquerymin As String, ByVal attribindexquerymax As String) As Boolean
            ' The attribute name is resolved to its field index, which also selects the .di<n>
            ' file; an unknown name throws before any search state changes.
            Dim attribindex As Integer = dbhdr.FindAttribIndex(attribname)
            If attribindex = -1 Then Throw New Exception("Unknown attribute requested")
            Return search(expression, shape, searchmethod, testorder, tolerance, attribindex, attribindexquerymin, attribindexquerymax)
        End Function
        ''' <summary>
        ''' Replaces the whole filter state, builds whichever candidate lists the order calls for,
        ''' and restarts with FindFirst, so the result says whether a first match exists and the
        ''' reader sits on it. Example: SpatialIndexFirst with a shape and an expression but no .si1
        ''' file leaves SIL and AIL Nothing, and check_next_entry then evaluates the expression
        ''' before the shape because the order is not Shapefirst.
        ''' </summary>
        Public Function search(ByVal expression As String, ByVal shape As Object, ByVal searchmethod As SearchMethods, ByVal testorder As SearchTestOrders, ByVal tolerance As Double, ByVal attribindex As Integer, ByVal attribindexquerymin As String, ByVal attribindexquerymax As String) As Boolean
            If shape Is Nothing Then
                searchextent = Nothing
            Else
                If Not verify_shapetype_supported(shape) Then Throw New Exception("Unsupported shape type")
                ' The extent is kept for the rectangle test; SearchShape is used late-bound, so
                ' the object must also provide the intersects, distancetoinmiles and buffer
                ' members the tests call.
                searchextent = shape.extent
            End If
            SearchShape = shape
            ' the test expression
            If expression.Trim = "" Then
                IE = Nothing
            Else
                IE = New interp_engine(expression)
                ' A parse failure throws the engine's error text, with SearchShape and
                ' searchextent already replaced.
                If Not IE.parse_success Then Throw New Exception(IE.errors)
            End If
            Use_Search_Method = searchmethod
            SearchTestOrder = testorder
            SearchTolerance = tolerance
            ' This check comes after the assignments above, so when it throws the search fields
            ' already hold the new values.
            If tolerance < 0 Then Throw New Exception("Tolerance can not be negative")
            ' get the SIL only if necessary and if the index files are there
            If Not si1br Is Nothing AndAlso Not si1br.BaseStream Is Nothing AndAlso Not SearchShape Is Nothing Then
                If SearchTestOrder = SearchTestOrders.SpatialIndexFirst OrElse SearchTestOrder = SearchTestOrders.SpatialIndex_Expression_Shape _
                      OrElse SearchTestOrder = SearchTestOrders.BothIndex_Expr_Shape OrElse SearchTestOrder = SearchTestOrders.BothIndex_Shape_Expr Then
                    ' With a tolerance the query is widened by buffer, so the grid cells collected
                    ' cover everything within that distance and not just the shape itself.
                    If SearchTolerance > 0 Then
                        Dim s As Object = SearchShape.buffer(tolerance)
                        get_SIL_data(SIL, s)
                    Else
                        get_SIL_data(SIL, SearchShape)
                    End If
                Else
                    SIL = Nothing
                End If
            Else
                SIL = Nothing
            End If
            ' get the AIL if necessary
            If SearchTestOrder = SearchTestOrders.ExpressionIndexFirst OrElse SearchTestOrder = SearchTestOrders.ExpressionIndex_Shape_Expression _
                   OrElse SearchTestOrder = SearchTestOrders.BothIndex_Expr_Shape OrElse SearchTestOrder = SearchTestOrders.BothIndex_Shape_Expr Then
                ' The bounds are uppercased because BuildAttribIndex stores uppercased values,
                ' which makes the index lookup case-insensitive.
                get_AIL(AIL, attribindex, attribindexquerymin.ToUpper, attribindexquerymax.ToUpper)
            Else
                AIL = Nothing
            End If
            ' if both indexes are present get the intersection of both
            ' ideally we would test each shape and each attribute using the smallest of the two indexes
            ' but this would be a high overhead activity
            If Not SIL Is Nothing AndAlso Not AIL Is Nothing Then
                Dim i As Integer = 0
                Dim j As Integer = 0
                While i < AIL.Count AndAlso j < SIL.Count
                    If AIL.GetByIndex(i) = SIL.GetByIndex(j) Then
                        i = i + 1
                        j = j + 1
                    ElseIf AIL.GetByIndex(i) < SIL.GetByIndex(j) Then
                        i = i + 1
                    Else
                        SIL.RemoveAt(j)
                    End If
                End While
                While j < SIL.Count
                    SIL.RemoveAt(j)
                End While
                ' With AIL cleared findnext walks only SIL, so each BothIndex order is mapped to
                ' the spatial order with the same shape/expression sequence.
                AIL = Nothing
                If SearchTestOrder = SearchTestOrders.BothIndex_Shape_Expr Then
                    SearchTestOrder = SearchTestOrders.SpatialIndexFirst
                End If
                If SearchTestOrder = SearchTestOrders.BothIndex_Expr_Shape Then
                    SearchTestOrder = SearchTestOrders.SpatialIndex_Expression_Shape
                End If
            End If
            Return FindFirst()
        End Function
        ''' <summary>
        ''' The record number and both list cursors are reset to -1 because findnext increments
        ''' before reading; this restarts the current search rather than defining a new one.
        ''' </summary>
        Public Function FindFirst() As Boolean
            RecordNumber = -1
            SILat = -1
            AILat = -1
            Return findnext()
        End Function
        ''' <summary>
        ''' Uses the SIL path if SIL exists, else the AIL path, else a sequential scan. An accepted
        ''' record is left current with its shape and attributes loaded and True is returned;
        ''' otherwise the reader moves to end of file and False is returned.
        ''' </summary>
        Public Function findnext() As Boolean
            If Not SIL Is Nothing Then
                SILat = SILat + 1
                Do While SILat < SIL.Count
                    ' Each key's value is the record number itself, so GetByIndex yields record
                    ' numbers in ascending order.
                    RecordNumber = CInt(SIL.GetByIndex(SILat))
                    ' Only SpatialIndexFirst, which BothIndex_Shape_Expr is mapped to, reads the
                    ' shape first; any other order left with a SIL evaluates the expression first
                    ' and reads the shape only for records that pass it.
                    If SearchTestOrder = SearchTestOrders.SpatialIndexFirst Then
                        get_the_shape()
                        If SearchShape Is Nothing OrElse check_the_shape() Then
                            getdbf()
                            If IE Is Nothing OrElse IE.eval(dbhdr, RecordAttribs) Then
                                Return True
                            End If
                        End If
                    Else
                        getdbf()
                        If IE Is Nothing OrElse IE.eval(dbhdr, RecordAttribs) Then
                            get_the_shape()
                            If check_the_shape() Then Return True
                        End If
                    End If
                    ' RemoveAt shifts the later entries down one place, so in remove mode SILat
                    ' already points at the next candidate and is not advanced.
                    If skip_instead_of_remove_index Then
                        SILat = SILat + 1
                    Else
                        SIL.RemoveAt(SILat)
                    End If
                Loop
                ' Exhausting the list puts the reader past the last record, so eof is True.
                RecordNumber = number_of_shapes
                Return False
            ElseIf Not AIL Is Nothing Then
                AILat = AILat + 1
                Do While AILat < AIL.Count
                    RecordNumber = CInt(AIL.GetByIndex(AILat))
                    ' Mirrors the SIL branch for AIL, with only ExpressionIndex_Shape_Expression
                    ' reading the shape first; AIL can exist without a search shape, so both
                    ' orderings test SearchShape before calling check_the_shape.
                    If SearchTestOrder = SearchTestOrders.ExpressionIndex_Shape_Expression Then
                        get_the_shape()
                        If SearchShape Is Nothing OrElse check_the_shape() Then
                            getdbf()
                            If IE Is Nothing OrElse IE.eval(dbhdr, RecordAttribs) Then
                                Return True
                            End If
                        End If
                    Else
                        getdbf()
                        If IE Is Nothing OrElse IE.eval(dbhdr, RecordAttribs) Then
                            get_the_shape()
                            If SearchShape Is Nothing OrElse check_the_shape() Then Return True
                        End If
                    End If
                    If skip_instead_of_remove_index Then
                        AILat = AILat + 1
                    Else
                        AIL.RemoveAt(AILat)
                    End If
                Loop
                RecordNumber = number_of_shapes
                Return False
            Else
                ' Sequential scan: check_next_entry decides each record in turn, and when nothing
                ' more matches the loop leaves RecordNumber equal to number_of_shapes.
                RecordNumber = RecordNumber + 1
                While RecordNumber < number_of_shapes
                    If check_next_entry() Then Return True
                    RecordNumber = RecordNumber + 1
                End While
                Return False
            End If
        End Function
        Public Function findrecnum(ByVal recnum As Integer) As Boolean
            ' called like the other findxxxx functions, this is really a findnext that skips
            ' records until a specified number is found
            ' you must specify the record number you want in parameter recnum (zero based)
            If Not SIL Is Nothing Then
                ' verify there is no spatial index before doing this
                Throw New Exception("Can not use 'findrecnum' with a spatial index in MapLayerReader (SIL not nothing)")
            End If
            If Not AIL Is Nothing Then
                ' verify there is no attribute index before doing this
                Throw New Exception("Can not use 'findrecnum' with a attribute index in MapLayerReader (AIL not nothing)")
            End If
            If recnum < 0 Then Throw New Exception("Negative record numbers invalid")
            ' Starting one below recnum lets findnext's increment land on recnum, so the result is
            ' the first record at or after recnum that passes the current filters; a recnum at or
            ' beyond number_of_shapes returns False.
            RecordNumber = recnum - 1
            Return findnext()
        End Function

#End Region
#Region " Private Methods "
        ' verify next entry in the file conforms to the search rules if any
        Private Function check_next_entry() As Boolean
            ' Shape-first path, taken when a search shape exists and there is either no expression
            ' or the order is Shapefirst; the attributes are read only after the shape passes.
            ' Example: with a shape and an expression under ExprFirst this block is skipped and
            ' the expression is evaluated first below.
            If Not Me.SearchShape Is Nothing Then
                If IE Is Nothing OrElse SearchTestOrder = SearchTestOrders.Shapefirst Then
                    get_the_shape()
                    If check_the_shape() Then
                        getdbf()
                        If Not IE Is Nothing AndAlso IE.eval(dbhdr, RecordAttribs) = False Then
                            Return False
                        End If
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
            ' Expression-first path: the shape is still read for a record that passes so the shape
            ' properties are current, but it is tested only when a search shape exists.
            If Not IE Is Nothing Then
                getdbf()
                If IE.eval(dbhdr, RecordAttribs) = False Then Return False
                get_the_shape()
                If Not SearchShape Is Nothing AndAlso Not check_the_shape() Then Return False
            Else
                get_the_shape()
                getdbf()
            End If
            Return True
        End Function
        ''' <summary>
        ''' Works on the shape, type and extent that get_the_shape set, so it must follow that call;
        ''' records of null shape type never match.
        ''' </summary>
        Private Function check_the_shape() As Boolean
            If recordShapeType = shapetypes.null Then Return False
            Select Case Use_Search_Method
                Case SearchMethods.SM_Extents_Overlap
                    ' Only the bounding rectangles are compared; tolerance does not enter this
                    ' test, even when the SIL was built from a buffered shape.
                    If Not searchextent.intersect(RecordExtent) Then Return False
                Case SearchMethods.SM_Areas_Intersect
                    If Not SearchShape.intersects(RecordShape) Then Return False
                Case SearchMethods.SM_Within_Tolerance
                    ' Accepts when the distance in miles is at most the tolerance, so an equal
                    ' distance passes.
                    If SearchShape.distancetoinmiles(RecordShape) > SearchTolerance Then Return False
            End Select
            Return True
        End Function
        Private Sub get_the_shape()
            ' The .shx file has a 100-byte header followed by one 8-byte entry per record, holding
            ' a big-endian offset and length counted in 16-bit words, hence the doubling to bytes.
            ' Example: record 3 seeks to byte 124, and a stored offset of 60 sends the .shp reader
            ' to byte 120.
            shxbr.BaseStream.Seek(100 + RecordNumber * 8, SeekOrigin.Begin)
            Dim off As Integer = shxbr.ReadInt32BE * 2
            Dim len As Integer = shxbr.ReadInt32BE * 2
            shpbr.BaseStream.Seek(off, SeekOrigin.Begin)
            readshape(shpbr, 0, 0, recordShapeType, RecordShape, shapehdr.shapetype)
            ' A null-type record has no extent, so RecordExtent is cleared rather than left over
            ' from the previous record.
            If recordShapeType = shapetypes.null Then
                RecordExtent = Nothing
            Else
                RecordExtent = RecordShape.extent
            End If
        End Sub
        Private Sub getdbf()
            ' .dbf records have a fixed length after a header of hdrsize bytes, so record n starts
            ' at hdrsize + n * reclen. Example: hdrsize 97 and reclen 20 put record 2 at byte 137.
            dbfbr.BaseStream.Seek(dbhdr.hdrsize + RecordNumber * dbhdr.reclen, SeekOrigin.Begin)
            readattribs(RecordAttribs, dbfbr, dbhdr)
        End Sub
        ' using all the spatial index files available search for the range of shapes specified by the
        ' beginning and end of the record numbers underlying all the map polys in the grid list
        Private Sub get_SIL_data(ByRef SIL As SortedList, ByVal query_shape As Object)
            ' The list is passed ByRef so it is created on first use and cleared otherwise; it
            ' comes back keyed by record number, ready for the intersection in search.
            If SIL Is Nothing Then SIL = New SortedList Else SIL.Clear()
            Dim g1 As Integer
            Dim g2 As Integer
            Dim g As Integer
            Dim r As Integer
            Dim si1first As Integer
            Dim si1last As Integer
            Dim Grid As New MapGrid
            ' Cell names are parsed as integers, and consecutive names in list order are merged
            ' into one range g1 to g2 so that each run costs a single index lookup. Example: names
            ' 10, 11, 12, 20 give the ranges 10 to 12 and 20 to 20.
            Dim GridList As MapPoly() = Grid.Get_Grids(query_shape)
            Dim i As Integer = 0
            While i < GridList.Length
                g1 = CInt(GridList(i).Name)
                g2 = g1
                i += 1
                While i < GridList.Length
                    If g2 + 1 <> CInt(GridList(i).Name) Then Exit While
                    g2 = g2 + 1
                    i += 1
                End While
                ' si2search_range narrows the search to the .si1 entries of the range's rows, then
                ' si1search_range moves si1first to the earliest entry whose grid lies in g1 to
                ' g2; an empty result leaves si1first above si1last.
                si2search_range(g1, g2, si1first, si1last)
                si1search_range(g1, g2, si1first, si1last)
                If si1first <= si1last Then
                    ' Entries are 8 bytes after an 8-byte header and sorted by grid, so the scan
                    ' reads forward until the grid passes g2 or the file ends, without regard to
                    ' si1last. Contains skips records already added from another cell, because one
                    ' shape can cover several cells.
                    si1br.BaseStream.Seek(si1first * 8 + 8, SeekOrigin.Begin)
                    While si1br.BaseStream.Position < SI1hdrSize
                        g = si1br.ReadInt32
                        If g > g2 Then Exit While
                        r = si1br.ReadInt32
                        If Not SIL.Contains(r) Then SIL.Add(r, r)
                    End While
                End If
            End While
        End Sub
        ' get the starting and ending points in the spatial index
        Private Sub si2search_range(ByVal m1 As Integer, ByVal m2 As Integer, ByRef si1first As Integer, ByRef si1last As Integer)
            ' Without .si2 the whole .si1 file is the range: entry 0 up to the entry count.
            ' Example: SI1hdrSize 40 gives a count of 4.
            If si2br Is Nothing Then
                si1first = 0
                si1last = (SI1hdrSize - 8) / 8
                Exit Sub
            End If
            ' Example: grids 172805 and 259300 map to rows 2 and 3 through si2row.
            Dim g1 As Integer = si2row(m1)
            Dim g2 As Integer = si2row(m2)
            ' A range lying wholly below the first row or above the last has no entries; -1 and -2
            ' mark it empty because first exceeds last.
            If g2 < SI2hdrfirst OrElse g1 > SI2hdrLast Then
                si1first = -1
                si1last = -2
                Exit Sub
            End If
            ' The last row's entries run to the end of .si1, so its first-entry index is the final
            ' Int32 of .si2 and the range ends at the entry count.
            If g1 = SI2hdrLast Then
                si2br.BaseStream.Seek(-4, SeekOrigin.End)
                si1first = si2br.ReadInt32
                si1last = (SI1hdrSize - 8) / 8
                Exit Sub
            End If
            ' At or before the first row, the search starts at .si1 entry 0 and is bounded by the
            ' second .si2 entry's index, read at byte 20 (the 8-byte header, one 8-byte entry,
            ' then the row field); the scan in get_SIL_data carries on past that bound while the
            ' grids stay in range.
            If g1 <= SI2hdrfirst Then
                si1first = 0
                si2br.BaseStream.Seek(20, SeekOrigin.Begin)
                si1last = si2br.ReadInt32
                Exit Sub
            End If
            ' Otherwise the .si2 rows are binary searched for exactly g1, and the range stays
            ' empty if that row is not present.
            si1first = -1
            si1last = -2
            Dim lower As Integer = 0
            Dim upper As Integer = (SI2hdrSize - 8) / 8 - 1
            Dim candidate As Integer
            While lower <= upper
                candidate = (lower + upper) \ 2
                si2br.BaseStream.Seek(candidate * 8 + 8, SeekOrigin.Begin)
                Dim row As Integer = si2br.ReadInt32
                Dim first As Integer = si2br.ReadInt32
                If row < g1 Then
                    lower = candidate + 1
                ElseIf row > g1 Then
                    upper = candidate - 1
                Else
                    If candidate = lower OrElse row = g1 Then
                        si1first = first
                        ' The earlier g1 = SI2hdrLast case guarantees a following entry here; its
                        ' row is read only to reach its first-entry index, which ends this row's
                        ' range.
                        Dim next_si1_record As Integer = si2br.ReadInt32
                        si1last = si2br.ReadInt32
                        Exit While
                    Else
                        upper = candidate
                    End If
                End If
            End While
        End Sub
        ' get the beginning and terminating points in the si1 file, if found
        Private Sub si1search_range(ByVal m1 As Integer, ByVal m2 As Integer, ByRef si1first As Integer, ByRef si1last As Integer)
            ' An empty range from si2search_range passes through unchanged.
            If si1first > si1last Then Exit Sub
            ' si1last arrives as an exclusive end, either the next row's first index or the entry
            ' count, so it is made inclusive before the binary search.
            si1last = si1last - 1
            While si1first <= si1last
                Dim candidate As Integer = (si1first + si1last) \ 2
                si1br.BaseStream.Seek(candidate * 8 + 8, SeekOrigin.Begin)
                Dim si1grid As Integer = si1br.ReadInt32
                If si1grid < m1 Then
                    si1first = candidate + 1
                ElseIf si1grid > m2 Then
                    si1last = candidate - 1
                Else
                    ' A hit that is not at si1first pulls the upper bound onto it, so the search
                    ' converges on the earliest in-range entry; once the hit is at si1first,
                    ' si1last is set one past it so the caller sees a non-empty range.
                    If candidate = si1first Then
                        si1last = candidate + 1
                        Exit While
                    Else
                        si1last = candidate
                    End If
                End If
            End While
        End Sub
        ' loads the AIL with the index entries which sort correctly as per the input key
        Private Function get_AIL(ByRef AIL As SortedList, ByVal attribindex As Integer, ByVal attribindexquerymin As String, ByVal attribindexquerymax As String) As Boolean
            ' Reads .di<attribindex>: an 8-byte header, then one entry per record of w characters
            ' and an Int32 record number, sorted by uppercased value. A binary search finds the
            ' first entry at or above the minimum and not above the maximum, then a forward scan
            ' collects the entries below the maximum.
            AIL = New SortedList
            Dim sr As System.IO.BinaryReader
            Dim w As Integer = dbhdr.AttributeWidth(attribindex)
            Dim ch(w - 1) As Char
            Dim lower As Integer = 0
            Dim upper As Integer = number_of_shapes - 1
            Dim candidate As Integer
            Dim fs As New System.IO.FileStream(filename & ".di" & CStr(attribindex), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            sr = New System.IO.BinaryReader(fs)
            Dim recl As Integer = dbhdr.AttributeWidth(attribindex) + 4
            ' Bounds are padded with Chr(0) while stored values are padded with spaces, so a short
            ' bound sorts below any stored value that extends it. Example: with w = 4, max "D"
            ' becomes "D" plus three Chr(0), and a stored "D   " compares greater and ends the
            ' scan.
            attribindexquerymin = attribindexquerymin.PadRight(w, Chr(0))
            attribindexquerymax = attribindexquerymax.PadRight(w, Chr(0))
            While lower <= upper
                candidate = (lower + upper) \ 2
                sr.BaseStream.Seek((8 + candidate * recl), SeekOrigin.Begin)
                sr.Read(ch, 0, w)
                If less(ch, attribindexquerymin, w) Then
                    lower = candidate + 1
                ElseIf greater(ch, attribindexquerymax, w) Then
                    upper = candidate - 1
                Else
                    ' Same leftmost-hit narrowing as si1search_range: an upper bound set past
                    ' lower marks a hit, while a failed search ends with lower above upper and the
                    ' test below skips the scan.
                    If candidate = lower Then
                        upper = candidate + 1
                        Exit While
                    Else
                        upper = candidate
                    End If
                End If
            End While
            ' now get the entries within the range specified
            If lower < upper Then
                sr.BaseStream.Seek((8 + lower * recl), SeekOrigin.Begin)
                ' Entries are collected until one is not strictly below the padded maximum or the
                ' entry count is reached; AIL is keyed by record number, so the result is in
                ' record order, not value order.
                While lower < number_of_shapes
                    sr.Read(ch, 0, w)
                    If Not less(ch, attribindexquerymax, w) Then Exit While
                    candidate = sr.ReadInt32
                    AIL.Add(candidate, candidate)
                    lower += 1
                End While
            End If
            sr.Close()
            fs.Close()
        End Function
        ''' <summary>
        ''' Compares the first len characters by character code, and equal text counts as not less.
        ''' Example: "AB" against "AC" returns True at index 1.
        ''' </summary>
        Private Function less(ByVal ch As Char(), ByVal min As String, ByVal len As Integer) As Boolean
            Dim i As Integer
            For i = 0 To len - 1
                If ch(i) < min(i) Then Return True
                If ch(i) > min(i) Then Return False
            Next i
            Return False   ' they are equal - not less
        End Function
        ''' <summary>
        ''' Mirror of less: equal text counts as not greater, so a value equal to the maximum passes
        ''' the binary search's upper test.
        ''' </summary>
        Private Function greater(ByVal ch As Char(), ByVal max As String, ByVal len As Integer) As Boolean
            Dim i As Integer
            For i = 0 To len - 1
                If ch(i) < max(i) Then Return False
                If ch(i) > max(i) Then Return True
            Next i
            Return False   ' they are equal - not greater
        End Function
#End Region
#Region " Other private vars and classes "

        ''' <summary>
        ''' Nothing when the search has no spatial filter; otherwise the late-bound shape that the
        ''' intersects, distancetoinmiles and buffer calls go to.
        ''' </summary>
        Private SearchShape As Object
        Private Use_Search_Method As SearchMethods
        Private SearchTolerance As Double
        ''' <summary>
        ''' Nothing means no attribute expression; otherwise the parsed expression, evaluated
        ''' against the current record's attributes.
        ''' </summary>
        Private IE As interp_engine
        Private SearchTestOrder As SearchTestOrders
        ''' <summary>
        ''' Extent of SearchShape, used only by the extents-overlap test.
        ''' </summary>
        Private searchextent As MapRect
        '   the current items
        Private RecordNumber As Integer
        Private RecordShape As Object
        Private recordShapeType As Object
        Private RecordAttribs() As String
        Private RecordExtent As MapRect
        '   the found list
        Private SIL As SortedList = Nothing
        ''' <summary>
        ''' Index of the current SIL entry; FindFirst sets it to -1.
        ''' </summary>
        Private SILat As Integer
        ''' <summary>
        ''' Candidate record numbers from the attribute index; search clears it once it has been
        ''' intersected into SIL.
        ''' </summary>
        Private AIL As SortedList = Nothing
        Private AILat As Integer
        ''' <summary>
        ''' Orders by grid, then by record number, which is the .si1 sort order, so two entries
        ''' compare equal only when both grid and record match.
        ''' </summary>
        Protected Class spatial_index_entry
            Implements IComparable
            Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                If grid <> obj.grid Then
                    Return grid.CompareTo(obj.grid)
                Else
                    Return recno.CompareTo(obj.recno)
                End If
            End Function
            Public grid As Integer
            Public recno As Integer
            Public Sub New(ByVal grid As Integer, ByVal recno As Integer)
                Me.grid = grid
                Me.recno = recno
            End Sub
        End Class
        ''' <summary>
        ''' Orders by ordinal comparison of the uppercased value, then by record number, so records
        ''' sharing a value are distinct keys kept in record order within that value.
        ''' </summary>
        Protected Class attribal_index_entry
            Implements IComparable
            Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                If value <> obj.value Then
                    Return String.CompareOrdinal(value, CStr(obj.value))
                Else
                    Return recno.CompareTo(obj.recno)
                End If
            End Function
            Public value As String
            Public recno As Integer
            Public Sub New(ByVal value As String, ByVal recno As Integer)
                ' This uppercasing is why get_AIL uppercases its query bounds.
                Me.value = value.ToUpper()
                Me.recno = recno
            End Sub
        End Class
#End Region
#Region "  Lower level File Operations - mostly for indexing purposes "
        '   Lower level File Operations
        Private filename As String
        '   the actual files
        Private shpfs As FileStream
        Private shpbr As BinaryReaderExtended
        Private dbffs As FileStream
        Private dbfbr As BinaryReaderExtended
        Private shxfs As FileStream
        Private shxbr As BinaryReaderExtended
        Private si1fs As FileStream
        Private si1br As BinaryReader
        Private si2fs As FileStream
        Private si2br As BinaryReader
        ''' <summary>
        ''' Header values as read by open_spatial_indexs: identifier, version, key of the first
        ''' entry, file length in bytes, and key of the last entry; the .si1 keys are grids and the
        ''' .si2 keys are rows.
        ''' </summary>
        Private SI1hdrMagic As Integer
        Private SI1hdrVersion As Integer
        Private SI1hdrfirst As Integer
        Private SI1hdrSize As Integer
        Private SI1hdrLast As Integer
        Private SI2hdrMagic As Integer
        Private SI2hdrVersion As Integer
        Private SI2hdrfirst As Integer
        Private SI2hdrSize As Integer
        Private SI2hdrLast As Integer
#End Region
#Region " generate spatial index files .si1 & .si2 "
        '   create the two index files for this file
        Public Sub BuildpSpatialIndex()
            ' Builds .si1 from every (grid, record) pair sorted by grid and then record, and .si2
            ' from one (row, first .si1 entry index) pair per row in ascending row order, then
            ' reopens both for searching.
            Dim fs As FileStream
            Dim si1wi As BinaryWriter
            Dim fs2 As FileStream
            Dim si2wi As BinaryWriter
            Dim Grid As New MapGrid
            Dim GridList As MapPoly() = Nothing
            Dim mp As MapPoly
            Dim lasrowno As Integer
            Dim rowno As Integer
            Dim SIL As New SortedList             'sorted pair List
            ' get all the map polys in my tile range and remember the record numbers.
            ' sort them according to grid and record number
            For RecordNumber = 0 To number_of_shapes - 1
                ' The loop variable is the RecordNumber field itself, so afterwards the reader
                ' sits at number_of_shapes (eof) until FindFirst or search is called.
                get_the_shape()
                GridList = Grid.Get_Grids(RecordShape)
                For Each mp In GridList
                    SIL.Add(New spatial_index_entry(CInt(mp.Name), RecordNumber), Nothing)
                Next
            Next
            ' don't need the index files open any more
            close_indexs()
            ' write the si1 index file
            fs = New FileStream(filename & ".si1", FileMode.Create)
            ' FileMode.Create replaced any earlier index; the header holds the identifier that
            ' open_spatial_indexs checks and version 0.
            si1wi = New BinaryWriter(fs)
            si1wi.Write(&H25FB4725)
            si1wi.Write(0)
            ' write the si2 index file
            fs2 = New FileStream(filename & ".si2", FileMode.Create)
            si2wi = New BinaryWriter(fs2)
            si2wi.Write(&H25FB4726)
            si2wi.Write(0)
            ' write the first si2 entry
            lasrowno = si2row(CType(SIL.GetKey(0), spatial_index_entry).grid)
            si2wi.Write(lasrowno)
            si2wi.Write(CInt(0))    ' entry offset int 0
            ' for each  
            Dim i As Integer
            For i = 0 To SIL.Count - 1
                si1wi.Write(CType(SIL.GetKey(i), spatial_index_entry).grid)
                si1wi.Write(CType(SIL.GetKey(i), spatial_index_entry).recno)
                rowno = si2row(CType(SIL.GetKey(i), spatial_index_entry).grid)
                ' A new row is logged with the index of its first .si1 entry. Example: .si1 grids
                ' 10, 20, 172805 give the .si2 pairs (0, 0) and (2, 2).
                If rowno <> lasrowno Then     ' if this new row, log it in the si2 index
                    lasrowno = rowno
                    si2wi.Write(lasrowno)
                    si2wi.Write(i)
                End If
            Next
            si1wi.Close()
            fs.Close()
            si2wi.Close()
            fs2.Close()
            ' Reopening restores the handles that close_indexs released, so later searches use the
            ' new files.
            open_spatial_indexs()
        End Sub
        ' convert from grid to the index to the si2 file which is the row number 
        Private Function si2row(ByVal g As Integer) As Integer
            ' Integer division of the grid number; example: 172805 \ 86400 = 2.
            Return g \ 86400
        End Function
#End Region
#Region " generate attribute index file .di "
        ' sort the records in field sequence
        Public Overloads Sub BuildAttribIndex(ByVal field As String)
            ' An unknown field name throws before any file is written.
            Dim indx As Integer = dbhdr.FindAttribIndex(field)
            If indx = -1 Then Throw New Exception("Unknown attribute requested")
            BuildAttribIndex(indx)
        End Sub
        ' sort the records in field sequence
        Public Overloads Sub BuildAttribIndex(ByVal field As Integer)
            ' Reads every record's value for the field, uppercased and paired with its record
            ' number, sorts them, and writes .di<field> in the layout get_AIL expects: an 8-byte
            ' header, then for each entry the space-padded value and the record number.
            Dim fs As System.IO.FileStream
            Dim bw As System.IO.BinaryWriter
            Dim len As Integer
            Dim val As String
            Dim SIL As New SortedList             'sorted pair List
            ' get all the attribute fields being indexed for all the records
            For RecordNumber = 0 To number_of_shapes - 1
                ' As in BuildpSpatialIndex, the RecordNumber field is the loop variable, so the
                ' reader is left at end of file afterwards.
                getdbf()
                ' attrib(field) reads RecordAttribs, which getdbf has just refreshed for this
                ' record.
                SIL.Add(New attribal_index_entry(attrib(field), RecordNumber), Nothing)
            Next
            ' write the attribent index file
            fs = New System.IO.FileStream(filename & ".di" & CStr(field), IO.FileMode.Create)
            bw = New System.IO.BinaryWriter(fs)
            bw.Write(63722434)
            bw.Write(0)
            len = dbhdr.AttributeWidth(field)
            For i As Integer = 0 To SIL.Count - 1
                ' Padding to the field width and writing only the first len characters gives every
                ' entry exactly len characters plus a 4-byte record number, the fixed size get_AIL
                ' seeks by.
                val = CType(SIL.GetKey(i), attribal_index_entry).value.PadRight(len, " "c)                  ' the value
                For j As Integer = 0 To len - 1
                    bw.Write(CChar(val.Substring(j, 1)))
                Next
                bw.Write(CType(SIL.GetKey(i), attribal_index_entry).recno)      ' the record number
            Next
            bw.Close()
            fs.Close()
        End Sub
#End Region

#Region " IDisposable methods "
        Protected Sub Dispose()
            ' Releases the same files that close does.
            close()           ' call close to release shapefiles from memory.
        End Sub
        ''' <summary>
        ''' Explicit IDisposable implementation, so a Using block or an interface Dispose call ends
        ''' in close.
        ''' </summary>
        Private Sub IDisposable_Dispose() Implements IDisposable.Dispose
            Me.Dispose()
        End Sub
#End Region
    End Class
End Namespace
