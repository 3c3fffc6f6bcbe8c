Imports System.IO
Imports System.IO.Compression

' Inflates the deflate-compressed replies of the application server
' (Content-Encoding: deflate), raw or with a zlib header.
Namespace decompression

    ' A read-only, forward-only Stream over the inflated bytes of a compressed Stream.
    Public Class decompression_stream
        Inherits Stream

        ''' <summary>
        ''' Every Read and readupto call takes bytes from this one inflater, so mixing the two
        ''' carries on through a single inflated sequence.
        ''' </summary>
        Private m_Inflater As DeflateStream

        ''' <summary>
        ''' The compressed stream must be seekable and hold at least two bytes, because two are read
        ''' here and may be stepped back over.
        ''' </summary>
        Public Sub New(ByVal compressed As Stream)
            Dim b1 As Integer = compressed.ReadByte()
            Dim b2 As Integer = compressed.ReadByte()
            ' A zlib header is 0x78 and a second byte that makes the pair a multiple of 31.
            If Not (b1 = &H78 AndAlso ((b1 * 256 + b2) Mod 31) = 0) Then
                ' Without a zlib header the two bytes are the start of the raw deflate data, so
                ' the position moves back to include them. With a header they stay consumed and
                ' inflating starts just after it.
                compressed.Seek(-2, SeekOrigin.Current)
            End If
            ' Passing True leaves the compressed stream open when the inflater closes, so the
            ' caller still owns it.
            m_Inflater = New DeflateStream(compressed, CompressionMode.Decompress, True)
        End Sub

        ' Up to n inflated bytes; fewer only at the end of the data.
        Public Function readupto(ByVal n As Integer) As Byte()
            ' The loop is needed because one Read may return fewer bytes than asked before the
            ' data ends. For example, n 10 with 4 bytes left gives reads of 4 then 0, and the
            ' array is cut to 4 bytes. An n of 0 gives an empty array.
            Dim buffer(n - 1) As Byte
            Dim total As Integer = 0
            Do While total < n
                Dim got As Integer = m_Inflater.Read(buffer, total, n - total)
                If got = 0 Then Exit Do
                total += got
            Loop
            ReDim Preserve buffer(total - 1)
            Return buffer
        End Function

        ''' <summary>
        ''' This returns 0 once the inflated data is used up, which is how readupto and CopyTo find
        ''' the end.
        ''' </summary>
        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Return m_Inflater.Read(buffer, offset, count)
        End Function

        Public Overrides Sub Close()
            m_Inflater.Close()
            MyBase.Close()
        End Sub

        ''' <summary>
        ''' Length and position aren't known until the data has been inflated, so those members and
        ''' Seek throw.
        ''' </summary>
        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Length() As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position() As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub
    End Class

    ' Inflates a whole compressed buffer at once.
    Public Class decompression_engine
        ''' <summary>
        ''' The caller's array is kept itself, not copied, so later changes to it show in the next
        ''' readtoend.
        ''' </summary>
        Private m_Compressed() As Byte

        Public Sub New(ByVal compressed() As Byte)
            m_Compressed = compressed
        End Sub

        ''' <summary>
        ''' The MemoryStream is seekable, as the constructor requires. Each call inflates the stored
        ''' bytes again from the start.
        ''' </summary>
        Public Function readtoend() As Byte()
            Dim output As New MemoryStream()
            Dim input As New decompression_stream(New MemoryStream(m_Compressed))
            input.CopyTo(output)
            input.Close()
            Return output.ToArray()
        End Function
    End Class

End Namespace
