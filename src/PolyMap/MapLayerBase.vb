' Reads and writes the three parts of an ESRI shapefile layer: the main shape file, its index and
' the DBF attribute table. MapLayerStructure holds the attribute schema as a count plus an array
' that every edit keeps the same length, and dbheader adds the DBF header values to that schema.
' On reading, GetHeader and GetDbHeader each consume exactly one header, so readshape and
' readattribs can then take one record at a time from where those readers stop. On writing,
' WriteHeaders lays out complete headers first, write_shape appends each record, and update_header
' later overwrites the length, count and extent values at fixed offsets inside those headers.
Namespace PolyMap
''' <summary>
''' Attribute schema of a layer, one dbrechdr per column, plus the layer's shape type; add_attrib
''' and del_attrib keep fields.Length equal to numflds.
''' </summary>
Public Class MapLayerStructure

    ''' <summary>
    ''' Starts as the null shape type; GetDbHeader stores the DBF leading byte here, and
    ''' WriteHeaders writes this value as the shape type in both file headers.
    ''' </summary>
    Public tablecode As shapetypes = shapetypes.null
    Public numflds As Integer = 0

    ''' <summary>
    ''' An empty array (upper bound -1), so a new structure starts with fields.Length matching
    ''' numflds of 0.
    ''' </summary>
    Public fields() As dbrechdr = New dbrechdr(-1) {}

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a fresh array sized from m.numflds and assigns each element, so later add or delete
    ''' calls on the copy resize only its own array, never m's.
    ''' </summary>
    Public Sub New(ByVal m As MapLayerStructure)
        Me.tablecode = m.tablecode
        Me.numflds = m.numflds
        Me.fields = New dbrechdr(Me.numflds - 1) {}
        Dim i As Integer
        For i = 0 To Me.numflds - 1
            Me.fields(i) = m.fields(i)
        Next
    End Sub

    Public Property ShapeType() As shapetypes
        Get
            Return Me.tablecode
        End Get
        Set(ByVal Value As shapetypes)
            Me.tablecode = Value
        End Set
    End Property

    Public ReadOnly Property NumberOfAttributes() As Integer
        Get
            Return Me.numflds
        End Get
    End Property

    ''' <summary>
    ''' Default property, so structure(i) yields the name of field i; an index outside 0 to
    ''' numflds-1 throws from the array access.
    ''' </summary>
    Default Public ReadOnly Property AttributeNames(ByVal index As Integer) As String
        Get
            Return Me.fields(index).fldname
        End Get
    End Property

    Public ReadOnly Property AttributeWidth(ByVal index As Integer) As Integer
        Get
            Return Me.fields(index).fieldlength
        End Get
    End Property

    ''' <summary>
    ''' Compares lowercased names, so "Name" finds "NAME"; add_attrib allows duplicate names, so the
    ''' lowest matching index wins, and -1 means no match.
    ''' </summary>
    Function FindAttribIndex(ByVal name As String) As Integer
        Dim i As Integer
        For i = 0 To Me.numflds - 1
            If Me.fields(i).fldname.ToLower() = name.ToLower Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Shared validation for add and alter: width 0 to 255, which fits the single byte WriteHeaders
    ''' and GetDbHeader use for it, and a decimal count from 0 up to the width.
    ''' </summary>
    Private Sub ThrowIfInvalid(ByVal width As Integer, ByVal fieldtype As Char, ByVal fielddecimalcount As Integer)
        If width < 0 Then Throw New Exception("Width can not be less than 0")
        If width > 255 Then Throw New Exception("Width can not exceed 255")
        ' Lowercase letters are tested before the general check so that, for example, 'c' gets the
        ' upper-case message rather than "unknown".
        If "cdlmn".IndexOf(fieldtype) >= 0 Then Throw New Exception("Field Type for DBF file should be Upper Case")
        If "CDLMN".IndexOf(fieldtype) = -1 Then Throw New Exception("Unknown field type for a DBF file")
        ' M passes the check above and is rejected only here, so the accepted types are C, D, L
        ' and N.
        If fieldtype = "M" Then Throw New Exception("field type M is not supported in DBF files as part of a shape")
        If fielddecimalcount < 0 Then Throw New Exception("fielddecimalcount can not currently be <0")
        ' Width 10 with 2 decimals passes; width 10 with 11 decimals throws.
        If fielddecimalcount > width Then Throw New Exception("fielddecimalcount>width of field is not currently supported")
        Return
    End Sub

    ''' <summary>
    ''' Validation runs before the array grows, so a rejected field leaves both the array and
    ''' numflds unchanged.
    ''' </summary>
    Sub add_attrib(ByVal name As String, ByVal width As Integer, ByVal fieldtype As Char, ByVal fielddecimalcount As Integer)
        ThrowIfInvalid(width, fieldtype, fielddecimalcount)
        ' Grows the array to upper bound numflds, which is length numflds+1, so the new slot is
        ' index numflds.
        ReDim Preserve Me.fields(Me.numflds)
        Me.fields(Me.numflds).fldname = name
        Me.fields(Me.numflds).fieldlength = width
        Me.fields(Me.numflds).fieldtyp = fieldtype
        Me.fields(Me.numflds).fielddecimalcount = fielddecimalcount
        ' The count rises only after the slot is filled, which brings fields.Length and numflds
        ' equal again.
        Me.numflds = Me.numflds + 1
    End Sub

    ''' <summary>
    ''' Character field with no decimals; the "C" string converts to the Char parameter.
    ''' </summary>
    Public Sub add_attrib(ByVal name As String, ByVal width As Integer)
        ' Assumes a character field; fielddecimalcount=0 all the time
        add_attrib(name, width, "C", 0)
    End Sub

    ''' <summary>
    ''' Returns False without changes for an index outside 0 to numflds-1.
    ''' </summary>
    Function del_attrib(ByVal index As Integer) As Boolean
        If index >= Me.numflds OrElse index < 0 Then Return False ' Not a Valid Index
        ' Do the shuffle
        Dim i As Integer
        ' Shifts later fields down one place; deleting index 1 of four fields moves fields 2 and 3
        ' into slots 1 and 2.
        For i = index To Me.numflds - 2
            Me.fields(i) = Me.fields(i + 1)
        Next
        ' Drops the now duplicated last slot; deleting the only field leaves upper bound -1, an
        ' empty array.
        ReDim Preserve Me.fields(Me.numflds - 2)
        Me.numflds = Me.numflds - 1
        Return True
    End Function

    Function del_attrib(ByVal name As String) As Boolean
        Dim idx As Integer = Me.FindAttribIndex(name)
        If idx = -1 Then Return False ' Not a Valid Index
        Return Me.del_attrib(idx)
    End Function

    ''' <summary>
    ''' An out-of-range index returns False before validation, so it never throws even for an
    ''' invalid width; validation then runs before any assignment, so a throw leaves the field
    ''' untouched.
    ''' </summary>
    Function Alter_attrib(ByVal index As Integer, ByVal name As String, ByVal width As Integer, ByVal fieldtype As Char, ByVal fielddecimalcount As Integer) As Boolean
        If index >= Me.numflds OrElse index < 0 Then Return False ' Not a Valid Index
        ThrowIfInvalid(width, fieldtype, fielddecimalcount)
        Me.fields(index).fldname = name
        Me.fields(index).fieldlength = width
        Me.fields(index).fieldtyp = fieldtype
        Me.fields(index).fielddecimalcount = fielddecimalcount
        Return True
    End Function

    Public Function Alter_attrib(ByVal index As Integer, ByVal name As String, ByVal width As Integer) As Boolean
        ' Assumes a character field; fielddecimalcount=0 always
        Return Alter_attrib(index, name, width, "C"c, 0)
    End Function

    ''' <summary>
    ''' Looks up oldname case-insensitively through FindAttribIndex and then alters that index; the
    ''' new name is not checked against other fields.
    ''' </summary>
    Function Alter_attrib(ByVal oldname As String, ByVal name As String, ByVal width As Integer, ByVal fieldtype As Char, ByVal fielddecimalcount As Integer) As Boolean
        Dim idx As Integer = Me.FindAttribIndex(oldname)
        If idx = -1 Then Return False ' Not a valid old name
        Return Me.Alter_attrib(idx, name, width, fieldtype, fielddecimalcount)
    End Function

    Public Function Alter_attrib(ByVal oldname As String, ByVal name As String, ByVal width As Integer) As Boolean
        ' Assumes a character field; it will always have fielddecimalcount=0
        Return Me.Alter_attrib(oldname, name, width, "C"c, 0)
    End Function

End Class

''' <summary>
''' The schema plus the values read from or written to the 32-byte DBF file header.
''' </summary>
Public Class dbheader
    Inherits MapLayerStructure
    ''' <summary>
    ''' Date of last update; WriteHeaders stores the year as the current year minus 1900.
    ''' </summary>
    Public datelastupdatey, datelastupdatem, datelastupdated As Byte
    Public numrecs As Integer
    ''' <summary>
    ''' Header size and record length in bytes, matching the 16-bit fields of the DBF header.
    ''' </summary>
    Public hdrsize, reclen As Short

    Public Sub New()
    End Sub

