' Writes a layer as a set of three files sharing one base name: shape records in .shp, their
' offset/length index in .shx, and attribute rows in .dbf. A caller fills the current record
' through shape and the attrib indexers, then calls add, which appends to all three files and
' rewrites the headers with the new size, count and extent. Either constructor starts a new layer
' or reopens an existing one at its end, and both delete side index files. close (or Dispose) must
' run to release the six writers and streams.
Imports System.IO

Namespace PolyMap
    Public Class MapLayerWriter
        Inherits MapLayerBase
        Implements IDisposable

        ''' <summary>
        ''' Current record's shape and attribute values; they are not cleared after add, so values
        ''' carry over into the next record unless reassigned.
        ''' </summary>
        Private Recordshape As Object
        Private RecordAttribs() As String
        Private RecordExtent As MapRect
        Private recordnumber As Integer
        ''' <summary>
        ''' Running .shp length in bytes, starting at 100 for the header; halved when written,
        ''' because shapefile offsets and lengths count 16-bit words.
        ''' </summary>
        Private filesize As Integer
        Private MLS As MapLayerStructure
        ''' <summary>
        ''' Union of every added record's extent; Nothing until the first record with an extent
        ''' arrives.
        ''' </summary>
        Private fileextent As MapRect

        Private shpfs As FileStream, shpbw As BinarywriterExtended
        Private dbffs As FileStream, dbfbw As BinarywriterExtended
        Private shxfs As FileStream, shxbw As BinarywriterExtended

        Public Sub New(ByVal filename As String, ByVal mls As MapLayerStructure)
            ' Copies the passed structure, so later changes to the caller's copy do not affect
            ' this writer.
            Me.MLS = New MapLayerStructure(mls)
            ReDim RecordAttribs(mls.NumberOfAttributes - 1)

            shpfs = New FileStream(filename & ".shp", FileMode.Create)
            shpbw = New BinarywriterExtended(shpfs)
            dbffs = New FileStream(filename & ".dbf", FileMode.Create)
            dbfbw = New BinarywriterExtended(dbffs)
            shxfs = New FileStream(filename & ".shx", FileMode.Create)
            shxbw = New BinarywriterExtended(shxfs)

            delete_indexes(filename)
            ' Headers start with zero size, count and extent; add rewrites them after each record.
            WriteHeaders(shpbw, shxbw, dbfbw, 0, 0, 0, 0, 0, 0, mls)

            recordnumber = 0
            filesize = 100

            fileextent = Nothing
        End Sub

        Public Sub New(ByVal filename_to_append_to As String)
            If Not System.IO.File.Exists(filename_to_append_to & ".shp") Then
                Throw New Exception("File not found")
            End If

            'need to get MLS, and the initial filesize
            Dim t As New MapLayerReader(filename_to_append_to)
            MLS = t.struct()
            ReDim RecordAttribs(MLS.NumberOfAttributes - 1)
            fileextent = t.extent
            recordnumber = t.number_of_shapes
            filesize = CInt(FileLen(filename_to_append_to & ".shp"))
            t.close()

            shpfs = New FileStream(filename_to_append_to & ".shp", FileMode.Open)
            ' Each stream is positioned at its end so that new records follow the existing ones.
            shpfs.Seek(0, SeekOrigin.End)
            shpbw = New BinarywriterExtended(shpfs)

            Try
                dbffs = New FileStream(filename_to_append_to & ".dbf", FileMode.Open)
                dbffs.Seek(0, SeekOrigin.End)
                dbfbw = New BinarywriterExtended(dbffs)

                shxfs = New FileStream(filename_to_append_to & ".shx", FileMode.Open)
                shxfs.Seek(0, SeekOrigin.End)
                shxbw = New BinarywriterExtended(shxfs)
            Catch
                shpfs.Close()
                If dbffs IsNot Nothing Then dbffs.Close()
                Throw
            End Try

            delete_indexes(filename_to_append_to)

        End Sub

        Public Sub flush()
            shpbw.Flush()
            shxbw.Flush()
            dbfbw.Flush()
        End Sub

        Public Sub close()
            shpbw.Close()
            shpfs.Close()
            shxbw.Close()
            shxfs.Close()

            dbfbw.Close()
            dbffs.Close()
        End Sub

        Private Sub delete_indexes(ByVal filename As String)
            If System.IO.File.Exists(filename & ".si1") Then System.IO.File.Delete(filename & ".si1")
            If System.IO.File.Exists(filename & ".si2") Then System.IO.File.Delete(filename & ".si2")

            ' Splits at the last '/', '\' or ':'; for example "C:\maps\roads" gives directory
            ' "C:\maps" and pattern "roads.di*", while a bare "roads" is searched in the current
            ' directory.
            Dim sIndex As Integer = Math.Max(filename.LastIndexOf("/"), Math.Max(filename.LastIndexOf("\"), filename.LastIndexOf(":")))
            Dim sdir As String, sfile As String
            If sIndex = -1 Then
                sdir = Directory.GetCurrentDirectory()
                sfile = filename
            Else
                sdir = filename.Substring(0, sIndex)
                sfile = filename.Substring(sIndex + 1)
            End If

            For Each delname As String In Directory.GetFiles(sdir, sfile & ".di*")
                System.IO.File.Delete(delname)
            Next

        End Sub


        'add the currently built shape and attribs to the file
        Public Sub add()
            Dim shapeOK As Boolean
            shpbw.BaseStream.Seek(0, SeekOrigin.End)

            'write the shape to the file
            Dim cRecordLength As Integer
            Dim cShapeType As shapetypes
            ' A record with no shape is written as the null shape type; otherwise it uses the
            ' layer's own type code.
            If shape Is Nothing Then
                cShapeType = shapetypes.null
            Else
                cShapeType = MLS.tablecode
            End If
            cRecordLength = MapLayerBase.write_shape(shpbw, Recordshape, cShapeType, RecordExtent, recordnumber)

            'fix the shx file for the new record
            shxbw.Seek(0, SeekOrigin.End)
            ' Offset of the new record is the size before it was appended: the first record at
            ' byte 100 is stored as 50.
            shxbw.WriteInt32BE(filesize \ 2)
            shxbw.WriteInt32BE(cRecordLength \ 2)

            'add the next attrib to the file
            dbfbw.BaseStream.Seek(-1, SeekOrigin.End) 'to undo the EOF marker
            write_attribs()
            dbfbw.Write(CByte(26)) 'write the EOF Marker

            'change the instance shape extent, if required
            shapeOK = False
            If fileextent Is Nothing Then
                fileextent = RecordExtent
                shapeOK = True
            ElseIf RecordExtent IsNot Nothing Then

                If fileextent.Left > RecordExtent.Left Then fileextent.Left = RecordExtent.Left : shapeOK = True
                If fileextent.Right < RecordExtent.Right Then fileextent.Right = RecordExtent.Right : shapeOK = True
                If fileextent.Bottom > RecordExtent.Bottom Then fileextent.Bottom = RecordExtent.Bottom : shapeOK = True
                If fileextent.Top < RecordExtent.Top Then fileextent.Top = RecordExtent.Top : shapeOK = True
            End If

            'change the instance filesize, recordnumber
            filesize += cRecordLength + 8
            recordnumber += 1

            'update the headers
            MapLayerBase.update_header(shpbw, shxbw, dbfbw, filesize, recordnumber, MLS.tablecode, fileextent, shapeOK)
        End Sub

        Public Sub add(ByRef mlr As MapLayerReader)
            Dim count As Integer
            shape = mlr.shape
            ' Loops over the reader's attribute count, so a reader with more attributes than this
            ' layer makes the index set fail.
            For count = 0 To mlr.NumberOfAttributes - 1
                Me.attrib(count) = mlr(count)
            Next
            add()
        End Sub

        Private Sub write_attribs()
            ' Each row begins with a space, the dBase flag for a row that is not deleted.
            dbfbw.Write(" "c)
            Dim tempval As String, fc As Integer, i As Integer
            For fc = 0 To NumberOfAttributes - 1
                ' Values are padded with Chr(0) to the field width and any extra characters are
                ' dropped; Nothing becomes an empty field.
                tempval = (attrib(fc) & "").PadRight(MLS.fields(fc).fieldlength, Chr(0))
                For i = 0 To MLS.fields(fc).fieldlength - 1
                    dbfbw.Write(CByte(Asc(tempval.Substring(i, 1))))
                Next
            Next
        End Sub

        Default Public Property attrib(ByVal index As Integer) As String
            Get
                Return RecordAttribs(index)
            End Get
            Set(ByVal Value As String)
                RecordAttribs(index) = Value
            End Set
        End Property

        Default Public Property attrib(ByVal field As String) As String
            Get
                Dim tempi As Integer = MLS.FindAttribIndex(field)
                ' Unknown field names throw instead of returning Nothing.
                If tempi = -1 Then Throw New Exception("Unknown attribute requested")
                Return attrib(tempi)
            End Get
            Set(ByVal Value As String)
                Dim tempi As Integer = MLS.FindAttribIndex(field)
                If tempi = -1 Then Throw New Exception("Unknown attribute requested")
                attrib(tempi) = Value
            End Set
        End Property

        Public Property shape() As Object
            Get
                Return Recordshape
            End Get
            Set(ByVal Value As Object)
                If Not verify_shapetype_supported(Value) Then Throw New Exception("Unsupported ashape type")
                Recordshape = Value
                ' The record extent is taken from the shape at assignment, so it tracks whatever
                ' shape was assigned last.
                RecordExtent = Value.extent
            End Set
        End Property

        Public ReadOnly Property shape_type() As String
            Get
                Return Recordshape.GetType().Name
            End Get
        End Property

        Public ReadOnly Property extent() As MapRect
            Get
                Return RecordExtent
            End Get
        End Property

        Public ReadOnly Property file_extent() As MapRect
            Get
                Return fileextent
            End Get
        End Property


        Public ReadOnly Property NumberOfAttributes() As Integer
            Get
                Return MLS.NumberOfAttributes
            End Get
        End Property

        Public ReadOnly Property AttribName(ByVal index As Integer) As String
            Get
                Return MLS.fields(index).fldname
            End Get
        End Property

        'IDisposable
        Protected Sub Dispose() Implements System.IDisposable.Dispose
            ' Closes all three writers and streams.
            close()
        End Sub

    End Class
End Namespace
