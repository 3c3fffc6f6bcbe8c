' Builds a fixed help page for the search form as Rich Text Format and shows it in the form's help
' box. The one method appends 82 literal RTF fragments to a StringBuilder, each followed by a line
' break, then hands the finished string to RichTextBox_HELP in a single assignment. Nothing is
' read from the form, a database or the user, so every call produces the same text and replaces
' whatever the box held before. The fragments form a valid document only when joined in order: the
' font, color, style and list tables come first, and the paragraphs that refer to them by number
' follow.
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Windows.Forms.ListView
Imports System.Text
Imports System.Web.HttpUtility

Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and keeps no state of its own, so the result depends only on the literals
    ''' below. The control is touched only at the end, so it must already exist when this runs; if
    ''' RichTextBox_HELP is still Nothing, the final assignment throws NullReferenceException after
    ''' all the string work is done.
    ''' </summary>
    Private Sub SET_HELP_TEXT()
        ' The buffer holds a complete document only after the last append, so nothing reads it
        ' before the final ToString.
        Dim sb As New StringBuilder

        ' Opens the outer document group that the last fragment closes, declares the ANSI
        ' character set with code page 1252, and makes font 0 the default. The font table starts
        ' here and runs across several fragments; entries are found by number, so the \f2, \f3 and
        ' \f10 used later by the list levels need matching entries here.
        sb.Append("{\rtf1\adeflang1025\ansi\ansicpg1252\uc1\adeff0\deff0\stshfdbch0\stshfloch0\stshfhich0\stshfbi0\deflang1033\deflangfe1033{\fonttbl{\f0\froman\fcharset0\fprq2{\*\panose 02020603050405020304}Times New Roman;}{\f2\fmodern\fcharset0\fprq1{\*\panose 02070309020205020404}Courier New;}")
        ' These line breaks are not displayed: RTF readers drop a bare carriage return or line
        ' feed, and a break ends a control word just as a space would. The one rule this imposes
        ' is that no fragment may end in a lone backslash, because a backslash followed by a line
        ' break is read as \par.
        sb.Append(vbNewLine)
        sb.Append("{\f3\froman\fcharset2\fprq2{\*\panose 05050102010706020507}Symbol;}{\f10\fnil\fcharset2\fprq2{\*\panose 05000000000000000000}Wingdings;}{\f39\froman\fcharset238\fprq2 Times New Roman CE;}{\f40\froman\fcharset204\fprq2 Times New Roman Cyr;}")
        sb.Append(vbNewLine)
        sb.Append("{\f42\froman\fcharset161\fprq2 Times New Roman Greek;}{\f43\froman\fcharset162\fprq2 Times New Roman Tur;}{\f44\fbidi \froman\fcharset177\fprq2 Times New Roman (Hebrew);}{\f45\fbidi \froman\fcharset178\fprq2 Times New Roman (Arabic);}")
        sb.Append(vbNewLine)
        sb.Append("{\f46\froman\fcharset186\fprq2 Times New Roman Baltic;}{\f47\froman\fcharset163\fprq2 Times New Roman (Vietnamese);}{\f59\fmodern\fcharset238\fprq1 Courier New CE;}{\f60\fmodern\fcharset204\fprq1 Courier New Cyr;}")
        sb.Append(vbNewLine)
        sb.Append("{\f62\fmodern\fcharset161\fprq1 Courier New Greek;}{\f63\fmodern\fcharset162\fprq1 Courier New Tur;}{\f64\fbidi \fmodern\fcharset177\fprq1 Courier New (Hebrew);}{\f65\fbidi \fmodern\fcharset178\fprq1 Courier New (Arabic);}")
        sb.Append(vbNewLine)
        ' The }} ends the last font entry and the font table. The color table starts with an empty
        ' entry, index 0, meaning automatic color, so listed colors count from 1: black (0,0,0) is
        ' 1, (0,0,255) is 2, and (192,192,192) is 16. No body run uses \cf, so the text draws in
        ' the default color.
        sb.Append("{\f66\fmodern\fcharset186\fprq1 Courier New Baltic;}{\f67\fmodern\fcharset163\fprq1 Courier New (Vietnamese);}}{\colortbl;\red0\green0\blue0;\red0\green0\blue255;\red0\green255\blue255;\red0\green255\blue0;\red255\green0\blue255;\red255\green0\blue0;")
        sb.Append(vbNewLine)
        sb.Append("\red255\green255\blue0;\red255\green255\blue255;\red0\green0\blue128;\red0\green128\blue128;\red0\green128\blue0;\red128\green0\blue128;\red128\green0\blue0;\red128\green128\blue0;\red128\green128\blue128;\red192\green192\blue192;}{\stylesheet{")
        sb.Append(vbNewLine)
        ' Style 0 is the Normal paragraph style. RTF sizes are half-points, so \fs24 gives 24 / 2
        ' = 12-point text.
        sb.Append("\ql \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 \rtlch\fcs1 \af0\afs24\alang1025 \ltrch\fcs0 \fs24\lang1033\langfe1033\cgrid\langnp1033\langfenp1033 \snext0 Normal;}{\*\cs10 \additive \ssemihidden ")
        sb.Append(vbNewLine)
        sb.Append("Default Paragraph Font;}{\*\ts11\tsrowd\trftsWidthB3\trpaddl108\trpaddr108\trpaddfl3\trpaddft3\trpaddfb3\trpaddfr3\trcbpat1\trcfpat1\tblind0\tblindtype3\tscellwidthfts0\tsvertalt\tsbrdrt\tsbrdrl\tsbrdrb\tsbrdrr\tsbrdrdgl\tsbrdrdgr\tsbrdrh\tsbrdrv ")
        sb.Append(vbNewLine)
        sb.Append("\ql \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 \rtlch\fcs1 \af0\afs20 \ltrch\fcs0 \fs20\lang1024\langfe1024\cgrid\langnp1024\langfenp1024 \snext11 \ssemihidden Normal Table;}}")
        sb.Append(vbNewLine)
        sb.Append("{\*\latentstyles\lsdstimax156\lsdlockeddef0}{\*\listtable{\list\listtemplateid1811977266\listhybrid{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat0\levelspace0\levelindent0{\leveltext\leveltemplateid-612343106")
        sb.Append(vbNewLine)
        ' Level 1 is the only level the body uses, since its paragraphs carry \ls1 with no \ilvl,
        ' and it prints a hyphen in font 0. Indents are in twips, 1440 per inch: \li720 puts item
        ' text at 0.5 inch, \fi-360 pulls the first line back to 360 twips (0.25 inch) where the
        ' hyphen sits, and the tab stop at 720 carries the text to the indent.
        sb.Append("\'01-;}{\levelnumbers;}\loch\af0\hich\af0\dbch\af0\fbias0 \fi-360\li720\jclisttab\tx720\lin720 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\levelspace0\levelindent0{\leveltext\leveltemplateid67698691")
        sb.Append(vbNewLine)
        ' Each deeper level moves 720 twips further in, reaching 6480 at level 9, and takes its
        ' bullet from font 2, 10 or 3.
        sb.Append("\'01o;}{\levelnumbers;}\f2\fbias0 \fi-360\li1440\jclisttab\tx1440\lin1440 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698693")
        sb.Append(vbNewLine)
        sb.Append("\'01\u-3929 ?;}{\levelnumbers;}\f10\fbias0 \fi-360\li2160\jclisttab\tx2160\lin2160 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698689")
        sb.Append(vbNewLine)
        sb.Append("\'01\u-3913 ?;}{\levelnumbers;}\f3\fbias0 \fi-360\li2880\jclisttab\tx2880\lin2880 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698691")
        sb.Append(vbNewLine)
        sb.Append("\'01o;}{\levelnumbers;}\f2\fbias0 \fi-360\li3600\jclisttab\tx3600\lin3600 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698693")
        sb.Append(vbNewLine)
        sb.Append("\'01\u-3929 ?;}{\levelnumbers;}\f10\fbias0 \fi-360\li4320\jclisttab\tx4320\lin4320 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698689")
        sb.Append(vbNewLine)
        sb.Append("\'01\u-3913 ?;}{\levelnumbers;}\f3\fbias0 \fi-360\li5040\jclisttab\tx5040\lin5040 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698691")
        sb.Append(vbNewLine)
        sb.Append("\'01o;}{\levelnumbers;}\f2\fbias0 \fi-360\li5760\jclisttab\tx5760\lin5760 }{\listlevel\levelnfc23\levelnfcn23\leveljc0\leveljcn0\levelfollow0\levelstartat1\lvltentative\levelspace0\levelindent0{\leveltext\leveltemplateid67698693")
        sb.Append(vbNewLine)
        ' The override table gives the list the short number \ls1 that paragraphs cite, so the
        ' listid here must equal the one at the end of the definition. The \rsid table that starts
        ' here lists revision tags; the \insrsid and \charrsid values on later runs refer to it
        ' and do not change how text looks.
        sb.Append("\'01\u-3929 ?;}{\levelnumbers;}\f10\fbias0 \fi-360\li6480\jclisttab\tx6480\lin6480 }{\listname ;}\listid151873949}}{\*\listoverridetable{\listoverride\listid151873949\listoverridecount0\ls1}}{\*\rsidtbl \rsid1845236\rsid2717829\rsid2838832\rsid5401799")
        sb.Append(vbNewLine)
        ' The \info group is a metadata destination: its title, author and counts are not part of
        ' the displayed text.
        sb.Append("\rsid6038482\rsid7109068\rsid8135625\rsid8281606\rsid11411607\rsid12937865\rsid14638557}{\*\generator Microsoft Word 11.0.0000;}{\info{\title Ticket Search \'96 Help Documentation}{\author Sample Author}{\operator USER}")
        sb.Append(vbNewLine)
        sb.Append("{\creatim\yr2009\mo1\dy5\hr15\min49}{\revtim\yr2009\mo1\dy5\hr15\min49}{\version2}{\edmins0}{\nofpages1}{\nofwords254}{\nofchars1452}{\*\company Example Locating Service}{\nofcharsws1703}{\vern24613}{\*\password 00000000}}{\*\xmlnstbl {\xmlns1 http://schemas.m")
        sb.Append(vbNewLine)
        ' The break before this fragment falls inside the namespace value; since bare breaks are
        ' dropped, the value reads unbroken. Page size and margins are twips: 12240 by 15840 is
        ' 8.5 by 11 inches, 1080 is 0.75 inch for the sides and 1440 is 1 inch for top and bottom.
        sb.Append("icrosoft.com/office/word/2003/wordml}{\xmlns2 urn:schemas-microsoft-com:office:smarttags}}\paperw12240\paperh15840\margl1080\margr1080\margt1440\margb1440\gutter0\ltrsect ")
        sb.Append(vbNewLine)
        sb.Append("\widowctrl\ftnbj\aenddoc\donotembedsysfont1\donotembedlingdata0\grfdocevents0\validatexml1\showplaceholdtext0\ignoremixedcontent0\saveinvalidxml0\showxmlerrors1\noxlattoyen\expshrtn\noultrlspc\dntblnsbdb\nospaceforul\formshade\horzdoc\dgmargin\dghspace120")
        sb.Append(vbNewLine)
        sb.Append("\dgvspace180\dghorigin1080\dgvorigin1440\dghshow2\dgvshow1")
        sb.Append(vbNewLine)
        sb.Append("\jexpand\viewscale100\pgbrdrhead\pgbrdrfoot\splytwnine\ftnlytwnine\htmautsp\nolnhtadjtbl\useltbaln\alntblind\lytcalctblwd\lyttblrtgr\lnbrkrule\nobrkwrptbl\snaptogridincell\allowfieldendsel\wrppunct\asianbrkrule")
        sb.Append(vbNewLine)
        sb.Append("\rsidroot11411607\newtblstyruls\nogrowautofit\viewbksp1 \fet0{\*\wgrffmtfilter 013f}\ilfomacatclnup0\ltrpar \sectd \ltrsect\linex0\endnhere\sectlinegrid360\sectdefaultcl\sectrsid14638557\sftnbj {\*\pnseclvl1\pnucrm\pnstart1\pnindent720\pnhang {\pntxta .}}")
        sb.Append(vbNewLine)
        sb.Append("{\*\pnseclvl2\pnucltr\pnstart1\pnindent720\pnhang {\pntxta .}}{\*\pnseclvl3\pndec\pnstart1\pnindent720\pnhang {\pntxta .}}{\*\pnseclvl4\pnlcltr\pnstart1\pnindent720\pnhang {\pntxta )}}{\*\pnseclvl5\pndec\pnstart1\pnindent720\pnhang {\pntxtb (}{\pntxta )}}")
        sb.Append(vbNewLine)
        sb.Append("{\*\pnseclvl6\pnlcltr\pnstart1\pnindent720\pnhang {\pntxtb (}{\pntxta )}}{\*\pnseclvl7\pnlcrm\pnstart1\pnindent720\pnhang {\pntxtb (}{\pntxta )}}{\*\pnseclvl8\pnlcltr\pnstart1\pnindent720\pnhang {\pntxtb (}{\pntxta )}}{\*\pnseclvl9")
        sb.Append(vbNewLine)
        ' \pard\plain resets paragraph and character formatting before the first visible
        ' paragraph, so nothing from the header carries into the text; \qc centers the title.
        sb.Append("\pnlcrm\pnstart1\pnindent720\pnhang {\pntxtb (}{\pntxta )}}\pard\plain \ltrpar\qc \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0\pararsid7109068 \rtlch\fcs1 \af0\afs24\alang1025 \ltrch\fcs0 ")
        sb.Append(vbNewLine)
        ' The title run sits in its own braces, so its \fs40 (40 / 2 = 20 points) ends with the
        ' group and later runs return to 12 points.
        sb.Append("\fs24\lang1033\langfe1033\cgrid\langnp1033\langfenp1033 {\rtlch\fcs1 \af0\afs40 \ltrch\fcs0 \fs40\insrsid11411607\charrsid7109068 Ticket Search \endash  Help Documentation}{\rtlch\fcs1 \af0\afs40 \ltrch\fcs0 \fs40\insrsid1845236\charrsid7109068 ")
        sb.Append(vbNewLine)
        ' \par ends the title paragraph but keeps its settings, so the revision line is centered
        ' too; its value is split across two runs only by revision tag and shows as one string.
        ' The \pard on the next fragment returns to left alignment.
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 Document last revised: 1}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid5401799 /5/2009}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        ' Each section heading is an underlined run inside its own group, so underlining stops at
        ' the closing brace.
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \ul\insrsid7109068\charrsid7109068 GENERAL INFO}{\rtlch\fcs1 \af0 \ltrch\fcs0 \ul\insrsid11411607\charrsid7109068 :")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li360\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin360\itap0\pararsid11411607 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        ' Bullet pattern: the \listtext group holds the hyphen and tab printed before the item,
        ' and the following \pard with \ls1, \fi-360 and \li720 links the paragraph to list 1 with
        ' a hanging indent. Later bullets can skip the \pard, because paragraph settings carry
        ' across \par until the next \pard.
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar\jclisttab\tx720\wrapdefault\faauto\ls1\rin0\lin720\itap0\pararsid14638557 {\rtlch\fcs1 \af0 ")
        sb.Append(vbNewLine)
        sb.Append("\ltrch\fcs0 \insrsid14638557 Note the maximum number of days per search.")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar")
        sb.Append(vbNewLine)
        sb.Append("\jclisttab\tx720\wrapdefault\aspalpha\aspnum\faauto\ls1\adjustright\rin0\lin720\itap0\pararsid11411607 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 Select the appropriate date range for your search.")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 \hich\af0\dbch\af0\loch\f0 -\tab}Entering more information }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 in other fields }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append("will yield fewer search results}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 .}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        ' Worked case: the previous fragment ended with a control word and a space, which is
        ' consumed as its delimiter; this fragment's text continues the run, and the next
        ' fragment's leading space is real text, so "broad", "er" and " search results" print as
        ' "broader search results".
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 \hich\af0\dbch\af0\loch\f0 -\tab}Entering less information will yield broad}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 er}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append(" search results}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 .}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        ' This \pard drops \ls1 and the indents, ending the list; without it the blank line and
        ' heading below would inherit the list settings and be laid out as list items.
        sb.Append("\par }\pard \ltrpar\ql \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0\pararsid11411607 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \ul\insrsid11411607\charrsid7109068 WILDCARD CHARACTERS:")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865\charrsid12937865 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar")
        sb.Append(vbNewLine)
        sb.Append("\jclisttab\tx720\wrapdefault\aspalpha\aspnum\faauto\ls1\adjustright\rin0\lin720\itap0\pararsid12937865 {\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid12937865\charrsid12937865 No wildcard characters:}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 ")
        sb.Append(vbNewLine)
        sb.Append(" finds records containing the desired text. ")
        sb.Append(vbNewLine)
        ' Example paragraphs use \li720 with no \fi and no \ls1, so they line up with the bullet
        ' text at 0.5 inch but get no bullet.
        sb.Append("\par }\pard \ltrpar\ql \li720\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin720\itap0\pararsid12937865 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 Example: entering \'93BLUE\'94 in the street field will find \'93")
        sb.Append(vbNewLine)
        ' The \* prefix tells a reader to skip a group it does not know; the street names sit
        ' between the \xmlopen and \xmlclose groups, not inside them, so they still display.
        sb.Append("{\*\xmlopen\xmlns2{\factoidname address}}{\*\xmlopen\xmlns2{\factoidname Street}}BLUE MOUNTAIN DR{\*\xmlclose}{\*\xmlclose},\'94 \'93{\*\xmlopen\xmlns2{\factoidname address}}{\*\xmlopen\xmlns2{\factoidname Street}}WILD BLUEBERRY LN{\*\xmlclose}")
        sb.Append(vbNewLine)
        sb.Append("{\*\xmlclose},\'94 etc.}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid11411607 ")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li360\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin360\itap0\pararsid12937865 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865\charrsid12937865 ")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar")
        sb.Append(vbNewLine)
        sb.Append("\jclisttab\tx720\wrapdefault\aspalpha\aspnum\faauto\ls1\adjustright\rin0\lin720\itap0\pararsid12937865 {\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid14638557 _ (underscore)}{\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid12937865\charrsid12937865  character:}{")
        sb.Append(vbNewLine)
        sb.Append("\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865  this character represents one missing character.")
        sb.Append(vbNewLine)
        ' The example value is three runs, "1", "_" and "3", over this and the next fragment, and
        ' shows as 1_3. Literal backslashes and braces in new text need escaping as \\, \{ and \}.
        sb.Append("\par }\pard \ltrpar\ql \li720\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin720\itap0\pararsid12937865 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 Example1: entering \'931}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 _}{\rtlch\fcs1 ")
        sb.Append(vbNewLine)
        sb.Append("\af0 \ltrch\fcs0 \insrsid2838832 3}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 \'94 in the address field will find \'931}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 03}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 ,\'94 \'931}{\rtlch\fcs1 \af0 ")
        sb.Append(vbNewLine)
        sb.Append("\ltrch\fcs0 \insrsid2838832 13}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 ,\'94 \'93123,\'94 etc.")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 Example2: entering \'93J_}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid12937865 N\'94 in the caller field will find \'93JAN,\'94 \'93JEN,\'94 \'93JON,\'94 etc.")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 ")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar\jclisttab\tx720\wrapdefault\aspalpha\aspnum\faauto\ls1\adjustright\rin0\lin720\itap0\pararsid2838832 ")
        sb.Append(vbNewLine)
        sb.Append("{\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid14638557 % (percent)}{\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid2838832  }{\rtlch\fcs1 \af0 \ltrch\fcs0 \b\insrsid2838832\charrsid12937865 character:}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 ")
        sb.Append(vbNewLine)
        sb.Append(" this character represents one or more missing characters.")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li720\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin720\itap0\pararsid2838832 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 Exam}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 ple1: entering \'931%}{\rtlch\fcs1 ")
        sb.Append(vbNewLine)
        sb.Append("\af0 \ltrch\fcs0 \insrsid2838832 3\'94 in the address field will find \'93103,\'94 \'931123,\'94 \'9310653,\'94 etc.")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 Example2: entering \'93J%}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 N\'94 in the caller field will fin}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 d \'93JAN,\'94 \'93JOHN,\'94 \'93JOAQUIN,\'94 etc.}{")
        sb.Append(vbNewLine)
        sb.Append("\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 ")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 Example3: entering \'93MA%N\'94 in the street field will find \'93MAIN\'94, MAN\'94, \'93MADISON\'94, etc.")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li0\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin0\itap0\pararsid7109068 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 ")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \ul\insrsid7109068\charrsid7109068 ADVANCED TIPS:")
        sb.Append(vbNewLine)
        sb.Append("\par }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 ")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid5401799 \hich\af0\dbch\af0\loch\f0 -\tab}}\pard \ltrpar\ql \fi-360\li720\ri0\widctlpar\jclisttab\tx720\wrapdefault\aspalpha\aspnum\faauto\ls1\adjustright\rin0\lin720\itap0\pararsid7109068 {")
        sb.Append(vbNewLine)
        ' This sentence is cut mid-word between two fragments; because the break is dropped,
        ' "whit" and "e" join as "white".
        sb.Append("\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid5401799 The \'93Meet\'94 checkbox has three settings: if the box is grayed out and has a check mark (default setting), the search will include both meet and non-meet tickets. If the box is whit")
        sb.Append(vbNewLine)
        sb.Append("e without the check mark, the search will include only tickets that are NOT meets. If the box is white with a check mark, the search will include ONLY meet tickets.")
        sb.Append(vbNewLine)
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 \hich\af0\dbch\af0\loch\f0 -\tab}}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 Corner lots may be referenced by either }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid14638557 street}{")
        sb.Append(vbNewLine)
        sb.Append("\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 .")
        sb.Append(vbNewLine)
        ' This fragment ends in plain text and the next begins with a space, which supplies the
        ' gap between "in" and "areas"; removing it would run the words together.
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 \hich\af0\dbch\af0\loch\f0 -\tab}Consider leaving the \'93place\'94 }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid6038482 field }{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 blank in")
        sb.Append(vbNewLine)
        sb.Append(" areas where the city is often given incorrectly (e.g. Salt Lake County}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid6038482  or}{\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068  Summit County near Park City).")
        sb.Append(vbNewLine)
        ' The single space after \rquote is its delimiter, giving "people's" with a typographic
        ' apostrophe, while \endash is followed by two spaces, so one of them is printed.
        sb.Append("\par {\listtext\pard\plain\ltrpar \rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid7109068 \hich\af0\dbch\af0\loch\f0 -\tab}Expand the date range \endash  people\rquote s memories are often incorrect.")
        sb.Append(vbNewLine)
        sb.Append("\par }\pard \ltrpar\ql \li720\ri0\widctlpar\wrapdefault\aspalpha\aspnum\faauto\adjustright\rin0\lin720\itap0\pararsid2838832 {\rtlch\fcs1 \af0 \ltrch\fcs0 \insrsid2838832 ")
        sb.Append(vbNewLine)
        ' The braces close the last run group and the outer {\rtf1 group opened in the first
        ' fragment; braces must balance across all fragments for the document to parse as
        ' intended.
        sb.Append("\par }}")
        sb.Append(vbNewLine)

        ' One assignment replaces all content of the box; if the control rejects the string as
        ' invalid RTF, the Rtf setter throws ArgumentException.
        Me.RichTextBox_HELP.Rtf = sb.ToString

    End Sub

End Class
