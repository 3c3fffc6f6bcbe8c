Imports System
Imports System.IO
Imports System.Data
Imports System.Windows.Forms


Namespace PolyMap
''' <summary>
''' Reads and writes shapefile triples (.shp geometry, .shx index, .dbf attributes). The shared
''' Read, Write and Write_SV methods convert between a DataSet and the three files. The instance
''' side works differently: raw_read loads whole files into byte buffers, and each row is decoded
''' only when asked for, with results cached in extents, mapobjects and attribs.
''' </summary>
public Class Shapefiles : inherits MapLayerBase
	''' <summary>
	''' Builds one table with ShapeType and Shape columns plus one string column per dbf field. It
	''' then reads .shp records one after another until the stream ends, pairing each with the next
	''' dbf record in order; the .shx index is not used here.
	''' </summary>
	Shared Function Read(byval name as string) as dataset
		Dim fs As New FileStream(name & ".shp", FileMode.Open)
		Dim br As New BinaryReaderExtended(fs)
		Dim hdr As header = GetHeader(br)
		
		' verify returns an empty string when the header agrees with the file length, otherwise a
		' message. The stream is closed by hand because the Try block has not started yet.
		Dim ret As String = verify(hdr, fs.Length)
		If (ret <> "") Then
			fs.Close()
			Throw New Exception(ret)
		End If

		Dim ds As New DataSet
		Dim dtReview As New DataTable
		ds.DataSetName = name
		dtReview.Columns.Add("ShapeType", GetType(Int32))
		dtReview.Columns.Add("Shape", GetType(System.Object))

		' Both start as Nothing so the Finally block can tell whether opening the dbf succeeded
		' before closing it.
		Dim fsdb As FileStream = Nothing
		Dim brdb As BinaryReaderExtended = Nothing
		Try
		fsdb = New FileStream(name & ".dbf", FileMode.Open)
		brdb = New BinaryReaderExtended(fsdb)
		Dim dbhdr As dbheader = GetDbHeader(brdb)

		Dim i As Int32
		For i = 0 To dbhdr.numflds - 1
			dtReview.Columns.Add(dbhdr.fields(i).fldname, GetType(String))
		Next
		ds.Tables.Add(dtReview)

		' Only the .shp position ends the loop, so each pass consumes one geometry record and,
		' through readattribs, one dbf record; the dbf must hold at least as many records.
		Do While fs.Position < fs.Length
			Dim dr As DataRow = ds.Tables(0).NewRow
			Dim ret2 As Int32
			Dim reclen As Int32

			' -1 seeds the type cell before readshape is handed the row's ShapeType and Shape
			' cells together with the file-wide type from the header.
			dr("ShapeType") = -1
			readshape(br, ret2, reclen, dr("ShapeType"), dr("shape"), hdr.shapetype)

			' 2 is the first column after ShapeType and Shape, where the dbf field columns begin.
			Call readattribs(dr, 2, brdb, dbhdr)

			ds.Tables(0).Rows.Add(dr)
		Loop
		Finally
		' Runs whether reading finishes or throws, so every reader and stream opened so far is
		' released.
		br.Close()
		fs.Close()
		If (Not brdb Is Nothing) Then brdb.Close()
		If (Not fsdb Is Nothing) Then fsdb.Close()
		End Try
		return ds
		
	End Function

	''' <summary>
	''' Writes polygons from a flat table. Column 1 groups rows into one shape, a 0 in column 2
	''' marks a shape's first row, and each row carries up to nine coordinate pairs in columns 3
	''' through 20. A first pass counts shapes and vertices to size the header; a second pass emits
	''' the records and index entries.
	''' </summary>
	Shared Sub Write_SV(ByVal ds As DataSet, ByVal filename As String, Optional ByVal twinkler As Label = Nothing)
		Dim shp As New FileStream(filename & ".shp", FileMode.Create)
		Dim bw As New BinarywriterExtended(shp)
		Dim shx As New FileStream(filename & ".shx", FileMode.Create)
		Dim bxw As New BinarywriterExtended(shx)
		Dim dbf As New FileStream(filename & ".dbf", FileMode.Create)
		Dim bdbw As New BinarywriterExtended(dbf)


		Try
		Dim ymax, ymin, xmax, xmin As Double




		' Bounds are seeded from the first row, so an empty table throws here.
		xmin = ds.Tables(0).Rows(0).Item(3)
		xmax = xmin

		ymin = ds.Tables(0).Rows(0).Item(4)
		ymax = ymin

		Dim numshapes As Int32 = 0
		Dim numvtx As Int32 = 0
		Dim prevpart As Int32 = ds.Tables(0).Rows(0).Item(2) - 1

		Dim i As Int32
		For i = 0 To ds.Tables(0).Rows.Count - 1
			If (Not twinkler Is Nothing) Then
				twinkler.Text = "Scanning " & CStr(i)
				twinkler.Refresh()
			End If

			' A new value in column 1 compared with the last group seen counts as one more shape.
			If (prevpart <> ds.Tables(0).Rows(i).Item(1)) Then
				numshapes = numshapes + 1
				prevpart = ds.Tables(0).Rows(i).Item(1)
			End If

			Dim j As Int32
			' j walks 3, 5, ... 19, covering pairs (3,4) to (19,20); the first Nothing or DBNull
			' cell ends the row's vertices.
			For j = 3 To 20 Step 2
				If (ds.Tables(0).Rows(i).Item(j) Is Nothing OrElse ds.Tables(0).Rows(i).Item(j).gettype.Name = "DBNull") Then
					Exit For
				End If


				If (xmin < ds.Tables(0).Rows(i).Item(j)) Then xmin = ds.Tables(0).Rows(i).Item(j)
				If (xmax > ds.Tables(0).Rows(i).Item(j)) Then xmax = ds.Tables(0).Rows(i).Item(j)
				If (ymin < ds.Tables(0).Rows(i).Item(j + 1)) Then ymin = ds.Tables(0).Rows(i).Item(j + 1)
				If (ymax > ds.Tables(0).Rows(i).Item(j + 1)) Then ymax = ds.Tables(0).Rows(i).Item(j + 1)
				numvtx = numvtx + 1
			Next
		Next

		Dim hdr As New MapLayerStructure
		hdr.tablecode = shapetypes.polygon
		' Byte length is 100 for the header plus 56 per shape (8 record header, 4 type, 32 bbox, 4
		' part count, 4 point count, 4 part start) plus 16 per vertex; for example, 2 shapes with
		' 5 vertices in total give 100+112+80 = 292.
		Call WriteHeaders(bw, bxw, bdbw, 100 + (numshapes * 56) + (16 * numvtx), numshapes, ymax, ymin, xmax, xmin, hdr)

		' No dbf records follow in this method, so the 26 end-of-file byte comes straight after
		' the headers.
		bdbw.Write(CByte(26))

		numshapes = 0
		numvtx = 0
		For i = 0 To ds.Tables(0).Rows.Count - 1

			' Only a group's first row starts a record; the k loops below consume the rest of its
			' rows, which must be contiguous and share column 1.
			If (ds.Tables(0).Rows(i).Item(2) = 0) Then
				If (Not twinkler Is Nothing) Then
					twinkler.Text = "Shapes: " & CStr(i) & "/" & CStr(ds.Tables(0).Rows.Count - 1)
					twinkler.Refresh()
				End If

				' The index offset is the same byte formula as the header's, halved into 16-bit
				' words; the first shape sits at byte 100, giving 50.
				bxw.WriteInt32BE((100 + (numshapes * 56) + (numvtx * 16)) \ 2)

				xmin = ds.Tables(0).Rows(i).Item(3)
				xmax = xmin
				ymin = ds.Tables(0).Rows(i).Item(4)
				ymax = ymin

				Dim j As Int32 = 0
				Dim k As Int32
				Dim m As Int32
				' Scans forward from i while column 1 matches row i, widening the bounds and
				' counting the vertices in j.
				For k = i To ds.Tables(0).Rows.Count - 1
					If (ds.Tables(0).Rows(i).Item(1) <> ds.Tables(0).Rows(k).Item(1)) Then
						Exit For
					End If

					For m = 3 To 20 Step 2
						If (ds.Tables(0).Rows(k).Item(m) Is Nothing OrElse ds.Tables(0).Rows(k).Item(m).gettype.Name = "DBNull") Then
							Exit For
						End If

						If (xmin < ds.Tables(0).Rows(k).Item(m)) Then xmin = ds.Tables(0).Rows(k).Item(m)
						If (xmax > ds.Tables(0).Rows(k).Item(m)) Then xmax = ds.Tables(0).Rows(k).Item(m)
						If (ymin < ds.Tables(0).Rows(k).Item(m + 1)) Then ymin = ds.Tables(0).Rows(k).Item(m + 1)
						If (ymax > ds.Tables(0).Rows(k).Item(m + 1)) Then ymax = ds.Tables(0).Rows(k).Item(m + 1)
						j = j + 1

					Next m
				Next k


				' Record numbers are 1-based. Content length is in words: 48 fixed bytes plus 16
				' per point, so j = 4 gives (48+64)/2 = 56.
				bw.WriteInt32BE(numshapes + 1)
				bw.WriteInt32BE((48 + (16 * j)) \ 2)

				' Integer literals select the Int32 overload: type 5, then after the bbox one
				' part, j points, and a part start of 0.
				bw.Write(5)
				bw.Write(ymax)
				bw.Write(xmax)
				bw.Write(ymin)
				bw.Write(xmin)
				bw.Write(1)
				bw.Write(j)
				bw.Write(0)

				For k = i To ds.Tables(0).Rows.Count - 1
					If (ds.Tables(0).Rows(i).Item(1) <> ds.Tables(0).Rows(k).Item(1)) Then
						Exit For
					End If


					For m = 3 To 20 Step 2
						If (ds.Tables(0).Rows(k).Item(m) Is Nothing OrElse ds.Tables(0).Rows(k).Item(m).gettype.Name = "DBNull") Then
							Exit For
						End If

						' Column m+1 is written before column m, each as a double, for every
						' vertex of the group.
						bw.Write(CDbl(ds.Tables(0).Rows(k).Item(m + 1)))
						bw.Write(CDbl(ds.Tables(0).Rows(k).Item(m)))


					Next
				Next k

				' Same value as the record's content length; 48+16j is always even, so the
				' division and CInt lose nothing.
				bxw.WriteInt32BE(CInt((48 + (j * 16)) / 2))
				numvtx = numvtx + j
				numshapes = numshapes + 1
			End If

		Next

		Finally
		' The streams are closed even on failure, but the final label update below runs only when
		' writing succeeded.
		shp.Close()
		shx.Close()
		dbf.Close()
		End Try

		If (Not twinkler Is Nothing) Then
			twinkler.Text = "done: " & CStr(ds.Tables(0).Rows.Count - 1)
			twinkler.Refresh()
		End If

	End Sub

	''' <summary>
	''' Collapses all four bounds onto one point so that later bbox calls can only widen from a real
	''' coordinate.
	''' </summary>
	private Shared Sub ibbox(byval m as MapPoint, byref minlat as double, byref maxlat as double, byref minlon as double, byref maxlon as double)

			MinLat = m.Y
			MaxLat = m.Y
			MinLon = m.X
			MaxLon = m.X

	End sub
	''' <summary>
	''' Widens the bounds to include m, with Y feeding the lat pair and X the lon pair.
	''' </summary>
	private Shared Sub bbox(byval m as MapPoint, byref minlat as double, byref maxlat as double, byref minlon as double, byref maxlon as double)
			If MinLat > m.Y Then MinLat = m.Y
			If MaxLat < m.Y Then MaxLat = m.Y
			If MinLon > m.X Then MinLon = m.X
			If MaxLon < m.X Then MaxLon = m.X
	End sub
	''' <summary>
	''' Writes any table whose column 0 holds a type code (0, 1, 3, 5 or 8) and whose column 1 holds
	''' the shape object; columns 2 and up become dbf text fields. The first pass seeds the bounds
	''' and the file type, the second sums lengths, bounds and field widths, and the third writes
	''' the records.
	''' </summary>
	Shared Sub Write(ByVal ds As System.Data.DataSet, ByVal filename As String, Optional ByVal twinkler as Label = Nothing)
		Dim shp As New FileStream(filename & ".shp", FileMode.Create)
		Dim bw As New BinarywriterExtended(shp)
		Dim shx As New FileStream(filename & ".shx", FileMode.Create)
		Dim bxw As New BinarywriterExtended(shx)
		Dim dbf As New FileStream(filename & ".dbf", FileMode.Create)
		Dim bdbw As New BinarywriterExtended(dbf)

		Try
		Dim shapetype As Int32
		Dim FileLen As int32
		shapetype = 0
		' Sized by column count, with slots 0 and 1 unused, since only columns 2 and up are
		' measured.
		Dim fieldlen(ds.Tables(0).Columns.Count) As Int32


		Dim maxlat, minlat, maxlon, minlon As Double
		Dim i as int32
		' Takes the type and starting bounds from the first row with a recognised code. If every
		' row is null, shapetype stays 0 and the bounds stay 0.
		For i=0 To ds.Tables(0).Rows.Count-1
			Select Case ds.tables(0).Rows(i).Item(0)
				Case 1 ' point
					ibbox(ds.Tables(0).Rows(i).Item(1), minlat, maxlat, minlon, maxlon)
					shapetype = 1
					exit for
				Case 3 ' line
					ibbox(CType(ds.Tables(0).Rows(i).Item(1), MapLine).Parts.Part(0).Points(0), minlat, maxlat, minlon, maxlon)
					shapetype = 3
					exit for
				Case 5 ' poly
					ibbox(CType(ds.Tables(0).Rows(i).Item(1), MapPoly).Parts.Part(0).Points(0), minlat, maxlat, minlon, maxlon)
					shapetype = 5
					exit for
				Case 8 ' multipoint
					ibbox(CType(ds.Tables(0).Rows(i).Item(1), MapPoints).Points(0), minlat, maxlat, minlon, maxlon)
					shapetype = 8
					exit for
			End Select
		Next

		Dim recordcounter as integer
		' Running .shp byte length, starting after the 100-byte header.
		filelen=100
		For i=0 To ds.Tables(0).Rows.Count-1
			If (Not twinkler Is Nothing) Then
				twinkler.Text = "Scanning " & CStr(i)
				twinkler.Refresh()
			End If

			Select Case ds.tables(0).Rows(i).Item(0)
				Case 0
					' A null record is 12 bytes: 8 for the record header plus 4 for the type.
					filelen=filelen + 12
				Case 1 ' point
					' A point is 8 + 4 + 16 bytes for its X and Y doubles.
					filelen=filelen + 28
					bbox(ds.Tables(0).Rows(i).Item(1), minlat, maxlat, minlon, maxlon)
				Case 3 ' line
					' The fixed 52 bytes are the header, type, 32-byte bbox and two counts. Each
					' part adds 4 for its start index and 16 per point, so one part of 3 points
					' totals 52+4+48 = 104.
					filelen = filelen + 52
					dim part as MapPoints
					for each part in CType(ds.Tables(0).Rows(i).Item(1), MapLine).Parts.Part
						filelen = filelen + 4
						filelen = filelen + (16* part.Points.Length )
						dim vertex as MapPoint
						For each vertex in part.Points
							bbox(vertex, minlat, maxlat, minlon, maxlon)
						Next
					Next
				Case 5 ' poly
					filelen = filelen + 52
					dim part as MapPoints
					for each part in CType(ds.Tables(0).Rows(i).Item(1), MapPoly).Parts.Part
						filelen = filelen + 4
						' Each polygon part reserves one extra point for the closing vertex that
						' repeats the first, so a 4-point part costs 4+80 bytes.
						filelen = filelen + (16* (part.Points.Length +1 ))
						dim vertex as MapPoint
						For each vertex in part.Points
							bbox(vertex, minlat, maxlat, minlon, maxlon)
						Next
					Next
				Case 8 ' multipoint
					' 48 bytes is the header, type, bbox and point count, followed by 16 per
					' point.
					filelen = filelen + 48 + (16 * CType(ds.Tables(0).Rows(i).Item(1), MapPoints).Points.Length )
					dim vertex as MapPoint
					For each vertex in CType(ds.Tables(0).Rows(i).Item(1), MapPoints).Points
						bbox(vertex, minlat, maxlat, minlon, maxlon)
					Next
			End Select


			Dim j as integer
			' Keeps the longest ToString length seen per attribute column; DBNull renders as an
			' empty string.
			for j = 2 To ds.Tables(0).Columns.Count-1
				dim scc as integer = ds.Tables(0).Rows(i).Item(j).ToString.Length
				if (fieldlen(j) < scc) Then
					fieldlen(j) = scc
				End If
			Next
		Next


		Dim hdr As New MapLayerStructure
		hdr.tablecode = shapetype
		Dim col As Int32
		' Each attribute column becomes a dbf field as wide as its longest value.
		For col = 2 To ds.Tables(0).Columns.Count - 1
			hdr.add_attrib(ds.Tables(0).Columns(col).ColumnName, fieldlen(col))
		Next

		Call WriteHeaders(bw, bxw, bdbw, filelen, ds.tables(0).Rows.Count(), minlon, maxlon, minlat, maxlat, hdr)

		' filelen is reused as the running byte offset of each record for the index.
		filelen=100
		For recordcounter = 0 To ds.Tables(0).Rows.Count()-1
			If (Not twinkler Is Nothing) Then
				twinkler.Text = "Shapes: " & CStr(recordcounter) & "/" & CStr(ds.Tables(0).Rows.Count - 1)
				twinkler.Refresh()
			End If

			Dim ext As MapRect
			' Null and point rows pass no extent; for other rows extent is read late-bound from
			' the shape object.
			If (ds.Tables(0).Rows(recordcounter).Item(0) = shapetypes.null Or ds.Tables(0).Rows(recordcounter).Item(0) = shapetypes.point) Then
				ext = Nothing
			Else
				ext = ds.Tables(0).Rows(recordcounter).Item(1).extent
			End If

			' write_shape returns the byte size of the record it wrote, which gives the index
			' entry and the next offset. A 104-byte first record yields entries 50 and 52, and the
			' next record starts at 204.
			Dim tst As Int32 = write_shape(bw, ds.Tables(0).Rows(recordcounter).Item(1), ds.Tables(0).Rows(recordcounter).Item(0), ext, recordcounter)
			bxw.WriteInt32BE(filelen \ 2)
			bxw.WriteInt32BE(tst \ 2)
			filelen = filelen + tst


			' The leading space is the dbf per-record deletion flag, marking the record as live.
			bdbw.Write(" "c)
			For col = 2 To ds.Tables(0).Columns.Count-1
				' fieldlen(col) is the column maximum, so PadRight only extends with NULs and
				' every record has the same width; each character is written as a single byte.
				Dim tmp As String = ds.Tables(0).Rows(recordcounter).Item(col).ToString.PadRight(fieldlen(col), ChrW(0))
				Dim x As Int32
				For x = 0 To tmp.Length - 1
					bdbw.Write(CByte(Asc(tmp.Substring(x, 1))))
				Next
			Next
		Next

		' Byte 26 marks the end of the dbf data after the last record.
		bdbw.Write(CByte(26))
		Finally
		shp.Close()
		shx.Close()
		dbf.Close()
		End Try

		If (Not twinkler Is Nothing) Then
			twinkler.Text = "done: " & CStr(ds.Tables(0).Rows.Count - 1)
			twinkler.Refresh()
		End If
	End Sub


 ''' <summary>
 ''' Fills every buffer with an empty or one-slot array so the accessors meet arrays rather than
 ''' Nothing before raw_read runs.
 ''' </summary>
 Public sub New()
     MyBase.New
     shapehdr = New header
     shape = New Byte(0) {}
     indexhdr = New header
     index = New Int32(0) {}
     dbhdr = Nothing
     db = New Byte(0) {}
     extents = New MapRect(-1) {}
     mapobjects = New Object(-1) {}
     attribs = New String(-1, -1) {}
     numrows = 0
 End sub
		''' <summary>
		''' shape holds the .shp body after its 100-byte header, index the .shx entries as pairs of
		''' word offset and word length, and db the raw dbf record bytes.
		''' </summary>
		private shape As byte()
		Private index As int32()
		private db as byte()
		Private numrows As Int32

