''' <summary>
''' Groups stateless shared helpers. Two routines draw a bitmap scaled and rotated about its centre
''' through a three-point GDI+ destination parallelogram. One parser strips compass directions and a
''' trailing street-type word from an address. Small converters handle truthy strings, DataRow
''' fields, digits, word wrapping, weekday names, times, phone numbers, datasets and integer lists.
''' No method calls another, so each can be changed on its own. The time pair and the phone pair are
''' rough inverses of each other.
''' </summary>
Public Class HelperFunc
    ''' <summary>
    ''' Works on a copy of picsource, scaled by xzoom/yzoom and rotated by angle degrees about its
    ''' centre, and draws it into a bitmap just big enough for the rotated shape. The copy is
    ''' disposed here; the caller owns picsource and the returned image.
    ''' </summary>
    Public Shared Function RotateImage(ByRef picsource As Image,
    ByVal angle As Double, ByVal xzoom As Double, ByVal yzoom As Double,
    ByVal xoffset As Int32, ByVal yoffset As Int32,
    ByVal nMapWidth As Integer, ByVal nMapHeight As Integer) As Image

        'create a source bitmap
        Dim b1 As New Bitmap(picsource)

        Dim picrotated As Bitmap
        Dim x_zoomed, y_zoomed, cosine, sine As Single
        Dim backgraphics As Graphics
        Dim yoff, xoff As Int32
        Dim width_zoomed, height_zoomed As Single

        'this will be a rectangle that
        'we'll fill with b1, rotated, scaled, skewed, etc.
        Dim parallelogram(3) As Point

        'get the sin and cos of the angle
        Dim rangle As Single

        'calculate the upper-left, upper-right, and lower-left
        'corners of the parallelogram in rectangle dimensions
        width_zoomed = CType(b1.Width * xzoom, Single)
        height_zoomed = CType(b1.Height * yzoom, Single)
        ' New Point takes Integers, so the zoomed Single sizes are rounded here, with halves going
        ' to the nearest even number.
        parallelogram(0) = New Point(0, 0)
        parallelogram(1) = New Point(width_zoomed, 0)
        parallelogram(2) = New Point(0, height_zoomed)
        parallelogram(3) = New Point(width_zoomed, height_zoomed)

        'center the "parallelogram" on the origin
        x_zoomed = width_zoomed / 2
        y_zoomed = height_zoomed / 2
        Dim i As Integer
        For i = 0 To 3
            ' Shifting by half the size makes the rotation below turn the image about its centre
            ' rather than its upper-left corner.
            parallelogram(i).X = CType(parallelogram(i).X - x_zoomed, Int32)
            parallelogram(i).Y = CType(parallelogram(i).Y - y_zoomed, Int32)
        Next i

        'convert the angle to radians
        rangle = CType(CType(angle, Single) * Math.PI / 180, Single)
        sine = CType(Math.Sin(rangle), Single)
        cosine = CType(Math.Cos(rangle), Single)

        'rotate
        Dim temp_x, temp_y As Single
        Dim j As Integer
        For j = 0 To 3
            temp_x = parallelogram(j).X
            temp_y = parallelogram(j).Y
            ' x' = x cos - y sin, y' = y cos + x sin. For a 100x50 image at zoom 1 and 90 degrees,
            ' the centred corners (-50,-25), (50,-25), (-50,25) and (50,25) become about (25,-50),
            ' (25,50), (-25,-50) and (-25,50).
            parallelogram(j).X = CType(temp_x * cosine - temp_y *
            sine, Int32)
            parallelogram(j).Y = CType(temp_y * cosine + temp_x *
            sine, Int32)
        Next j

        'translate so X >= 0 and Y >= 0 for all corners
        Dim xmin, ymin As Single
        ' In the 90 degree example xmin = -25 and ymin = -50, and the shift below moves the
        ' corners to (50,0), (50,100), (0,0) and (0,100).
        xmin = parallelogram(0).X
        ymin = parallelogram(0).Y
        Dim k As Integer
        For k = 1 To 3
            If xmin > parallelogram(k).X Then xmin = parallelogram(k).X
            If ymin > parallelogram(k).Y Then ymin = parallelogram(k).Y
        Next k
        Dim l As Integer
        For l = 0 To 3
            parallelogram(l).X = CType(parallelogram(l).X - xmin, Int32)
            parallelogram(l).Y = CType(parallelogram(l).Y - ymin, Int32)
        Next l

        'create the output bitmap and its Graphics object
        'make it just large enough to include the entire parallelogram
        picrotated = New Bitmap(CType(-2 * xmin, Int32), CType(-2 *
        ymin, Int32))
        ' The corners were rotated about the origin, so they are symmetric and -2 * xmin by -2 *
        ' ymin is the full bounding size (50 x 100 in the example). Keeping three points leaves
        ' upper-left, upper-right and lower-left, the form DrawImage takes for a parallelogram;
        ' the fourth corner is implied.
        ReDim Preserve parallelogram(2)

        'now offset it to center it on the screen
        xoff = CType(nMapWidth / 2 - picrotated.Width / 2, Int32)
        yoff = CType(nMapHeight / 2 - picrotated.Height / 2, Int32)

        'add the user-requested offset
        xoff += xoffset
        yoff += yoffset

        'adjust the parallelogram coordinates to center it
        parallelogram(0) = New Point(parallelogram(0).X + xoff,
        parallelogram(0).Y + yoff)
        parallelogram(1) = New Point(parallelogram(1).X + xoff,
        parallelogram(1).Y + yoff)
        parallelogram(2) = New Point(parallelogram(2).X + xoff,
        parallelogram(2).Y + yoff)

        'Draw the result onto the output bitmap
        backgraphics = Graphics.FromImage(picrotated)
        ' DrawImage maps the whole source onto the three points, doing the scale and rotation in
        ' one call.
        backgraphics.DrawImage(b1, parallelogram)
        backgraphics.Dispose()
        b1.Dispose()

        Return picrotated

    End Function

    ''' <summary>
    ''' Lower-cases and trims the text, removes a leading and a trailing compass direction, then
    ''' drops a final street-type word. For example, "N Main St" splits into n, main, st; the n
    ''' goes, leaving main, st, and st is in the type list, so the result is "main". Splitting is on
    ''' single spaces.
    ''' </summary>
    Public Shared Function StreetRoot(ByVal data As String) As String
        ' e or w
        ' NW, SW, NE, SE
        data = data.Trim.ToLower
        Dim SZ() As String = data.Split(" "c)

        ' no space ?
        If SZ.Length < 2 Then
            Return Join(SZ).Trim
        End If

        ' is direction at beginning ?
        Dim bDir1 As Boolean = False
        ' Needs three or more words so that two remain after the direction goes. The direction is
        ' blanked, then joined with Join's default space separator and trimmed, which drops it.
        ' Re-splitting rebuilds the array without the empty entry.
        If (SZ.Length > 2 AndAlso (SZ(0) = "e" Or
            SZ(0) = "w" Or
            SZ(0) = "n" Or
            SZ(0) = "s" Or
            SZ(0) = "ne" Or
            SZ(0) = "se" Or
            SZ(0) = "nw" Or
            SZ(0) = "sw")
            ) Then

            SZ(0) = ""
            data = Join(SZ).Trim
            SZ = data.Split(" "c)
            bDir1 = True
        End If

        ' is direction at end ?
        Dim bDir2 As Boolean = False
        Dim lo As Integer = SZ.Length - 1
        ' Tested on the array already stripped of any leading direction, so "main st nw" becomes
        ' "main st".
        If (SZ.Length > 2 AndAlso (SZ(lo) = "e" Or
            SZ(lo) = "w" Or
            SZ(lo) = "n" Or
            SZ(lo) = "s" Or
            SZ(lo) = "ne" Or
            SZ(lo) = "se" Or
            SZ(lo) = "nw" Or
            SZ(lo) = "sw")
            ) Then

            SZ(lo) = ""
            data = Join(SZ).Trim
            SZ = data.Split(" "c)
            bDir2 = True
        End If

        ' is direction given instead of actual street name ?
        lo = SZ.Length - 1
        ' With exactly two words, a leading direction before a word starting with a digit is
        ' removed, so "w 42nd" gives "42nd". This is skipped when a leading direction was already
        ' removed.
        If bDir1 = False And SZ.Length = 2 And IsNumeric(SZ(lo).Substring(0, 1)) And
            (SZ(0) = "e" Or
            SZ(0) = "w" Or
            SZ(0) = "n" Or
            SZ(0) = "s" Or
            SZ(0) = "ne" Or
            SZ(0) = "se" Or
            SZ(0) = "nw" Or
            SZ(0) = "sw") Then

            SZ(0) = ""
            data = Join(SZ).Trim
            SZ = data.Split(" "c)
        End If

        ' handle incorrect direction case
        lo = SZ.Length - 1
        ' Mirror case for a direction after a numbered word, so "42nd w" also gives "42nd".
        If bDir2 = False And SZ.Length = 2 And IsNumeric(SZ(0).Substring(0, 1)) And
            (SZ(lo) = "e" Or
            SZ(lo) = "w" Or
            SZ(lo) = "n" Or
            SZ(lo) = "s" Or
            SZ(lo) = "ne" Or
            SZ(lo) = "se" Or
            SZ(lo) = "nw" Or
            SZ(lo) = "sw") Then

            SZ(lo) = ""
            data = Join(SZ).Trim
            SZ = data.Split(" "c)
        End If

        ' The type list is wrapped in commas and searched for ",word,", so only a whole entry
        ' matches; "ree" cannot match inside "street". Only the last word is tested, and only when
        ' two or more remain, so a one-word name such as "park" is kept.
        lo = SZ.Length - 1

        ' handle street type
        If SZ.Length >= 2 AndAlso (",allee,alley,ally,aly,anex,annex,annx,anx,arc,arcade,av,ave,aven,avenida," &
    "avenu,avenue,avn,avnue,bayoo,bayou,bch,beach,bend,bg,bgs,blf,blfs,bluf,bluff," &
    "bluffs,blvd,bnd,bot,bottm,bottom,boul,boulevard,boulv,br,branch,brdge,brg,bridge," &
    "brk,brks,brnch,brook,brooks,btm,burg,burgs,byp,bypa,bypas,bypass,byps,byu," &
    "calle,cam,caminito,camino,camp,canyn,canyon,cape,causeway,causway,cen," &
    "cent,center,centers,centr,centre,cer,cerrada,cir,circ,circl,circle,circles,circulo," &
    "cirs,ck,clb,clf,clfs,cliff,cliffs,cll,club,cmn,cmp,cmt,cnter,cntr,cnyn," &
    "common,cor,corner,corners,cors,course,court,courts,cove,coves,cp,cpe,cr,crcl," &
    "crcle,crecent,creek,cres,crescent,cresent,crest,crk,crossing,crossroad,crscnt," &
    "crse,crsent,crsnt,crssing,crssng,crst,crt,cswy,ct,ctr,ctrs,cts,curv,curve,cv," &
    "cvs,cyn,dale,dam,div,divide,dl,dm,dr,driv,drive,drives,drs,drv,dv,dvd,ent,entrada," &
    "est,estate,estates,ests,exp,expr,express,expressway,expw,expy,ext,extension," &
    "extensions,extn,extnsn,exts,fall,falls,ferry,field,fields,flat,flats,fld,flds,fls," &
    "flt,flts,ford,fords,forest,forests,forg,forge,forges,fork,forks,fort,frd,frds," &
    "freeway,freewy,frg,frgs,frk,frks,frry,frst,frt,frway,frwy,fry,ft,fwy,garden,gardens," &
    "gardn,gateway,gatewy,gatway,gdn,gdns,glen,glens,gln,glns,grden,grdn,grdns,green," &
    "greens,grn,grns,grov,grove,groves,grv,grvs,gtway,gtwy,harb,harbor,harbors,harbr," &
    "haven,havn,hbr,hbrs,height,heights,hgts,highway,highwy,hill,hills,hiway,hiwy,hl," &
    "hllw,hls,hollow,hollows,holw,holws,hrbor,ht,hts,hvn,hway,hwy,inlet,inlt,is," &
    "island,islands,isle,isles,islnd,islnds,iss,jct,jction,jctn,jctns,jcts,junction," &
    "junctions,junctn,juncton,key,keys,knl,knls,knol,knoll,knolls,ky,kys,la,lake,lakes," &
    "land,landing,lane,lanes,lck,lcks,ldg,ldge,lf,lgt,lgts,light,lights,lk,lks,ln,lndg," &
    "lndng,loaf,lock,locks,lodg,lodge,loop,loops,mall,manor,manors,mdw,mdws,meadow," &
    "meadows,medows,mews,mill,mills,mission,missn,ml,mls,mnr,mnrs,mnt,mntain,mntn,mntns," &
    "motorway,mount,mountain,mountains,mountin,msn,mssn,mt,mtin,mtn,mtns,mtwy,nck,neck," &
    "opas,orch,orchard,orchrd,oval,overpass,ovl,park,parks,parkway,parkways,parkwy,paseo," &
    "pass,passage,path,paths,pike,pikes,pine,pines,pk,pkway,pkwy,pkwys,pky,pl,pla," &
    "place,placita,plain,plaines,plains,plaza,pln,plns,plz,plza,pne,pnes,point,points," &
    "port,ports,pr,prairie,prarie,prk,prr,prt,prts,psge,pso,pt,pts,rad,radial,radiel," &
    "radl,ramp,ranch,ranches,rancho,rapid,rapids,rch,rd,rdg,rdge,rdgs,rds,rest,ridge," &
    "ridges,riv,river,rivr,rnch,rnchs,road,roads,route,row,rpd,rpds,rst,rte,rue,run," &
    "rvr,shl,shls,shoal,shoals,shoar,shoars,shore,shores,shr,shrs,skwy,skyway,smt,spg," &
    "spgs,spng,spngs,spring,springs,sprng,sprngs,spur,spurs,sq,sqr,sqre,sqrs,sqs,squ," &
    "square,squares,st,sta,station,statn,stn,str,stra,strav,strave,straven,stravenue," &
    "stravn,stream,street,streets,streme,strm,strt,strvn,strvnue,sts,sumit,sumitt,summit," &
    "ter,terr,terrace,throughway,tpk,tpke,tr,trace,traces,track,tracks,trafficway,trail," &
    "trails,trak,trce,trfy,trk,trks,trl,trls,trnpk,trpk,trwy,tunel,tunl,tunls,tunnel,tunnels," &
    "tunnl,turnpike,turnpk,un,underpass,union,unions,uns,upas,valley,valleys,vally,vdct," &
    "ver,vereda,via,viadct,viaduct,view,views,vill,villag,village,villages,ville,villg," &
    "villiage,vis,vist,vista,vl,vlg,vlgs,vlly,vly,vlys,vst,vsta,vw,vws,walk,walks,wall," &
    "way,ways,well,wells,wl,wls,wy,xing,xrd,").IndexOf("," & SZ(lo) & ",") <> -1 Then
            ' The trimmed Join below drops the blanked word and its trailing space.
            SZ(lo) = ""
        End If

        Return Join(SZ).Trim
    End Function

    ''' <summary>
    ''' After trimming, only 1, yes, y, true, t, on and ok, in any case, give True; anything else,
    ''' including an empty string, gives False.
    ''' </summary>
    Public Shared Function StringIsTrue(ByVal sz As String) As Boolean
        sz = sz.Trim
        If String.Compare("1", sz, True) = 0 Then Return True
        If String.Compare("Yes", sz, True) = 0 Then Return True
        If String.Compare("Y", sz, True) = 0 Then Return True
        If String.Compare("True", sz, True) = 0 Then Return True
        If String.Compare("T", sz, True) = 0 Then Return True
        If String.Compare("ON", sz, True) = 0 Then Return True
        If String.Compare("OK", sz, True) = 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' A database null comes back as String.Empty, so callers never see DBNull.
    ''' </summary>
    Public Shared Function GetString(ByRef DR As DataRow, ByVal szField As String) As String
        Dim szResult As String = String.Empty
        If IsDBNull(DR(szField)) = False Then szResult = CType(DR(szField), String)
        Return szResult
    End Function

    ''' <summary>
    ''' Keeps, in order, every character Char.IsNumber accepts, so "(555) 123-4567" gives
    ''' "5551234567". IsNumber also accepts non-ASCII numeric characters.
    ''' </summary>
    Public Shared Function GetStringNumericPortion(ByVal szData As String) As String
        Dim c As Char
        Dim enumerator As System.CharEnumerator

        If (szData.Length = 0) Then Return String.Empty
        Dim sb As New System.Text.StringBuilder(szData.Length)
        enumerator = szData.GetEnumerator
        While (enumerator.MoveNext)
            c = enumerator.Current
            If (System.Char.IsNumber(c)) Then sb.Append(c)
        End While

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Breaks lines at the last whitespace within nWidth characters, or inside a word when the line
    ''' has none. Widths under 10 return Nothing. At width 10, "hello world again" becomes hello,
    ''' world and again on separate lines, and "abcdefghijkl" becomes abcdefghij and kl.
    ''' </summary>
    Public Shared Function WordWrap(ByVal nWidth As Int32, ByVal szText As String) As String
        Dim bIsSpc, bIsCR As Boolean
        Dim nCount, nLoop, nLastCr, nLastSpc As Int32

        If nWidth < 10 Then Return Nothing
        Dim SB As New System.Text.StringBuilder(szText.Length)
        SB.Append(szText)
        ' Turning CRLF into one CR makes every existing break a single character for the counting
        ' below. Tabs become four spaces so they count toward the width.
        SB.Replace(vbCrLf, vbCr)
        SB.Replace(vbTab, "    ")

        nCount = 0
        nLastCr = 0
        nLastSpc = 0

        ' nCount is the length of the current line, nLastCr the index of the latest break and
        ' nLastSpc the index of the latest whitespace. A CR is itself whitespace, so the two
        ' indexes stay equal until a space appears after a break.
        nLoop = 0
        Do While nLoop < SB.Length
            bIsSpc = System.Char.IsWhiteSpace(SB.Chars(nLoop))
            bIsCR = SB.Chars(nLoop) = vbCr

            If nCount < nWidth Then
                If bIsSpc = True Then
                    nLastSpc = nLoop
                End If
                If bIsCR = True Then
                    nLastCr = nLoop
                    nCount = 0
                Else
                    nCount = nCount + 1
                End If
            Else
                If bIsCR = True Then
                    nLastSpc = nLoop
                    nLastCr = nLoop
                    nCount = 0
                Else
                    ' No whitespace since the last break, so a CR is inserted before the current
                    ' character. nLoop then steps past the inserted CR, and the current character
                    ' begins the new line.
                    If (nLastSpc = nLastCr) Then
                        SB.Insert(nLoop, vbCr)
                        nLastSpc = nLoop
                        nLastCr = nLoop
                        nCount = 0
                    Else
                        ' The last space becomes the break, and the characters from it through the
                        ' current one count as already on the new line.
                        SB.Chars(nLastSpc) = Chr(13)
                        nLastCr = nLastSpc
                        nCount = CType((nLoop - nLastCr), Integer)
                    End If
                End If
            End If
            nLoop = nLoop + 1
        Loop

        ' Also turns any lone CR from the input into CRLF.
        SB.Replace(vbCr, vbCrLf)
        Return SB.ToString
    End Function

    ''' <summary>
    ''' Uses 0 for Sunday through 6 for Saturday, the same order as DayOfWeek. 7 means a holiday,
    ''' and any other value gives Unknown.
    ''' </summary>
    Public Shared Function GET_DAY_OF_WEEK_DESCRIPTION(ByVal nDayOfWeek As Integer) As String
        Select Case nDayOfWeek
            Case 0
                Return "Sunday"
            Case 1
                Return "Monday"
            Case 2
                Return "Tuesday"
            Case 3
                Return "Wednesday"
            Case 4
                Return "Thursday"
            Case 5
                Return "Friday"
            Case 6
                Return "Saturday"
            Case 7 ' holiday
                Return "Holiday"
        End Select
        Return "Unknown"
    End Function

    ''' <summary>
    ''' Integer division splits the count into hours, minutes and seconds: 45296 gives 12:34:56 PM
    ''' and 50400 gives 02:00 PM. Only hours above 12 are reduced, so noon stays 12 and the midnight
    ''' hour shows as 00 AM.
    ''' </summary>
    Public Shared Function GET_TIME_FROM_SECONDS(ByVal nSecPastMidnight As Integer, ByVal bIncludeSeconds As Boolean) As String
        Dim nHours, nMinutes, nSeconds As Integer
        Dim szAMPM As String

        nHours = CType(nSecPastMidnight \ 3600, Integer)
        nMinutes = CType(nSecPastMidnight - nHours * 3600, Integer) \ 60
        nSeconds = nSecPastMidnight - nHours * 3600 - nMinutes * 60

        szAMPM = "AM"

        If nHours >= 12 Then
            szAMPM = "PM"
        End If
        If nHours > 12 Then
            nHours = nHours - 12
        End If

        If bIncludeSeconds = True Then
            Return String.Format("{0:00}:{1:00}:{2:00} {3}", nHours, nMinutes, nSeconds, szAMPM)
        End If
        Return String.Format("{0:00}:{1:00} {2}", nHours, nMinutes, szAMPM)
    End Function

    ''' <summary>
    ''' CDate parses with the current culture, and only the time of day is kept, so "1:30 PM" gives
    ''' 48600. On a parse failure it returns False and leaves nSecondsPastMidnight unchanged.
    ''' </summary>
    Public Shared Function GET_SECONDS_FROM_TIME(ByVal szTime As String, ByRef nSecondsPastMidnight As Integer) As Boolean
        Dim dtTime As System.DateTime

        Try
            dtTime = CDate(szTime)
            nSecondsPastMidnight = (CType(Hour(dtTime), Integer) * 3600) + (CType(Minute(dtTime), Integer) * 60) + CType(Second(dtTime), Integer)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only 7 or 10 characters get hyphens, as 555-1234 or 555-123-4567; any other length,
    ''' including already formatted text, comes back unchanged.
    ''' </summary>
    Public Shared Function FormatPhone(ByVal Phone As String) As String
        Select Case Phone.Length
            Case 7
                Return Phone.Substring(0, 3) & "-" & Phone.Substring(3)
            Case 10
                Return Phone.Substring(0, 3) & "-" & Phone.Substring(3, 3) & "-" & Phone.Substring(6)
        End Select
        Return Phone
    End Function

    ''' <summary>
    ''' Removes hyphens only; spaces inside the text or parentheses stay.
    ''' </summary>
    Public Shared Function UnformatPhone(ByVal Phone As String) As String
        Return Phone.Trim.Replace("-", "")
    End Function

    ''' <summary>
    ''' True when the set exists and has at least one table, even if that table has no rows.
    ''' </summary>
    Public Shared Function IsValidDataSet(ByRef DS As DataSet) As Boolean
        If DS Is Nothing Then Return False
        If DS.Tables.Count = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The For Each converts each element to Integer, and commas go only between values, so {3, 7,
    ''' 9} gives "3,7,9" and an empty list gives an empty string.
    ''' </summary>
    Public Shared Function BuildCommaSeparatedStringFromArrayList(ByRef ARR_INT As ArrayList) As String
        Dim nValue As Integer
        Dim SB As New System.Text.StringBuilder(512)

        For Each nValue In ARR_INT
            If SB.Length > 0 Then SB.Append(",")
            SB.Append(nValue.ToString)
        Next

        Return SB.ToString
    End Function

    ''' <summary>
    ''' Uses the same corner geometry as RotateImage, but draws straight from picsource without
    ''' copying or disposing it, and centres on the source's own size. The half sizes and xmin/ymin
    ''' are rounded before subtracting here, so a width of 101 puts the right corner at 51 rather
    ''' than RotateImage's 50.
    ''' </summary>
    Public Shared Function RotateBitMap(ByRef picsource As Bitmap, ByVal angle As Double, ByVal xzoom As Double, ByVal yzoom As Double, ByVal xoffset As Integer, ByVal yoffset As Integer) As System.Drawing.Bitmap
        Dim b1 As Bitmap = picsource
        Dim picrotated As Bitmap
        Dim x_zoomed, y_zoomed, cosine, sine As Single
        Dim yoff, xoff As Integer
        Dim width_zoomed, height_zoomed As Single
        Dim backgraphics As Graphics

        'this will be a rectangle that we'll fill with b1, rotated, scaled, skewed, etc.
        Dim parallelogram(3) As Point

        'get the sin and cos of the angle
        Dim rangle As Single

        'calculate the upper-left, upper-right, and lower-left corners of the parallelogram in rectangle dimensions
        width_zoomed = CType((b1.Width * xzoom), Single)
        height_zoomed = CType((b1.Height * yzoom), Single)
        parallelogram(0) = New Point(0, 0)
        parallelogram(1) = New Point(width_zoomed, 0)
        parallelogram(2) = New Point(0, height_zoomed)
        parallelogram(3) = New Point(width_zoomed, height_zoomed)

        'center the parallelogram on the origin
        x_zoomed = width_zoomed / 2
        y_zoomed = height_zoomed / 2
        Dim i As Integer
        'loop through the points
        For i = 0 To 3
            parallelogram(i).X = parallelogram(i).X - CType(x_zoomed, Integer)
            parallelogram(i).Y = parallelogram(i).Y - CType(y_zoomed, Integer)
        Next i

        'convert the angle to radians
        rangle = CType(((CType(angle, Single) * Math.PI) / 180), Single)
        sine = CType(Math.Sin(rangle), Single)
        cosine = CType(Math.Cos(rangle), Single)

        'rotate
        Dim temp_x, temp_y As Single
        Dim j As Integer
        For j = 0 To 3
            'loop through the points
            temp_x = parallelogram(j).X
            temp_y = parallelogram(j).Y
            parallelogram(j).X = CType(((temp_x * cosine) - (temp_y * sine)), Integer)
            parallelogram(j).Y = CType(((temp_y * cosine) + (temp_x * sine)), Integer)
        Next j

        'translate so X >= 0 and Y >= 0 for all corners
        Dim xmin, ymin As Single
        xmin = parallelogram(0).X
        ymin = parallelogram(0).Y
        Dim k As Integer
        For k = 1 To 3
            If (xmin > parallelogram(k).X) Then
                xmin = parallelogram(k).X
            End If
            If (ymin > parallelogram(k).Y) Then
                ymin = parallelogram(k).Y
            End If
        Next k   'loop through the points
        Dim l As Integer
        For l = 0 To 3
            parallelogram(l).X = parallelogram(l).X - CType(xmin, Integer)
            parallelogram(l).Y = parallelogram(l).Y - CType(ymin, Integer)
        Next l  'loop through the points

        'create the output bitmap and its Graphics object - make it just large enough to include the entire parallelogram
        picrotated = New Bitmap(CType((-2 * xmin), Integer), CType((-2 * ymin), Integer))

        'keep only the three corners used for drawing
        ReDim Preserve parallelogram(2)

        'now offset it to center it on the source image
        xoff = CType((b1.Width / 2) - (picrotated.Width / 2), Integer)
        yoff = CType((b1.Height / 2) - (picrotated.Height / 2), Integer)

        'add the user-requested offset
        xoff = xoff + xoffset
        yoff = yoff + yoffset

        'adjust the parallelogram coordinates to center it
        parallelogram(0) = New Point((parallelogram(0).X + xoff), (parallelogram(0).Y + yoff))
        parallelogram(1) = New Point((parallelogram(1).X + xoff), (parallelogram(1).Y + yoff))
        parallelogram(2) = New Point((parallelogram(2).X + xoff), (parallelogram(2).Y + yoff))

        'Draw the result onto the output bitmap
        backgraphics = Graphics.FromImage(picrotated)
        backgraphics.DrawImage(b1, parallelogram)
        backgraphics.Dispose()

        Return picrotated
    End Function

End Class