End Class


''' <summary>
''' Shared routines for parsing and writing shapefile, index and DBF data, with the headers of an
''' open layer held as protected state.
''' </summary>
Public MustInherit Class MapLayerBase

    '********** Test Cases **********
    '	.shp File w/only 50 byte header	
    '	.shx File w/only 50 byte header	
    '	.shp File w/no records
    '	.shx File w/no records
    '	.shp File w/ single point 	
    '	.shp File w/ single polyline w/1 part consisting of 4 points (including duplicate closing point)
    '	.shp File w/ single polyline w/10 parts
    '	.shp File w/ single polygon w/ 10 parts
    '	.shp File w/ valid and null shape
    '	.shx File w/ valid and null shape	
    '	.DBF File w/x rows [.DBF Defines Rows...Also Variable Length]
    '
    '*******************************
    Protected shapehdr, indexhdr As header
    ''' <summary>
    ''' Attribute table header; shapehdr and indexhdr hold the shape and index file headers, and
    ''' number_of_shapes reads indexhdr.
    ''' </summary>
    Protected dbhdr As dbheader

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The four header values checked by verify; filelen is kept as stored in the file, in 16-bit
    ''' words, not bytes.
    ''' </summary>
    Protected Structure header
        Dim filecode As Integer
        Dim version As Integer
        Dim filelen As Integer
        Dim shapetype As Integer
    End Structure

    ''' <summary>
    ''' The index has a 50-word header and 4 words (8 bytes) per record, so filelen 70 gives (70 -
    ''' 50) / 4 = 5 shapes; "/" yields a Double that converts back to Integer.
    ''' </summary>
    Public ReadOnly Property number_of_shapes() As Integer
        Get
            Return (Me.indexhdr.filelen - 50) / 4
        End Get
    End Property

    ''' <summary>
    ''' Checks one header against the actual file size flen in bytes and returns a message naming
    ''' the first failed check, or an empty string when all pass.
    ''' </summary>
    Protected Shared Function verify(ByVal head As header, ByVal flen As Integer) As String
        If head.filecode <> 9994 Then
            Return "Filecode unexpected " & head.filecode
        ElseIf head.version <> 1000 Then
            Return "Version unexpected " & head.version
        ElseIf head.shapetype <> 0 And head.shapetype <> 1 And head.shapetype <> 3 And head.shapetype <> 5 And head.shapetype <> 8 Then
            Return "Unsupported File ShapeType " & head.shapetype
        ElseIf flen / 2 <> head.filelen Then
            Return "Filelength in header doesn't match file size " & head.filelen * 2 & " vs " & flen
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Matches only the simple type name, ignoring case and namespace, so any class named MapPoint,
    ''' MapLine, MapPoly or MapPoints passes; a Nothing argument throws on GetType.
    ''' </summary>
    Public Function verify_shapetype_supported(ByVal o As Object) As Boolean
        If o.GetType().Name.ToLower() <> "mappoint" AndAlso o.GetType().Name.ToLower() <> "mapline" AndAlso o.GetType().Name.ToLower() <> "mappoly" AndAlso o.GetType().Name.ToLower() <> "mappoints" Then
            Return False
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Consumes exactly the 100-byte main header, leaving br at the first record, which readshape
    ''' expects.
    ''' </summary>
    Protected Shared Function GetHeader(ByRef br As BinaryReaderExtended) As header
        Dim head As New header
        head.filecode = br.ReadInt32BE()
        ' Skips the five unused integers that sit between the file code and the file length.
        br.ReadBytes(20)
        head.filelen = br.ReadInt32BE()
        ' Version and shape type are little-endian, unlike the two big-endian values before them.
        head.version = br.ReadInt32()
        head.shapetype = br.ReadInt32()
        ' Skips the 64-byte bounding box of eight doubles, which this reader doesn't keep.
        br.ReadBytes(64)
        Return head
    End Function

    ''' <summary>
    ''' Consumes the 32-byte DBF header, one 32-byte descriptor per field and the terminator byte,
    ''' leaving br at the first record for readattribs.
    ''' </summary>
    Protected Shared Function GetDbHeader(ByRef br As BinaryReaderExtended) As dbheader
        Dim head As New dbheader
        ' The leading byte of the DBF header is stored in tablecode.
        head.tablecode = CType(br.ReadByte(), shapetypes)
        head.datelastupdatey = br.ReadByte()
        head.datelastupdatem = br.ReadByte()
        head.datelastupdated = br.ReadByte()
        head.numrecs = br.ReadInt32()
        head.hdrsize = br.ReadInt16()
        head.reclen = br.ReadInt16()
        br.ReadBytes(20)
        ' Header size is 32 for the header, 32 per descriptor and 1 terminator; 97 gives (97 - 32)
        ' / 32 = 2.03, which converts to 2 fields.
        head.numflds = ((head.hdrsize - 32) / 32)
        ' Only sizes giving a negative count are rejected, such as 0, which gives -1.
        If head.numflds < 0 Then Throw New System.Exception("Header size unexpected " & head.hdrsize)
        ReDim head.fields(head.numflds - 1)
        Dim i As Integer
        For i = 0 To head.numflds - 1
            ' Names occupy 11 characters padded with NUL; the name ends at the first NUL, or uses
            ' all 11 characters if none is present.
            Dim ss As String = New String(br.ReadChars(11))
            Dim idx As Integer = ss.IndexOf(Chr(0))
            If idx = -1 Then idx = ss.Length
            head.fields(i).fldname = ss.Substring(0, idx)
            ' Type letter, then 4 skipped bytes, a length byte, a decimal-count byte and 14
            ' skipped bytes; with the 11-character name that makes 32 bytes.
            head.fields(i).fieldtyp = br.ReadChar()
            br.ReadBytes(4)
            head.fields(i).fieldlength = br.ReadByte()
            head.fields(i).fielddecimalcount = br.ReadByte()
            br.ReadBytes(14)
        Next
        ' Consumes the single terminator byte that the header size counts beyond the descriptors.
        br.ReadByte()
        Return head
    End Function

    ''' <summary>
    ''' Rejects negative counts and, when the stream can seek, counts larger than the remaining
    ''' bytes could hold, before any array is sized from them.
    ''' </summary>
    Private Shared Sub CheckCounts(ByVal br As BinaryReaderExtended, ByVal numparts As Integer, ByVal numpoints As Integer)
        If numparts < 0 OrElse numpoints < 0 Then Throw New System.Exception("Part or point count out of range")
        ' Each part offset takes 4 bytes and each point 16 bytes; 2 parts and 10 points need 168
        ' bytes. Long math keeps a huge point count from overflowing.
        Dim needed As Long = 4L * numparts + 16L * numpoints
        ' On a stream that cannot seek, no size check is done and only the sign check applies.
        If br.BaseStream.CanSeek AndAlso needed > br.BaseStream.Length - br.BaseStream.Position Then
            Throw New System.Exception("Part or point count exceeds file size")
        End If
    End Sub

    ''' <summary>
    ''' Reads one record header and its content, returning the number, the length in words, the type
    ''' and the built shape through ByRef arguments; br must stand at a record start.
    ''' </summary>
    Protected Shared Sub readshape(ByRef br As BinaryReaderExtended, ByRef recnum As Integer, ByRef reclen As Integer, ByRef rectyp As Integer, ByRef shape As Object, ByVal head_shapeType As Integer)
        ' Pass In a Mappoint() object by reference/ Returns Typecast to MapLine //MapPoly// etc.. Based On rectyp
        recnum = br.ReadInt32BE()
        reclen = br.ReadInt32BE()
        rectyp = br.ReadInt32()
        ' A record may be null (type 0) or of the file's own shape type; any other type throws.
        If rectyp <> 0 And rectyp <> head_shapeType Then Throw New System.Exception("Shapetype unexpected " & rectyp & " [in " & head_shapeType & "]")
        Select Case rectyp
            Case 0
                shape = Nothing  ' NULL Shape
            Case 1 ' MapPoint
                ' VB evaluates arguments left to right, so the first double read becomes X and the
                ' second Y.
                shape = New MapPoint(br.ReadDouble(), br.ReadDouble(), "")
            Case 3 ' MapPolyLine
                ' Skips the record's 32-byte bounding box; the extent is not kept on the shape.
                br.ReadBytes(32)
                Dim ml As New MapLine()
                Dim numparts As Integer = br.ReadInt32()
                Dim numpoints As Integer = br.ReadInt32()
                CheckCounts(br, numparts, numpoints)
                ml.Parts.Part = New MapPoints(numparts - 1) {}
                ' Adds numpoints as a final entry so every part's size is the next offset minus
                ' its own, including the last part.
                Dim partoffsets(numparts) As Object
                Dim i As Integer
                For i = 0 To numparts - 1
                    partoffsets(i) = br.ReadInt32()
                Next
                partoffsets(numparts) = numpoints
                Dim partsize(numparts - 1) As Integer
                For i = numparts - 1 To 0 Step -1
                    ' Offsets 0 and 3 with 7 points give part sizes 3 and 4.
                    partsize(i) = CType(partoffsets(i + 1) - partoffsets(i), Integer)
                    ' Rejects a negative offset or offsets that decrease, which would give a
                    ' negative size.
                    If CInt(partoffsets(i)) < 0 OrElse partsize(i) < 0 Then Throw New System.Exception("Part offsets out of range")
                Next
                For i = 0 To numparts - 1
                    ml.Parts.Part(i) = New MapPoints()
                    ml.Parts.Part(i).Points = New MapPoint(partsize(i) - 1) {}
                    Dim j As Integer
                    For j = 0 To partsize(i) - 1
                        ml.Parts.Part(i).Points(j) = New MapPoint(br.ReadDouble(), br.ReadDouble(), "")
                    Next
                Next
                shape = ml
            Case 5 ' MapPolygon
                ' Same layout as a polyline, but each ring is stored without its closing point.
                br.ReadBytes(32)
                Dim m As New MapPoly()
                Dim numparts As Integer = br.ReadInt32()
                Dim numpoints As Integer = br.ReadInt32()
                CheckCounts(br, numparts, numpoints)
                m.Parts.Part = New MapPoints(numparts - 1) {}
                Dim partoffsets(numparts) As Object
                Dim i As Integer
                For i = 0 To numparts - 1
                    partoffsets(i) = br.ReadInt32()
                Next
                partoffsets(numparts) = numpoints
                Dim partsize(numparts - 1) As Integer
                For i = numparts - 1 To 0 Step -1
                    ' The minus one drops the closing point; offsets 0 and 5 with 9 points give
                    ' rings of 4 and 3 points.
                    partsize(i) = CType(partoffsets(i + 1) - partoffsets(i) - 1, Integer)
                    ' A part with zero stored points gives size -1 here and is rejected.
                    If CInt(partoffsets(i)) < 0 OrElse partsize(i) < 0 Then Throw New System.Exception("Part offsets out of range")
                Next
                For i = 0 To numparts - 1
                    m.Parts.Part(i) = New MapPoints()
                    m.Parts.Part(i).Points = New MapPoint(partsize(i) - 1) {}
                    Dim j As Integer
                    For j = 0 To partsize(i) - 1
                        m.Parts.Part(i).Points(j) = New MapPoint(br.ReadDouble(), br.ReadDouble(), "")
                    Next
                    ' Reads past each ring's closing point so the next ring starts at the right
                    ' place; write_shape puts that point back.
                    br.ReadDouble()
                    br.ReadDouble()
                Next ' Close Loop
                shape = m
            Case 8
                ' Multipoint has a box and a point count but no parts, so CheckCounts gets 0
                ' parts.
                br.ReadBytes(32)
                Dim numpoints As Integer = br.ReadInt32()
                CheckCounts(br, 0, numpoints)

                Dim m As New MapPoints()
                ' Zero points gives upper bound -1, an empty array.
                ReDim m.Points(numpoints - 1)
                Dim j As Integer
                For j = 0 To numpoints - 1
                    m.Points(j) = New MapPoint(br.ReadDouble(), br.ReadDouble(), "")
                Next
                shape = m
        End Select
    End Sub


    ''' <summary>
    ''' Reads one DBF record into attribs starting at attriboffset, one slot per field, in field
    ''' order.
    ''' </summary>
    Protected Shared Sub readattribs(ByRef attribs As Object, ByVal attriboffset As Integer, ByRef bre As BinaryReaderExtended, ByVal dbhead As dbheader)
        ' Skips the one-character deletion flag at the start of each record.
        bre.ReadChar()
        Dim i As Integer
        For i = 0 To dbhead.numflds - 1
            Dim st As String = New String(bre.ReadChars(dbhead.fields(i).fieldlength))
            ' Width 8 with 2 decimals turns "   12345" into "   123.45", inserting the point at 8
            ' - 2 = 6.
            If dbhead.fields(i).fieldtyp = "N" And dbhead.fields(i).fielddecimalcount > 0 Then
                ' insert decimal point **

                st = st.Insert(dbhead.fields(i).fieldlength - dbhead.fields(i).fielddecimalcount, ".")
            End If
            attribs(attriboffset + i) = st
        Next i
    End Sub


    ''' <summary>
    ''' Same parsing as above, but fills attribs from index 0, so it must hold at least numflds
    ''' entries.
    ''' </summary>
    Protected Shared Sub readattribs(ByRef attribs() As String, ByRef bre As BinaryReaderExtended, ByVal dbhead As dbheader)
        bre.ReadChar()
        Dim i As Integer
        For i = 0 To dbhead.numflds - 1
            Dim st As String = New String(bre.ReadChars(dbhead.fields(i).fieldlength))
            If dbhead.fields(i).fieldtyp = "N" And dbhead.fields(i).fielddecimalcount > 0 Then
                ' insert decimal point **

                st = st.Insert(dbhead.fields(i).fieldlength - dbhead.fields(i).fielddecimalcount, ".")
            End If
            attribs(i) = st
        Next i
    End Sub

    ''' <summary>
    ''' Writes complete headers for all three files, so update_header can later patch fixed offsets
    ''' in them; filesize is the shape file size in bytes.
    ''' </summary>
    Protected Shared Sub WriteHeaders(ByRef bwshp As BinarywriterExtended, ByVal bwndx As BinarywriterExtended, ByRef bwdbf As BinarywriterExtended, ByVal filesize As Integer, ByVal rowcount As Integer, ByVal minlon As Double, ByVal maxlon As Double, ByVal minlat As Double, ByVal maxlat As Double, ByVal mls As MapLayerStructure)
        bwshp.WriteInt32BE(CInt(9994))
        bwshp.Write(CInt(0))
        bwshp.Write(CInt(0))
        bwshp.Write(CInt(0))
        bwshp.Write(CInt(0))
        bwshp.Write(CInt(0))
        ' Stored in 16-bit words, so a 1000-byte file writes 500.
        bwshp.WriteInt32BE(CInt(filesize \ 2))
        bwshp.Write(CInt(1000))
        ' Shape type taken from the structure's tablecode.
        bwshp.Write(CInt(mls.tablecode))
        ' The box goes in as minimum X, minimum Y, maximum X, maximum Y, in the same slots
        ' update_header rewrites.
        bwshp.Write(minlon)
        bwshp.Write(minlat)
        bwshp.Write(maxlon)
        bwshp.Write(maxlat)
        ' Z and M ranges are written as zeros.
        bwshp.Write(CDbl(0))
        bwshp.Write(CDbl(0))
        bwshp.Write(CDbl(0))
        bwshp.Write(CDbl(0))

        ' Write out the .NDX HEADER
        bwndx.WriteInt32BE(CInt(9994))
        bwndx.Write(CInt(0))
        bwndx.Write(CInt(0))
        bwndx.Write(CInt(0))
        bwndx.Write(CInt(0))
        bwndx.Write(CInt(0))
        ' 100-byte header plus 8 bytes per row, in words; 5 rows give 140 bytes, 70 words, which
        ' number_of_shapes reads back as 5.
        bwndx.WriteInt32BE(CInt((rowcount * 8 + 100) \ 2))
        bwndx.Write(CInt(1000))
        bwndx.Write(CInt(mls.tableCode))
        bwndx.Write(minlon)
        bwndx.Write(minlat)
        bwndx.Write(maxlon)
        bwndx.Write(maxlat)
        bwndx.Write(CDbl(0))
        bwndx.Write(CDbl(0))
        bwndx.Write(CDbl(0))
        bwndx.Write(CDbl(0))

        ' Level III 
        bwdbf.Write(CByte(3))
        ' Year is stored as an offset from 1900 in one byte.
        bwdbf.Write(CByte(Year(Now()) - 1900))
        bwdbf.Write(CByte(Month(Now())))
        bwdbf.Write(CByte(Microsoft.VisualBasic.DateAndTime.Day(Now())))
        bwdbf.Write(CInt(rowcount))
        ' 32 header bytes, 32 per descriptor and 1 terminator byte; 2 fields give 97, which
        ' GetDbHeader turns back into 2 fields.
        bwdbf.Write(CShort(mls.NumberOfAttributes * 32 + 33))
        Dim reclen As Short
        ' A record is the deletion flag plus every field width, so widths 10 and 8 give 19; with
        ' no fields it is 0.
        If mls.NumberOfAttributes = 0 Then
            reclen = 0
        Else
            reclen = 1
            Dim i As Integer
            For i = 0 To mls.NumberOfAttributes - 1
                reclen = reclen + mls.fields(i).fieldlength
            Next i
        End If
        bwdbf.Write(CShort(reclen))
        ' Five zero integers fill the 20 bytes left in the 32-byte header.
        bwdbf.Write(CInt(0))
        bwdbf.Write(CInt(0))
        bwdbf.Write(CInt(0))
        bwdbf.Write(CInt(0))
        bwdbf.Write(CInt(0))

        Dim j As Integer
        Dim k As Integer, s As String
        For k = 0 To mls.NumberOfAttributes - 1
            ' Pads with NUL and cuts to 11 characters, the format GetDbHeader strips back at the
            ' first NUL.
            s = mls.fields(k).fldname.PadRight(11, Chr(0)).Substring(0, 11)
            For j = 0 To 10
                bwdbf.Write(CByte(Asc(s.Substring(j, 1))))
            Next
            ' Type letter, four zero bytes, length, decimal count and 14 zeros complete the
            ' 32-byte descriptor that GetDbHeader reads.
            bwdbf.Write(CChar(mls.fields(k).fieldtyp))
            bwdbf.Write(CInt(0))
            bwdbf.Write(CByte(mls.fields(k).fieldlength))
            bwdbf.Write(CByte(mls.fields(k).fielddecimalcount))
            For j = 1 To 14
                bwdbf.Write(CByte(0))
            Next
        Next
        ' Field Header Terminator
        bwdbf.Write(CByte(13))
        ' After the 13 that closes the descriptor array, a 26 byte is written.
        bwdbf.Write(CByte(26))
    End Sub

    ''' <summary>
    ''' Overwrites values inside headers that WriteHeaders already wrote; the streams are left just
    ''' past the rewritten values, not at their ends.
    ''' </summary>
    Protected Shared Sub update_header(ByVal shpbw As BinarywriterExtended, ByVal shxbw As BinarywriterExtended, ByVal dbfbw As BinarywriterExtended, ByVal filesize As Integer, ByVal recordnumber As Integer, ByVal shapetype As shapetypes, ByVal fileextent As MapRect, ByVal extentchanged As Boolean)

        ' Seek to position 24 in file.. start writing key values.
        shpbw.BaseStream.Seek(24, IO.SeekOrigin.Begin)
        shpbw.WriteInt32BE(CInt(filesize \ 2))
        shpbw.Write(CInt(1000))
        shpbw.Write(CInt(shapetype))
        ' Without a changed extent the stored box stays as written, and only length, version and
        ' type are rewritten.
        If extentchanged Then
            shpbw.Write(CDbl(fileextent.Left))
            shpbw.Write(CDbl(fileextent.Bottom))
            shpbw.Write(CDbl(fileextent.Right))
            shpbw.Write(CDbl(fileextent.Top))
        End If

        shxbw.BaseStream.Seek(24, IO.SeekOrigin.Begin)
        ' Same formula as in WriteHeaders: 100 header bytes plus 8 per record, in words.
        shxbw.WriteInt32BE(CInt((recordnumber * 8 + 100) \ 2))
        shxbw.Write(CInt(1000))
        shxbw.Write(CInt(shapetype))
        If extentchanged Then
            shxbw.Write(CDbl(fileextent.Left))
            shxbw.Write(CDbl(fileextent.Bottom))
            shxbw.Write(CDbl(fileextent.Right))
            shxbw.Write(CDbl(fileextent.Top))
        End If

        ' Byte 4 of the DBF header holds the record count.
        dbfbw.BaseStream.Seek(4, IO.SeekOrigin.Begin)
        dbfbw.Write(CInt(recordnumber))

    End Sub

    ''' <summary>
    ''' Writes one record chosen by shapetype, not by the object's type, so a mismatched shape
    ''' throws on the cast; returns the content length in bytes, which excludes the 8-byte record
    ''' header.
    ''' </summary>
    Protected Shared Function write_shape(ByVal bwshp As BinarywriterExtended, ByVal shape As Object, ByVal shapetype As shapetypes, ByVal extent As MapRect, ByVal recnum As Integer) As Integer
        Dim recordlength As Integer
        Select Case shapetype
            Case shapetypes.null
                ' Record numbers are 1-based, so recnum 0 is written as 1.
                bwshp.WriteInt32BE(CInt(recnum + 1))
                bwshp.WriteInt32BE(CInt(2))
                bwshp.Write(CInt(0))
                ' Null content is just the 4-byte type, 2 words.
                recordlength = CInt(4)
            Case shapetypes.point
                bwshp.WriteInt32BE(CInt(recnum + 1))
                bwshp.WriteInt32BE(CInt(10))
                bwshp.Write(CInt(1))
                bwshp.Write(CDbl(CType(shape, mappoint).X))
                bwshp.Write(CDbl(CType(shape, mappoint).Y))
                ' 4-byte type plus two 8-byte doubles.
                recordlength = CInt(20)
            Case shapetypes.polyline
                bwshp.WriteInt32BE(CInt(recnum + 1))
                Dim numpoints As Integer = 0
                Dim j As MapPoints
                For Each j In CType(shape, MapLine).Parts.Part
                    numpoints = numpoints + j.Points.Length
                Next
                ' 44 bytes are the type, box, part count and point count; 2 parts of 3 and 4
                ' points give 44 + 8 + 112 = 164 bytes, 82 words.
                recordlength = CInt(44 + 4 * CType(shape, MapLine).Parts.Part.Length + 16 * numpoints) ' Rec length
                bwshp.WriteInt32BE(CInt(recordlength \ 2))
                bwshp.Write(CInt(3)) ' 3 is PolyLine
                bwshp.Write(CDbl(extent.Left))
                bwshp.Write(CDbl(extent.Bottom))
                bwshp.Write(CDbl(extent.Right))
                bwshp.Write(CDbl(extent.Top))
                bwshp.Write(CInt(CType(shape, MapLine).Parts.Part.Length))
                bwshp.Write(CInt(numpoints))
                numpoints = 0
                Dim i As Integer
                For i = 0 To CType(shape, MapLine).Parts.Part.Length - 1
                    ' Each offset is the running point total before its part, so parts of 3 and 4
                    ' points get offsets 0 and 3.
                    bwshp.Write(CInt(numpoints))
                    numpoints = numpoints + CType(shape, MapLine).Parts.Part(i).Points.Length
                Next
                Dim k As MapPoints
                For Each k In CType(shape, MapLine).Parts.Part
                    Dim j2 As mappoint
                    For Each j2 In k.Points
                        bwshp.Write(CDbl(j2.X))
                        bwshp.Write(CDbl(j2.Y))
                    Next
                Next
            Case shapetypes.polygon
                bwshp.WriteInt32BE(CInt(recnum + 1))
                Dim numpoints As Integer = 0
                Dim j As MapPoints
                For Each j In CType(shape, MapPoly).Parts.Part
                    ' Each ring counts one extra point for the closing point written after it.
                    numpoints = numpoints + j.Points.Length + 1
                Next
                ' A single ring of 4 points counts 5 points: 44 + 4 + 80 = 128 bytes.
                recordlength = CInt(44 + 4 * CType(shape, MapPoly).Parts.Part.Length + 16 * numpoints) ' Rec length
                bwshp.WriteInt32BE(CInt(recordlength \ 2))
                bwshp.Write(CInt(5)) ' 5 is Polygon
                bwshp.Write(CDbl(extent.Left))
                bwshp.Write(CDbl(extent.Bottom))
                bwshp.Write(CDbl(extent.Right))
                bwshp.Write(CDbl(extent.Top))

                bwshp.Write(CInt(CType(shape, MapPoly).Parts.Part.Length))
                bwshp.Write(CInt(numpoints))
                numpoints = 0

                Dim i As Integer
                For i = 0 To CType(shape, MapPoly).Parts.Part.Length - 1
                    bwshp.Write(CInt(numpoints))
                    numpoints = numpoints + CType(shape, MapPoly).Parts.Part(i).Points.Length + 1
                Next
                Dim y As MapPoints
                ' Each ring is followed by its first point again, so every ring needs at least one
                ' point; readshape drops that repeated point on reading.
                For Each y In CType(shape, MapPoly).Parts.Part
                    Dim k As mappoint
                    For Each k In y.Points
                        ' Write Points
                        bwshp.Write(CDbl(k.X))
                        bwshp.Write(CDbl(k.Y))
                    Next
                    ' Write 1 more point (first 1)
                    bwshp.Write(CDbl(y.Points(0).X))
                    bwshp.Write(CDbl(y.Points(0).Y))
                Next
            Case shapetypes.multipoint
                bwshp.WriteInt32BE(CInt(recnum + 1))
                ' 40 bytes are the type, box and count; 3 points give 88 bytes, 44 words.
                bwshp.WriteInt32BE(CInt(40 + 16 * CType(shape, MapPoints).Points.Length) \ 2) ' Rec length
                bwshp.Write(CInt(8)) ' 8 is MultiPoint
                bwshp.Write(CDbl(extent.Left))
                bwshp.Write(CDbl(extent.Bottom))
                bwshp.Write(CDbl(extent.Right))
                bwshp.Write(CDbl(extent.Top))
                bwshp.Write(CInt(CType(shape, MapPoints).Points.Length))
                Dim j As MapPoint
                For Each j In CType(shape, MapPoints).Points
                    bwshp.Write(CDbl(j.X))
                    bwshp.Write(CDbl(j.Y))
                Next
                recordlength = CInt(40 + 16 * CType(shape, MapPoints).Points.Length)

            ' Other shape types throw before anything is written.
            Case Else
                Throw New System.Exception("Unknown/Unsupported shapetype")
        End Select
        Return recordlength
    End Function

End Class
End Namespace
