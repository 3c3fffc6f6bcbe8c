Public Class Crypto
    Public Shared Function Password(ByVal sz As Integer) As String
        ' generates a random password from a string of displayable characters
        ' (7-bit ASCII character set).
        ' sz is the length of the password, minimum 1 and maximum 80.

        'check the requested length. Exit if it's inappropriate:

        If sz < 1 Or sz > 80 Then Password = "ERR - Invalid size requested!" : Exit Function

        Dim c, t As String
        Dim rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Dim buf(3) As Byte

        ' initialize t and seed string c:

        t = "" : c = _
" !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~"

        ' loop Until t is sz characters long...

        Do While t.Length < sz
            ' append a random character from c to t:
            rng.GetBytes(buf)
            t = t + c.Substring(CInt(BitConverter.ToUInt32(buf, 0) Mod CUInt(c.Length)), 1)
        Loop
        rng.Dispose()

        ' return randomized password:

        Password = t

    End Function

    Public Shared Function f(ByVal Key As String, ByVal Encrypt As Boolean, _
                        ByVal Data As String, _
                        Optional ByVal Simple As Boolean = False) As String
        ' OUTPUTS Data ENCRYPTED/DECRYPTED USING A SIMPLE "SPINNING WHEEL" CIPHER
        ' String Key USED AS PASSWORD/KEY TO ENCRYPT AND DECRYPT String Data
        ' ENCRYPTS IF Boolean Encrypt IS TRUE, DECRYPTS IF IT IS FALSE
        ' EXAMPLE: f("password",True,"My secret message") 
        '           - This would encrypt the phrase "My secret message" using the 
        '             word "password" as the cipher key

        ' IF (Simple = False)
        ' the cipher string is rotated after each character that is
        ' encrypted or decrypted.

        If (Data = "") Or (Key = "") Then
            f = "" ' No string empty or length
            Exit Function
        End If
        Dim strTmp As String, strCrypto As String
        Dim intPos As Integer, strPos As Integer
        Dim ctr As Integer
        For ctr = 1 To Len(Key)
            strTmp = Mid(Key, ctr, 1)
            If InStr(strCrypto, strTmp) = 0 Then strCrypto = strCrypto & strTmp
        Next ctr
        Dim strPositions As String = _
" !""#$%&'()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~"
        If Simple Then strPositions = StrReverse(strPositions) ' LOWER STRING
        For ctr = 1 To Len(strPositions)
            strTmp = Mid(strPositions, ctr, 1)
            If InStr(Key, strTmp) = 0 Then strCrypto = strCrypto & strTmp
        Next ctr
        If Not Simple Then strPositions = StrReverse(strPositions)
        For ctr = 1 To Len(Data)
            strTmp = Mid(Data, ctr, 1)
            If Encrypt = True Then
                intPos = InStr(strPositions, strTmp)
            Else
                intPos = InStr(strCrypto, strTmp)
            End If
            If intPos > 0 Then
                If Encrypt = True Then
                    f = f & Mid(strCrypto, intPos, 1)
                    strPos = InStr(strPositions, Right(f, 1))
                Else
                    f = f & Mid(strPositions, intPos, 1)
                    strPos = InStr(strPositions, strTmp)
                End If
                If Not Simple Then
                    strPos = ((strPos + ctr) Mod Len(strPositions)) + 1
                    strPositions = Mid(strPositions, strPos) & _
        Left(strPositions, strPos - 1)
                End If
            Else
                f = f & strTmp
            End If
        Next ctr
    End Function ' END f
    '-------------------------------------------------------------------
    Public Shared Function AscToHex(ByVal s As String) As String
        ' converts each character to its hex code
        Dim i As Integer
        For i = 0 To Len(s) - 1
            AscToHex = AscToHex & Format$(Asc(s.Substring(i, 1)), "x")
        Next
    End Function
    Public Shared Function HexToAsc(ByVal s As String) As String
        ' converts pairs of hex digits to characters
        Dim i As Integer
        For i = 0 To Len(s) - 1 Step 2
            HexToAsc = HexToAsc & Chr(Val("&H" & s.Substring(i, 2)))
        Next
    End Function
    Public Shared Function HexEncode(ByVal szText As String) As String
        ' convert specified text to hexadecimal values
        Dim oBuilder As New System.Text.StringBuilder()
        Dim chrCurrent As Char
        Dim strNibble As String
        For Each chrCurrent In szText
            ' convert the character to int and get hex
            strNibble = Hex(Convert.ToInt32(chrCurrent))
            ' if only single-digit, pad with zero
            If strNibble.Length = 1 Then oBuilder.Append("0")
            ' add output text to stringbuilder
            oBuilder.Append(strNibble)
        Next
        Return oBuilder.ToString
    End Function
    Public Shared Function HexDecode(ByVal szHex As String) As String
        ' converts text hex encoded to ASCII
        Dim nLoop As Integer, nBytes As Integer, nHex As Integer
        Dim oBuilder As New System.Text.StringBuilder()
        ' if string is uneven if hex is paired- exit
        If szHex.Length Mod 2 = 1 Then Return ""
        nBytes = szHex.Length / 2 ' 2 digits per char, get # chars
        For nLoop = 0 To nBytes - 1
            ' convert char to integer from hex and append
            nHex = Convert.ToInt32(szHex.Substring(nLoop * 2, 2), 16)
            oBuilder.Append(Convert.ToChar(nHex))
        Next
        Return oBuilder.ToString
    End Function
End Class
