' Normalizes a free-form street line into a prefix direction, a name, an abbreviated suffix and a
' post direction, using a comma-delimited table of FULL>ABBR pairs that each instance builds once.
' Both constructors fill that table first, because abbr searches it, and the one-argument
' constructor also parses its argument at once. abbr cleans the text and splits it into at most
' eight words, then looks each word up in the table. It then picks the parts by word count and by
' which words are directions or known table words. The results go into the five read-only
' properties and are also returned joined by "~".
Option Explicit On 

Public Class Abbr
    ''' <summary>
    ''' Holds the FULL&gt;ABBR pairs; abbr finds a word by searching for it wrapped in the pair
    ''' delimiters.
    ''' </summary>
    Private abbr_table As String
    ''' <summary>
    ''' Parts set at the end of abbr: pre and pst stay uppercase, nme and sfx are Proper-cased, and
    ''' ful joins them with spaces and trims the ends.
    ''' </summary>
    Private m_ful As String
    Private m_pre As String
    Private m_nme As String
    Private m_sfx As String
    Private m_pst As String
    Public ReadOnly Property ful() As String
        Get
            Return m_ful
        End Get
    End Property
    Public ReadOnly Property pre() As String
        Get
            Return m_pre
        End Get
    End Property
    Public ReadOnly Property nme() As String
        Get
            Return m_nme
        End Get
    End Property
    Public ReadOnly Property sfx() As String
        Get
            Return m_sfx
        End Get
    End Property
    Public ReadOnly Property pst() As String
        Get
            Return m_pst
        End Get
    End Property

    ''' <summary>
    ''' Parses p_street, stores the parts and returns "ful~pre~nme~sfx~pst". Empty or
    ''' all-punctuation input leaves every part empty and returns "~~~~". Example: "123 North Main
    ''' Street South" gives nme "123 North Main", sfx "St", pst "S" and ful "123 North Main St S".
    ''' </summary>
    Public Function abbr(ByVal p_street As String) As String

        Dim temp_str, sgl_str, pre, nme, sfx, pst As String
        Dim spc_ptr, end_ptr, typ_cnt As Integer
        Dim dir_str As Integer
        ' Parallel arrays indexed 1 to 8, with index 0 unused: typ_str holds each word as typed,
        ' ste_str its table abbreviation, sfx_str its full table word, and unk_flg is -1 when the
        ' word was found in the table and 0 otherwise.
        Dim sfx_str(8), typ_str(8), ste_str(8) As String
        Dim dir_flag(8) As String
        Dim x_cnt, y_cnt As Integer
        Dim unk_flg(8) As Integer
        ' A word counts as a direction when its abbreviation occurs anywhere in this string, so E,
        ' NW and SE match, and so do EAST and NORTHWEST through their table abbreviations.
        Dim dir_list As String = "E|W|N|S|NE|NW|SE|SW"
        ' Characters dropped from the input; after the cleanup loop this variable is reused as the
        ' search key for the table.
        Dim ignore1 As String = "~`!@#$%^*()_=+\|[]{};:,<.>?"""
        pre = ""
        nme = ""
        sfx = ""
        pst = ""
        temp_str = ""
        y_cnt = 0
        ' Copies the kept characters and collapses each run of spaces to one. y_cnt is -1 right
        ' after a space, so further spaces are skipped until a non-space resets it to 0. Example:
        ' "12,  Main   St." becomes "12 Main St".
        For x_cnt = 1 To Len(p_street)
            ' disregard all certain punctuation
            If InStr(ignore1, Mid(p_street, x_cnt, 1)) = 0 Then
                If y_cnt = -1 Then
                    If Mid(p_street, x_cnt, 1) <> " " Then
                        temp_str = temp_str & Mid(p_street, x_cnt, 1)
                        y_cnt = 0
                    End If
                Else
                    temp_str = temp_str & Mid(p_street, x_cnt, 1)
                    If Mid(p_street, x_cnt, 1) = " " Then y_cnt = -1
                End If
            End If
        Next

        ' trim leading spaces, convert to uppercase
        temp_str = Trim(UCase(temp_str))
        If Len(temp_str) <> 0 Then

            ' disect temp_str and store in an array
            typ_cnt = 0
            spc_ptr = 1
            end_ptr = 0

            ' extract the elements
            Do While end_ptr < Len(temp_str)
                end_ptr = InStr(Mid(temp_str, spc_ptr), " ")
                If end_ptr < 1 Then
                    end_ptr = Len(temp_str) + 1
                Else
                    ' InStr on the tail gives a position relative to spc_ptr; adding spc_ptr - 1
                    ' turns it into a position in temp_str.
                    end_ptr = end_ptr + spc_ptr - 1
                End If
                typ_cnt = typ_cnt + 1
                ' A ninth word ends the scan before it is stored, so only the first eight words
                ' are parsed and the rest are dropped.
                If typ_cnt > 8 Then ' maximum of 8 elements allowed
                    typ_cnt = 8
                    Exit Do
                End If
                typ_str(typ_cnt) = Mid(temp_str, spc_ptr, (end_ptr - spc_ptr))
                ' The leading comma and the trailing ">" make the search hit only a whole
                ' full-word key, not part of a longer entry; with duplicate keys only the first
                ' occurrence is found.
                ignore1 = "," + typ_str(typ_cnt) + ">"
                dir_str = InStr(abbr_table, ignore1)  ' search abbr_table for ignore1
                If dir_str > 0 Then
                    sfx_str(typ_cnt) = typ_str(typ_cnt)
                    ' Length of the abbreviation: the tail starts on the key's last letter, so the
                    ' comma after the abbreviation sits at its length + 3. Example: for
                    ' ",AVENUE>AVE," at position 1 the tail starts at 7, its comma is at 6, giving
                    ' 3, and the abbreviation is read from 1+6+2 = 9.
                    x_cnt = InStr(Mid(abbr_table, dir_str + Len(sfx_str(typ_cnt))), ",") - 3
                    ste_str(typ_cnt) = Mid(abbr_table, dir_str + Len(sfx_str(typ_cnt)) + 2, x_cnt)
                Else
                    ' Failing that, the word is tried as an abbreviation; an abbreviation shared
                    ' by several entries maps back to the first full word, so AVE gives AV.
                    ignore1 = ">" + typ_str(typ_cnt) + ","
                    dir_str = InStr(abbr_table, ignore1)
                    If dir_str > 0 Then
                        ste_str(typ_cnt) = typ_str(typ_cnt)
                        ' dir_str points at the ">"; the last comma before it opens the entry, so
                        ' the full word runs from just after that comma up to the ">".
                        x_cnt = InStrRev(Left$(abbr_table, dir_str), ",", -1) + 1
                        sfx_str(typ_cnt) = Mid(abbr_table, x_cnt, (dir_str - x_cnt))
                    Else
                        ignore1 = ""
                    End If
                End If
                ' Words not in the table keep their own text in both arrays and are marked 0,
                ' which later keeps them out of the suffix slot.
                If ignore1 = "" Then
                    sfx_str(typ_cnt) = typ_str(typ_cnt)
                    ste_str(typ_cnt) = typ_str(typ_cnt)
                    unk_flg(typ_cnt) = 0
                Else
                    unk_flg(typ_cnt) = -1
                End If
                spc_ptr = end_ptr + 1
            Loop

            ' reassemble street address
            If typ_cnt = 1 Then
                nme = temp_str
                sgl_str = temp_str
            ElseIf typ_cnt = 2 Then
                ' If both words are directions, the typed words become the name, so "NORTH EAST"
                ' gives "North East". A direction after a non-direction becomes the post
                ' direction, so "MAIN N" gives nme Main and pst N.
                If InStr(dir_list, ste_str(1)) > 0 And InStr(dir_list, ste_str(2)) > 0 Then
                    nme = typ_str(1) & " " & typ_str(2)
                ElseIf InStr(dir_list, ste_str(1)) = 0 And InStr(dir_list, ste_str(2)) > 0 Then
                    nme = typ_str(1)
                    pst = ste_str(2)
                End If
                ' When a direction comes first and the second word is in the table, the second
                ' word is the suffix and the direction stays in the name: "NORTH AVENUE" gives
                ' North and Ave. Otherwise the direction is the prefix: "N MAIN" gives N and Main.
                If InStr(dir_list, ste_str(1)) > 0 And InStr(dir_list, ste_str(2)) = 0 Then
                    If unk_flg(2) = -1 Then
                        nme = typ_str(1)
                        sfx = ste_str(2)
                    Else
                        pre = ste_str(1)
                        nme = typ_str(2)
                    End If
                ElseIf InStr(dir_list, ste_str(1)) = 0 And InStr(dir_list, ste_str(2)) = 0 And Asc(ste_str(1)) >= 65 Then
                    If unk_flg(2) = -1 Then
                        nme = typ_str(1)
                        sfx = ste_str(2)
                    Else
                        nme = typ_str(1) & " " & ste_str(2)
                    End If
                ElseIf InStr(dir_list, ste_str(1)) = 0 And InStr(dir_list, ste_str(2)) = 0 And Asc(ste_str(1)) < 65 Then
                    If unk_flg(2) = -1 Then
                        nme = ste_str(1)
                        sfx = ste_str(2)
                    Else
                        nme = ste_str(1) & " " & ste_str(2)
                    End If
                End If
            Else ' 3 elements or more
                ' Three or more words are peeled from the right: a trailing direction becomes pst,
                ' then a trailing table word that is not a direction becomes sfx. x_cnt is left on
                ' the last name word.
                x_cnt = typ_cnt
                If InStr(dir_list, ste_str(x_cnt)) > 0 Then
                    pst = ste_str(x_cnt)
                    x_cnt = x_cnt - 1
                End If
                If unk_flg(x_cnt) = -1 And InStr(dir_list, ste_str(x_cnt)) = 0 Then
                    sfx = ste_str(x_cnt)
                    x_cnt = x_cnt - 1
                End If
                If x_cnt = 1 Then
                    nme = typ_str(x_cnt)
                ElseIf InStr(dir_list, ste_str(1)) > 0 And InStr(dir_list, ste_str(2)) = 0 And (unk_flg(2) = 0 Or Not sfx = "" Or Asc(ste_str(2)) < 65) Then
                    pre = ste_str(1)
                    temp_str = ""
                    ' Name words that start below "A", such as ordinals, use their table form and
                    ' the rest stay as typed; the trailing space is trimmed below. Example: "N
                    ' FIFTH ST" gives pre N, nme 5th and sfx St.
                    For y_cnt = 2 To x_cnt
                        If Asc(ste_str(y_cnt)) < 65 Then
                            temp_str = temp_str & ste_str(y_cnt) & " "
                        Else
                            temp_str = temp_str & typ_str(y_cnt) & " "
                        End If
                    Next
                    nme = temp_str
                Else
                    temp_str = ""
                    For y_cnt = 1 To x_cnt
                        If Asc(ste_str(y_cnt)) < 65 Then
                            temp_str = temp_str & ste_str(y_cnt) & " "
                        Else
                            temp_str = temp_str & typ_str(y_cnt) & " "
                        End If
                    Next
                    nme = temp_str
                End If
            End If
        End If


        m_pre = Trim(pre)
        m_nme = Proper(Trim(nme))
        m_sfx = Proper(Trim(sfx))
        m_pst = Trim(pst)
        ' If nme and sfx are both empty while pre and pst are not, the inner Trim yields nothing
        ' and two spaces remain between pre and pst.
        m_ful = Trim(Trim(m_pre & " " & Trim(m_nme & " " & m_sfx) & " " & m_pst))
        Return m_ful & "~" & m_pre & "~" & m_nme & "~" & m_sfx & "~" & m_pst
    End Function

    ''' <summary>
    ''' Capitalizes the first character of each space-separated word and lowercases the rest, so
    ''' "5TH" becomes "5th" and "MAIN ST" becomes "Main St".
    ''' </summary>
    Public Function Proper(ByVal s As String)
        Dim words() As String
        words = Split(s, " ")
        For i = 0 To UBound(words)
            words(i) = UCase(Left(words(i), 1)) & LCase(Mid(words(i), 2))
        Next i
        Proper = Join(words, " ")
    End Function

    ''' <summary>
    ''' Builds the table as ",FULL&gt;ABBR,FULL&gt;ABBR,...". The leading comma and the comma ending
    ''' every pair let abbr match a whole key as ",WORD&gt;" and a whole abbreviation as
    ''' "&gt;WORD,". Each entry must keep this shape, or the length arithmetic in abbr reads the
    ''' wrong text.
    ''' </summary>
    Private Sub InitAbbrTable()
        Dim sb As New System.Text.StringBuilder
        sb.Append(",")
        sb.Append("ALLEE>ALY,ALLEY>ALY,ALLY>ALY,ANEX>ANX,")
        sb.Append("ANNEX>ANX,ANNX>ANX,ARCADE>ARC,AV>AVE,")
        sb.Append("AVEN>AVE,AVENU>AVE,AVENUE>AVE,AVN>AVE,")
        sb.Append("AVNUE>AVE,BAYOO>BYU,BEACH>BCH,BEND>BND,")
        sb.Append("BLUF>BLF,BLUFF>BLF,BLUFFS>BLF,BLV>BLVD,")
        sb.Append("BOT>BTM,BOTTOM>BTM,BOUL>BLVD,BOULEVARD>BLVD,")
        sb.Append("BOULV>BLVD,BRANCH>BR,BRDG>BRG,BRDGE>BRG,")
        sb.Append("BRIDGE>BRG,BRNCH>BR,BROOK>BRK,BROOKS>BRK,")
        sb.Append("BURG>BG,BURGS>BG,BYPA>BYP,BYPAS>BYP,")
        sb.Append("BYPASS>BYP,BYPS>BYP,CAMP>CP,CANYN>CYN,")
        sb.Append("CANYON>CYN,CAPE>CPE,CAUSEWAY>CSWY,CAUSWAY>CSWY,")
        sb.Append("CEN>CTR,CENT>CTR,CENTER>CTR,CENTERS>CTR,")
        sb.Append("CENTR>CTR,CIRC>CIR,CIRCL>CIR,CIRCLE>CIR,")
        sb.Append("CIRCLES>CIR,CLF>CLFS,CLF>CLFS,CLIFF>CLFS,")
        sb.Append("CLIFFS>CLFS,CLUB>CLB,CMP>CP,CNTER>CTR,")
        sb.Append("CNTR>CTR,CNYN>CYN,CORNER>COR,CORNERS>CORS,")
        sb.Append("COURSE>CRSE,COURT>CT,COURTS>CTS,COVE>CV,")
        sb.Append("COVES>CV,CPE>CPE,CRCL>CIR,CRCLE>CIR,")
        sb.Append("CRECENT>CRES,CREEK>CRK,CRESCENT>CRES,CRESENT>CRES,")
        sb.Append("CROSSING>XING,CRSCNT>CRES,CRSENT>CRES,CRSNT>CRES,")
        sb.Append("CRSSNG>XING,DALE>DL,DAM>DM,DIV>DV,")
        sb.Append("DIVIDE>DV,DRIV>DR,DRIVE>DR,DRIVES>DR,")
        sb.Append("DRV>DR,DVD>DV,EAST>E,EIGHTH>8TH,")
        sb.Append("ESTATE>EST,ESTATES>EST,ESTS>EST,EXP>EXPY,")
        sb.Append("EXPR>EXPY,EXPRESS>EXPY,EXPRESSWAY>EXPY,FALL>FL,")
        sb.Append("FALLS>FLS,FERRY>FRY,FIELD>FLD,FIELDS>FLDS,")
        sb.Append("FIFTH>5TH,FIRST>1ST,FLAT>FLT,FLATS>FLT,")
        sb.Append("FLTS>FLT,FORD>FRD,FORDS>FRD,FOREST>FRST,")
        sb.Append("FORESTS>FRST,FORG>FRG,FORGE>FRG,FORGES>FRG,")
        sb.Append("FORK>FRK,FORKS>FRKS,FORT>FT,FOURTH>4TH,")
        sb.Append("FREEWAY>FWY,FREEWY>FWY,FRRY>FRY,FRT>FT,")
        sb.Append("FRWAY>FWY,GARDEN>GDNS,GARDENS>GDNS,GARDN>GDNS,")
        sb.Append("GATEWAY>GTWY,GATEWAY>GTWY,GATWAY>GTWY,GDN>GDNS,")
        sb.Append("GLEN>GLN,GLENS>GLN,GRDEN>GDNS,GRDN>GDNS,")
        sb.Append("GRDNS>GDNS,GRDNS>GDNS,GREEN>GRN,GREENS>GRN,")
        sb.Append("GROV>GRV,GROVE>GRV,GROVES>GRV,GTWAY>GTWY,")
        sb.Append("HARB>HBR,HARBOR>HBR,HARBORS>HBR,HARBR>HBR,")
        sb.Append("HAVEN>HVN,HAVN>HVN,HEIGHT>HTS,HEIGHTS>HTS,")
        sb.Append("HIGHWAY>HWY,HIGHWY>HWY,HILL>HL,HILLS>HLS,")
        sb.Append("HIWAY>HWY,HIWY>HWY,HLLW>HOLW,HOLLOW>HOLW,")
        sb.Append("HOLWS>HOLW,HRBOR>HBR,HT>HTS,HWAY>HWY,")
        sb.Append("INLET>INLT,ISLAND>IS,ISLANDS>ISS,ISLES>ISLE,")
        sb.Append("ISLND>IS,ISLNDS>ISS,JCTION>JCT,JCTN>JCT,")
        sb.Append("JCTN>JCT,JCTNS>JCT,JCTNS>JCT,JCTS>JCT,")
        sb.Append("JCTS>JCT,JUNCTION>JCT,JUNCTION>JCT,JUNCTN>JCT,")
        sb.Append("JUNCTN>JCT,JUNCTON>JCT,KEY>KY,KEYS>KY,")
        sb.Append("KNL>KNLS,KNOL>KNLS,KNOLL>KNLS,KNOLLS>KNLS,")
        sb.Append("KNOPL>KNLS,KYS>KY,LA>LN,LAKE>LK,")
        sb.Append("LAKES>LKS,LANDING>LNDG,LANE>LN,LANES>LN,")
        sb.Append("LCK>LCKS,LDGE>LDG,LIGHT>LGT,LIGHTS>LGT,")
        sb.Append("LNDNG>LNDG,LOAF>LF,LOCK>LCKS,LOCKS>LCKS,")
        sb.Append("LODG>LDG,LODGE>LDG,LOOPS>LOOP,MALL>MALL,")
        sb.Append("MANOR>MNR,MANORS>MNR,MDW>MDWS,MEADOW>MDWS,")
        sb.Append("MEADOWS>MDWS,MEDOWS>MDWS,MILL>ML,MILLS>MLS,")
        sb.Append("MISSION>MSN,MISSN>MSN,MNRS>MNR,MNT>MT,")
        sb.Append("MNTAIN>MTN,MNTN>MTN,MNTNS>MTN,MOUNT>MT,")
        sb.Append("MOUNTAIN>MTN,MOUNTIN>MTN,MSSN>MSN,MTIN>MTN,")
        sb.Append("NECK>NCK,NINETH>9TH,NORTH>N,NORTHEAST>NE,")
        sb.Append("NORTHWEST>NW,ORCHARD>ORCH,ORCHRD>ORCH,OVL>OVAL,")
        sb.Append("PARKS>PARK,PARKWAY>PKY,PASS>PASS,PATHS>PATH,")
        sb.Append("PIKES>PIKE,PINE>PNES,PINES>PNES,PKWAY>PKY,")
        sb.Append("PKWY>PKY,PKWYS>PKY,PLACE>PL,PLAIN>PLN,")
        sb.Append("PLAINES>PLNS,PLAZA>PLZ,PLZA>PLZ,POINT>PT,")
        sb.Append("POINTS>PT,PORT>PRT,PORTS>PORT,PRARIE>PR,")
        sb.Append("PRK>PARK,PRR>PR,PRTS>PRT,PTS>PT,")
        sb.Append("RAD>RADL,RADIAL>RADL,RADIEL>RADL,RANCH>RNCH,")
        sb.Append("RANCHES>RNCH,RAPID>RPDS,RAPIDS>RPDS,RDGE>RDG,")
        sb.Append("RDGS>RDG,RDS>RD,REST>RST,RIDGE>RDG,")
        sb.Append("RIDGES>RDG,RIVER>RIV,RIVR>RIV,RNCHS>RNCH,")
        sb.Append("ROAD>RD,ROADS>RD,ROW>ROW,RPD>RPDS,")
        sb.Append("RUN>RUN,RVR>RIV,SECOND>2ND,SEVENTH>7TH,")
        sb.Append("SHLS>SHL,SHOAL>SHL,SHOALS>SHLS,SHOAR>SHR,")
        sb.Append("SHOARS>SHRS,SHORE>SHR,SHORES>SHRS,SIXTH>6TH,")
        sb.Append("SOUTH>S,SOUTHEAST>SE,SOUTHWEST>SW,SPNG>SPG,")
        sb.Append("SPNGS>SPGS,SPRING>SPG,SPRINGS>SPGS,SPRNG>SPG,")
        sb.Append("SPRNGS>SPGS,SPURS>SPUR,SQR>SQ,SQRE>SQ,")
        sb.Append("SQU>SQ,SQUARE>SQ,SQUARES>SQ,STATION>STA,")
        sb.Append("STATN>STA,STN>STA,STR>ST,STRAV>STRA,")
        sb.Append("STRAVE>STRA,STRAVEN>STRA,STRAVENUE>STRA,STRAVN>STRA,")
        sb.Append("STREAM>STRM,STREET>ST,STREETS>ST,STREME>STRM,")
        sb.Append("STRT>ST,STRVN>STRA,STRVNUE>STRA,SUMIT>SMT,")
        sb.Append("SUMITT>SMT,SUMMIT>SMT,TENTH>10TH,TERR>TER,")
        sb.Append("TERRACE>TER,THIRD>3RD,TPK>TPKE,TRACE>TRCE,")
        sb.Append("TRACES>TRCE,TRACK>TRAK,TRACKS>TRAK,TRAIL>TRL,")
        sb.Append("TRAILER>TRLR,TRAILS>TRL,TRK>TRAK,TRKS>TRAK,")
        sb.Append("TRLRS>TRLR,TRLS>TRL,TRNPK>TPKE,TUN>TUNL,")
        sb.Append("TUNEL>TUNL,TUNLS>TUNL,TUNNEL>TUNL,TUNNELS>TUNL,")
        sb.Append("TUNNL>TUNL,TURNPIKE>TPKE,TURNPK>TPKE,TURNPKE>TPKE,")
        sb.Append("UNION>UN,UNIONS>UN,VALLEY>VLY,VALLEYS>VLY,")
        sb.Append("VALLY>VLY,VDCT>VIA,VIADCT>VIA,VIADUCT>VIA,")
        sb.Append("VIEW>VW,VIEWS>VW,VILL>VLG,VILLAG>VLG,")
        sb.Append("VILLAGE>VLG,VILLE>VL,VILLG>VLG,VILLIAGE>VLG,")
        sb.Append("VIST>VIS,VISTA>VIS,VLGS>VLG,VLLY>VLY,")
        sb.Append("VLYS>VLY,VST>VIS,VSTA>VIS,VWS>VW,")
        sb.Append("WALKS>WALK,WAYS>WAY,WELL>WLS,WELLS>WLS,")
        sb.Append("WEST>W,WY>WAY,")
        abbr_table = sb.ToString
    End Sub

    ''' <summary>
    ''' Prepares the table only; the parts stay Nothing until abbr is called.
    ''' </summary>
    Public Sub New()
        InitAbbrTable()
    End Sub

    ''' <summary>
    ''' Parses Street at once, so the properties can be read right after construction; the returned
    ''' string is discarded.
    ''' </summary>
    Public Sub New(ByVal Street As String)
        InitAbbrTable()
        abbr(Street)
    End Sub
End Class