' this is expensive, so don't call extent unless you have to
		Private extents as MapRect()
		''' <summary>
		''' Per-row cache of decoded objects, filled by mapobj.
		''' </summary>
		Private mapobjects() As Object


		''' <summary>
		''' Per-row, per-field cache of trimmed, uppercased values; a cell stays Nothing until
		''' attrib first reads it.
		''' </summary>
		Private attribs(,) As String
		''' <summary>
		''' Byte offset of each field inside a dbf record.
		''' </summary>
		Private attribstartsat As int32()
' This gets all of the fields and attributes into memory
' To save space, we are going to keep these as packed fields
	Public Sub raw_read(name as String)
	   
		' Reads and checks the .shp header, then pulls the whole body into shape.
		Dim shpfs As New FileStream(name & ".shp", fileMode.open)
		Dim br As new BinaryReaderExtended(shpfs)
		shapehdr = GetHeader(br)
		
		Dim ret As String = verify(shapehdr, shpfs.length)
		If (ret <> "") Then
			br.Close()
			shpfs.Close()
			Throw New Exception(ret)
		End If

		' The header length counts 16-bit words including the 50-word header, so a filelen of 1000
		' gives a body of 1900 bytes; ReadBytes replaces the array that ReDim made.
		ReDim shape(0 to (shapehdr.filelen - 50) * 2)
		shape = br.ReadBytes((shapehdr.filelen - 50) * 2)

		br.Close()
		shpfs.Close()
		Dim fs As New FileStream(name & ".shx", FileMode.Open)
		Dim br2 As New BinaryReaderExtended( fs)
		indexhdr = GetHeader(br2)


		' Refuses to read more index data than the stream still holds, comparing in Long.
		If (CLng(indexhdr.filelen) < 50 OrElse (CLng(indexhdr.filelen) - 50) * 2 > fs.Length - fs.Position) Then
			br2.Close()
			fs.Close()
			Throw New Exception("Index file is shorter than its header states")
		End If
		' The count is (filelen-50)\2 big-endian Int32 values, which is two per record: offset and
		' length.
		index = br2.ReadInt32BEs((indexhdr.filelen - 50) \ 2)
		br2.Close()
		fs.Close()

		fs = New FileStream(name & ".dbf", fileMode.open)
		br = New BinaryReaderExtended(fs)
		dbhdr = GetDbHeader(br)

		' The product is taken in Long so it cannot overflow, then capped at the bytes actually
		' left in the file.
		Dim dblen As Int32 = CInt(Math.Min(CLng(dbhdr.numrecs) * CLng(dbhdr.reclen), fs.Length - fs.Position))
		ReDim db(0 to dblen)
		db = br.ReadBytes(dblen)
		br.Close()
		fs.Close()


		' Each index entry is 8 bytes, or 4 words, so a filelen of 58 gives 2 rows.
		numrows = ((indexhdr.filelen - 50) \ 4)
		ReDim extents(numrows)
		ReDim mapobjects(numrows)
		Redim attribs(numrows, dbhdr.numflds)
		redim attribstartsat(dbhdr.numflds)
		' Field 0 starts at byte 1, after the deletion flag, and each later field starts after the
		' previous one; widths of 10 and 5 give starts 1, 11 and 16.
		attribstartsat(0) = 1
		Dim x As Int32
		For x = 1 To dbhdr.numflds - 1
			attribstartsat(x) = attribstartsat(x - 1) + dbhdr.fields(x - 1).fieldlength
		Next
	End Sub

	Function rows() As Int32
		Return numrows
	End Function
	
	Public Function attribcols() As Int32
		Return dbhdr.numflds
	End Function

	Public Function attribname(byval col as Int32) As String
		Return dbhdr.fields(col).fldname
	End Function
   
	Public Function attribtype(byval col as Int32) As Char
		Return dbhdr.fields(col).fieldtyp
	End Function
	''' <summary>
	''' Copies the field's bytes, starting at row*reclen + attribstartsat(col), one character per
	''' byte, then trims, uppercases and caches the result.
	''' </summary>
	Function attrib(ByVal row As Int32, ByVal col As Int32) As String

		If (attribs(row,col) Is Nothing) Then
			Dim sc As System.text.stringBuilder = new system.text.stringbuilder
			Dim x As Int32
			For x = row * dbhdr.reclen + attribstartsat(col) To row * dbhdr.reclen + attribstartsat(col) + dbhdr.fields(col).fieldlength - 1
				sc.Append(chr(db(x)))
			Next
			Attribs(row, col) = sc.ToString.Trim.ToUpper()
		End If
		Return attribs(row,col)
	End Function

    ''' <summary>
    ''' Case-insensitive search that returns the first matching field index, or -1.
    ''' </summary>
    Public Function getattribcol(name as string) as int32
        Dim a As int32
        for a = 0 to attribcols()-1
	    If (String.Compare(Me.attribname(a), Name, True) = 0) Then
		Return a
            End If
        next

        return -1
    End Function

	''' <summary>
	''' Unknown names give an empty string unless dothrow is set.
	''' </summary>
	Public Function attrib(byval row as Int32, byVal Name as String, Optional byVal dothrow As Boolean = false)As String
		Dim col As Int32
        col = getattribcol(name)

        If col = -1 Then
			If (dothrow) Then
			Throw New Exception("Unknown attribute column name")
			End If
			return ""
		End If
		Return attrib(row, col)
	End Function

	''' <summary>
	''' Index(2*row) is the record's word offset in the .shp file. Subtracting the 50 header words
	''' and doubling gives the byte position in shape: offset 50 maps to byte 0, and the bbox sits
	''' at +12.
	''' </summary>
	Function extent(row as int32) As MapRect
		
		If (extents(row) Is Nothing) Then
			Dim tempShapeType As Int32 = mapobjtype(row)
			Select Case tempShapeType
				Case 0 ' null
					' Null rows store Nothing, so they are evaluated again on every call.
					Extents(row)=Nothing
				Case 1 ' point
					Dim tpnt As MapPoint = mapobj(row)
					Extents(row)=New MapRect(tpnt, tpnt, "")
				Case 3, 5, 8 ' polyline, polygon or multipoint
					Dim rt As MapRect
					Dim topx, topy, bottomx, bottomy As Double
					topy = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4)
					bottomy = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4 + 8)
					topx = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4 + 16)
					bottomx = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4 + 24)
					rt = New Maprect(bottomx, bottomy, topy, topx, "")
					Extents(row)=rt
				Case Else
					
					Throw New Exception("Unknown map object type in row " & CStr(row))
			End Select

		End If
		Return extents(row)
	End Function


	''' <summary>
	''' Rejects negative counts, or a part table plus point data that would run past the end of
	''' shape, before any array is sized from them.
	''' </summary>
	Private Sub checkcounts(ByVal row As Int32, ByVal loc As Int32, ByVal parts As Int32, ByVal numpts As Int32)
		If (parts < 0 OrElse numpts < 0 OrElse loc < 0 OrElse CLng(loc) + CLng(parts) * 4 + CLng(numpts) * 16 > shape.Length) Then
			Throw New Exception("Malformed map object in row " & CStr(row))
		End If
	End Sub

	Function mapobjtype(row as int32) as Int32
		' The type is the little-endian Int32 at byte 8 of the record, just past its 8-byte record
		' header.
		Return  BitConverter.ToInt32(shape, ((Index( 2 * row) - 50) * 2) + 8)
	End Function

	Function mapobj(row as int32) as Object
		If (mapobjects(row) Is Nothing) Then
			Dim tempShapeType As Int32 = mapobjtype(row)

			Select Case tempShapeType
				Case 0 ' null
					MapObjects(row)=Nothing
				Case 1 ' point
					Dim x As Double
					Dim y As Double

					' A point record holds X at +12 and Y at +20.
					x = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4)
					y = BitConverter.ToDouble(shape, ((Index( 2 * row) - 50) * 2) + 8 + 4 + 8)

					MapObjects(row)=New MapPoint(x, y, "")
				Case 3 ' polyline
					Dim loc As Int32

					loc = (index( 2 * row) - 50) * 2
					loc = loc + 12 ' skip over the 8 byte header and the 4 byte shape type

					loc = loc + 32 ' skip over the bbox
					Dim mpOut As New MapLine

					Dim Parts As Int32 = BitConverter.ToInt32(shape, loc)
					loc = loc + 4
					Dim numpts As Int32 = BitConverter.ToInt32(shape, loc)
					loc = loc + 4
					checkcounts(row, loc, Parts, numpts)
					mpOut.Parts.Part = New MapPoints(Parts - 1) {}

					' Part starts are followed by numpts as a sentinel, so each part's length is
					' the next start minus its own: starts 0 and 5 with 12 points give lengths 5
					' and 7.
					Dim partArray(Parts) As Object
					Dim i As Int32
					For i = 0 To Parts - 1
						partArray(i) = BitConverter.ToInt32(shape, loc)
						loc = loc + 4
					Next
					partArray(Parts) = numpts
					Dim pclen(Parts - 1) As Int32
					For i = Parts - 1 To 0 Step -1
						pclen(i) = partArray(i + 1) - partArray(i)
						' A negative length means the starts are not ascending, and such a record
						' is rejected.
						If (pclen(i) < 0 OrElse partArray(i) < 0) Then
							Throw New Exception("Malformed map object in row " & CStr(row))
						End If
					Next

					Dim j As Int32
					For j = 0 To Parts - 1
						mpOut.Parts.Part(j) = New MapPoints
						mpOut.Parts.Part(j).Points = New MapPoint(pclen(j) - 1) {}

						For i = 0 To (pclen(j) - 1)
							Dim x As Double
							Dim y As Double

							x = BitConverter.ToDouble(shape, loc)
							loc = loc + 8
							y = BitConverter.ToDouble(shape, loc)
							loc = loc + 8

							mpOut.Parts.Part(j).Points(i) = New MapPoint(x, y, "")
						Next
					Next
					MapObjects(row)=mpOut
				Case 5 ' polygon

					Dim loc As Int32

					loc = (index( 2 * row) - 50) * 2
					loc = loc + 12 ' skip over the 8 byte header and the 4 byte shape type

					loc = loc + 32 ' skip over the bbox
					Dim mpOut As New MapPoly

					Dim Parts As Int32 = BitConverter.ToInt32(shape, loc)
					loc = loc + 4
					Dim numpts As Int32 = BitConverter.ToInt32(shape, loc)
					loc = loc + 4
					checkcounts(row, loc, Parts, numpts)
					mpOut.Parts.Part = New MapPoints(Parts - 1) {}

					Dim partArray(Parts) As Object
					Dim i As Int32
					For i = 0 To Parts - 1
						partArray(i) = BitConverter.ToInt32(shape, loc)
						loc = loc + 4
					Next
					partArray(Parts) = numpts
					Dim pclen(Parts - 1) As Int32
					For i = Parts - 1 To 0 Step -1
						' The extra -1 drops each part's closing vertex, so starts 0 and 5 with 11
						' points keep 4 and 5 points.
						pclen(i) = partArray(i + 1) - partArray(i) - 1
						If (pclen(i) < 0 OrElse partArray(i) < 0) Then
							Throw New Exception("Malformed map object in row " & CStr(row))
						End If
					Next

					Dim j As Int32
					For j = 0 To Parts - 1
						mpOut.Parts.Part(j) = New MapPoints
						mpOut.Parts.Part(j).Points = New MapPoint(pclen(j) - 1) {}

						For i = 0 To (pclen(j) - 1)
							Dim x As Double
							Dim y As Double

							x = BitConverter.ToDouble(shape, loc)
							loc = loc + 8
							y = BitConverter.ToDouble(shape, loc)
							loc = loc + 8

							mpOut.Parts.Part(j).Points(i) = New MapPoint(x, y, "")
						Next
						' skip around the last point, a close poly is a copy of the first value.
						loc = loc + 8
						' Steps over the skipped closing vertex's 16 bytes so the next part starts
						' at the right place.
						loc = loc + 8
					Next
					MapObjects(row)=mpOut
				Case 8 ' multipoint
					' just like the polygon and line, except that we don't encode the part start and number of elements.

					Dim loc As Int32

					loc = (index( 2 * row) - 50) * 2
					loc = loc + 12 ' skip over the 8 byte header and the 4 byte shape type

					loc = loc + 32 ' skip over the bbox

					' The point count sits at +44, after the bbox. Points are then read straight
					' from the record start at +48, 16 bytes each, rather than through loc.
					Dim Points As Int32 = BitConverter.ToInt32(shape, loc)
					checkcounts(row, loc + 4, 0, Points)

					Dim mpOut As New MapPoints
					mpOut.Points = New MapPoint(Points - 1) {}

					Dim i As Int32
					For i = 0 To Points - 1

						Dim x As Double
						Dim y As Double

						x = BitConverter.ToDouble(shape, ((index( 2 * row) - 50) * 2) + 48 + (16 * i))
						y = BitConverter.ToDouble(shape, ((index( 2 * row) - 50) * 2) + 48 + (16 * i) + 8)

						mpOut.Points(i) = New MapPoint(x, y, "")
					Next
					MapObjects(row)=mpOut
				Case Else
					Throw New Exception("Unknown map object type in row " & CStr(row))
			End Select
		End If
		Return MapObjects(row)
	End Function

	''' <summary>
	''' Scans rows after prevshapeindex, skips those whose extent misses box and those the engine
	''' rejects, and returns the first remaining row or -1. Pass -1 to include row 0.
	''' </summary>
	Public Function getnextshape(byval prevshapeindex as integer, Optional ByVal box As MapRect = Nothing, Optional byref IE as interp_engine = Nothing ) As Int32
		Dim i As int32
		For i = prevshapeindex + 1 To rows() - 1
			If (box Is Nothing) Then
				' skip
			ElseIf (Not box.intersect(extent(i))) Then
				Continue For
			End If

			If (Not IE Is Nothing) Then
				If (Not IE.eval(Me, i)) Then
					Continue For
				End If
			End If

			Return i
		Next
		Return -1
	End Function

	''' <summary>
	''' Chains getnextshape from -1, growing the result by one slot per match; it returns an empty
	''' array when nothing qualifies.
	''' </summary>
	Function getshapes(Optional ByVal box As MapRect = Nothing, Optional Byref ie As interp_engine = Nothing ) As Int32()
		Dim masterlist(-1) As Int32
		Dim shapeno As Int32 = -1
		Dim newshape As Int32
		Do
			newshape = getnextshape(shapeno, box, ie)
			If (newshape = -1) Then Exit Do
			ReDim preserve masterlist(masterlist.length)
			masterlist(masterlist.length - 1) = newshape
			shapeno=newshape
		Loop
		Return masterlist
	End Function

End Class
End Namespace
