' Builds an HTML report page by appending text to the shared htmlText buffer, one fragment per
' call. startHTML must run first because it assigns the buffer rather than appending to it, which
' discards anything left from an earlier report. It also writes the head and, through buildCss,
' both stylesheets. The section builders then append body markup, reading the consumer fields
' below and, for the SSN section, SSNVerification and arrSSNVerification. endHTML closes the
' document, passes the whole buffer to a writer and can open the written file.
Imports System
Imports System.IO
Imports System.Net
Imports System.DBNull
Imports System.Reflection

Partial Module post

    'PRIVATE SUB BUILDER VARIABLES
    '-----------------------------
    ''' <summary>
    ''' All builders append to the same module-wide buffer and read these fields, so only one report
    ''' can be built at a time. The caller sets the fields before the section builders run.
    ''' </summary>
    Private refID As String
    ''' <summary>
    ''' The house address fields are read by buildProvidedInfo for its Address block. They are
    ''' HTML-encoded there but not trimmed, so any trailing spaces they hold reach the output.
    ''' </summary>
    Public houseZip As String
    Public houseCity As String
    Public houseState As String
    Public houseName As String
    Public houseNumber As String
    Public housePhone As String
    ''' <summary>
    ''' buildProvidedInfo prints these consumer values after RTrim, so their trailing spaces are
    ''' dropped. ulLName and ulFName also appear as "Last, First" in each header that buildPageBreak
    ''' writes.
    ''' </summary>
    Public ulFName As String
    Public ulLName As String
    Public ulEmployer As String
    Public ulRequestID As String
    Public ulSSN As String
    Public ulDOB As String

    '-----------------------------
    'CREATE BOUNDARY OF PAGEBREAK
    '-----------------------------
    Private Function encodeText(ByVal value As Object) As String
        ' Every data value passes through here, so markup characters in names or addresses appear
        ' as text instead of tags. Convert.ToString turns Nothing and DBNull into an empty string.
        ' Example: "Smith & Sons <LLC>" becomes "Smith &amp; Sons &lt;LLC&gt;".
        Return WebUtility.HtmlEncode(Convert.ToString(value))
    End Function

    ''' <summary>
    ''' Emits a header block that the screen styles hide and the print styles start on a new page.
    ''' Each call therefore marks where a printed page begins and repeats the memo reference,
    ''' customer name and date on it. It reads refID, ulLName and ulFName when it is called, so they
    ''' must already be set.
    ''' </summary>
    Public Sub buildPageBreak()

        ' Each append calls RTrim, which strips only trailing spaces. Because every fragment ends
        ' with vbCrLf, the line breaks and tab indents already in the buffer survive.
        htmlText = RTrim(htmlText) & vbTab & "<div class=""newpagehead"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<span class=""memo"">Request On: Internal Memo " & encodeText(refID) & "</span>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<span class=""cust"">" & encodeText(ulLName) & ", " & encodeText(ulFName) & "</span>" & vbCrLf
        ' Now is read on each call and formatted with the current culture's long date pattern, so
        ' the text follows the machine's clock and locale.
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<span class=""date"">" & Format(Now, "Long Date") & "</span>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf

    End Sub

    '----------------------------------
    'CREATE DESIGN FOR HEADER OF REPORT
    '----------------------------------
    Public Sub startHTML()

        ' A plain assignment, not an append, resets the buffer. Calling startHTML after any
        ' builder would throw that builder's output away.
        htmlText = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf
        htmlText = RTrim(htmlText) & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf
        htmlText = RTrim(htmlText) & "<head>" & vbCrLf
        htmlText = RTrim(htmlText) & "<meta content=""text/html; charset=utf-8"" http-equiv=""Content-Type"" />" & vbCrLf
        htmlText = RTrim(htmlText) & "<title>SolneTia, XMLPost Version: " & Assembly.GetExecutingAssembly().GetName().Version.ToString() & "</title>" & vbCrLf
        ' buildCss takes the buffer ByRef and appends both style blocks to it, so the styles land
        ' inside the head element opened above.
        buildCss(htmlText)
        htmlText = RTrim(htmlText) & "</head>" & vbCrLf
        ' The body is left open here; endHTML appends the matching closing tags.
        htmlText = RTrim(htmlText) & "<body>" & vbCrLf

    End Sub

    '----------------------------------
    'CREATE DESIGN FOR HEADER OF REPORT
    '----------------------------------
    Public Sub endHTML(ByVal respWriter As Object, ByVal showRpt As String, ByVal File As Object)

        ' These close the body and html elements opened in startHTML, so every section builder has
        ' to run before endHTML.
        htmlText = RTrim(htmlText) & "</body>" & vbCrLf
        htmlText = RTrim(htmlText) & "</html>" & vbCrLf
        ' respWriter is typed Object, so Write and Close are bound at run time. Any object with
        ' those two methods works; one without them raises an exception here.
        respWriter.Write(htmlText)
        ' Closing the writer before the launch below means a buffering writer has pushed out its
        ' text before the file is opened.
        respWriter.Close()
        ' This is an exact, case-sensitive string test. "TRUE" or "SHOW" opens the file, while
        ' "true", "Show" or an empty string leave it unopened.
        If showRpt = "TRUE" Or showRpt = "SHOW" Then
            ' Process.Start passes File to the shell, which opens it with the application
            ' associated with its type.
            System.Diagnostics.Process.Start(File)
        End If


    End Sub

    '-----------------------------------------------------
    'CREATE BOUNDARY CONTAINER FOR FILLING ALL INFORMATION
    '-----------------------------------------------------
    Public Sub openContainment()
        ' Opens the #container wrapper. A later closeContainment call must close it, because
        ' nothing here tracks whether it is open.
        htmlText = RTrim(htmlText) & "<div id=""container"">" & vbCrLf
    End Sub

    '------------------------------------------------------------
    'CREATE CLOSING BOUNDARY FOR FILLING ALL CONTAINER INFORMATION
    '------------------------------------------------------------
    Public Sub closeContainment()
        ' Closes the div opened by openContainment. An unmatched call would close whatever div is
        ' open at that point in the buffer.
        htmlText = RTrim(htmlText) & "</div>" & vbCrLf
    End Sub

    '-------------------------------------
    'PUT THE CSS PROPERTIES IN THE OUTPUT
    '-------------------------------------
    Public Sub buildCss(ByRef html As String)

        'SHOW STANDARD SCREEN STYLES
        html = RTrim(html) & "<style type=""text/css"" media=""print, screen, handheld"">" & vbCrLf
        ' The first block's media list includes print, so its rules also apply on paper. Only this
        ' nested @media screen rule is screen-specific; it hides the page-break headers in a
        ' browser.
        html = RTrim(html) & vbTab & "@media screen{" & vbCrLf & vbTab & vbTab & ".newpagehead{" & vbCrLf & vbTab & vbTab & "display: none;}" & vbCrLf & vbTab & "}" & vbCrLf
        html = RTrim(html) & vbTab & "body{" & vbCrLf & vbTab & vbTab & "margin: 0 0 20px 0;" & vbCrLf & vbTab & vbTab & "padding: 0 0 0 0;" & vbCrLf & vbTab & vbTab & "font-family: Arial, Helvetica, sans-serif;}" & vbCrLf
        html = RTrim(html) & vbTab & "h2{" & vbCrLf & vbTab & vbTab & "margin: 5px 0 5px 8%;}" & vbCrLf
        ' .memoleft and .dateright float to opposite sides with a 2% inset, so the output of
        ' buildMemo and buildDate shares one line, memo on the left and date on the right.
        html = RTrim(html) & vbTab & ".memoleft{" & vbCrLf & vbTab & vbTab & "width: auto;" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "text-align: left;" & vbCrLf & vbTab & vbTab & "margin: 0 0 0 2%;" & vbCrLf & vbTab & vbTab & "font-size: 14px;}" & vbCrLf
        html = RTrim(html) & vbTab & ".dateright{" & vbCrLf & vbTab & vbTab & "width: auto;" & vbCrLf & vbTab & vbTab & "float: right;" & vbCrLf & vbTab & vbTab & "text-align: right;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 0 0;" & vbCrLf & vbTab & vbTab & "font-size: 14px;}" & vbCrLf
        ' .right is 40% wide with an 8% right margin, and .left mirrors it on the left. That gives
        ' 8 + 40 + 40 + 8 = 96%, leaving a 4% gap between the two columns of a section.
        html = RTrim(html) & vbTab & ".right{" & vbCrLf & vbTab & vbTab & "float: right;" & vbCrLf & vbTab & vbTab & "margin: 0 8% 0 0;" & vbCrLf & vbTab & vbTab & "width: 40%; height: auto;" & vbCrLf & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        html = RTrim(html) & vbTab & ".hr1{" & vbCrLf & vbTab & vbTab & "margin: 10px 0 10px 0;" & vbCrLf & vbTab & vbTab & "width: 100%;" & vbCrLf & vbTab & vbTab & "position: relative;" & vbCrLf & vbTab & vbTab & "float: right;}" & vbCrLf
        ' The .nomatch and .match rules apply only inside a .right column. They give the same bold
        ' red 14px text with a 10px gap below.
        html = RTrim(html) & vbTab & ".right .nomatch{" & vbCrLf & vbTab & vbTab & "margin: 0 0 10px 0;" & vbCrLf & vbTab & vbTab & "width: 100%; height: auto;" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "font-weight: bold;" & vbCrLf & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & "color: red;}" & vbCrLf
        html = RTrim(html) & vbTab & ".right .match{" & vbCrLf & vbTab & vbTab & "margin: 0 0 10px 0;" & vbCrLf & vbTab & vbTab & "width: 100%; height: auto;" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "font-weight: bold;" & vbCrLf & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & "color: red;}" & vbCrLf
        ' These status colours apply to text in the right column: green for verified, amber for
        ' invalid and nonpart, and red for declined. All are centred and bold.
        html = RTrim(html) & vbTab & ".right .verified{" & vbCrLf & vbTab & vbTab & "color: #1EB605;" & vbCrLf & vbTab & vbTab & "text-align: center;" & vbCrLf & vbTab & vbTab & "font-size: medium;" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        html = RTrim(html) & vbTab & ".right .invalid{" & vbCrLf & vbTab & vbTab & "color: #FDA000;" & vbCrLf & vbTab & vbTab & "text-align: center;" & vbCrLf & vbTab & vbTab & "font-size: medium;" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        html = RTrim(html) & vbTab & ".right .nonpart{" & vbCrLf & vbTab & vbTab & "color: #FDA000;" & vbCrLf & vbTab & vbTab & "text-align: center;" & vbCrLf & vbTab & vbTab & "font-size: medium;" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        html = RTrim(html) & vbTab & ".right .declined{" & vbCrLf & vbTab & vbTab & "color: #F61413;" & vbCrLf & vbTab & vbTab & "text-align: center;" & vbCrLf & vbTab & vbTab & "font-size: medium;" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        ' buildProvidedInfo and buildSSNr place names, SSN, DOB and similar details in this left
        ' column.
        html = RTrim(html) & vbTab & ".left{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "margin: 0 0 0 8%;" & vbCrLf & vbTab & vbTab & "width: 40%; height: auto;" & vbCrLf & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        html = RTrim(html) & vbTab & ".left span{" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        ' .middle spans 8 + 84 + 8 = 100% of its section and is meant for full-width content.
        html = RTrim(html) & vbTab & ".middle{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "margin: 0 8% 0 8%;" & vbCrLf & vbTab & vbTab & "width: 84%; height: auto;" & vbCrLf & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        html = RTrim(html) & vbTab & ".middle span{" & vbCrLf & vbTab & vbTab & "font-weight: bold;}" & vbCrLf
        ' .wrap is a full-width float that holds one left/right pair. Each SSN record in buildSSNr
        ' therefore starts on its own row instead of flowing beside the previous record's columns.
        html = RTrim(html) & vbTab & ".wrap{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "margin: 0 0 0 0;" & vbCrLf & vbTab & vbTab & "width: 100%; height: auto;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        ' .hr2 sits 4% in from each side, 4 + 92 + 4 = 100%, and is the rule buildSSNr draws
        ' between records.
        html = RTrim(html) & vbTab & ".hr2{" & vbCrLf & vbTab & vbTab & "margin: 10px 4% 10px 4%;" & vbCrLf
        html = RTrim(html) & vbTab & vbTab & "width: 92%;" & vbCrLf & vbTab & vbTab & "position: relative; " & vbCrLf & vbTab & vbTab & "float: right;}" & vbCrLf
        html = RTrim(html) & vbTab & ".address{" & vbCrLf & vbTab & vbTab & "margin: 0 0 5px 20px;}" & vbCrLf
        ' Address blocks are indented 20px. .ssnaddress adds 10px below so that up to three
        ' stacked SSN addresses stay apart.
        html = RTrim(html) & vbTab & ".ssnaddress{" & vbCrLf & vbTab & vbTab & "margin: 0 0 10px 20px;}" & vbCrLf
        html = RTrim(html) & vbTab & ".refaddress{" & vbCrLf & vbTab & vbTab & "margin: 0 0 10px 20px;}" & vbCrLf
        html = RTrim(html) & vbTab & "#container{" & vbCrLf & vbTab & vbTab & "margin: 0 0 0 0;" & vbCrLf & vbTab & vbTab & "width: 100%; height: auto;}" & vbCrLf
        ' The header row floats full width, with the logo on the left and the contact block on the
        ' right in 11px text.
        html = RTrim(html) & vbTab & "#header{" & vbCrLf & vbTab & vbTab & "margin: 0 0 0 0;" & vbCrLf & vbTab & vbTab & "width: 100%; height: auto;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "float: left;}" & vbCrLf
        html = RTrim(html) & vbTab & "#header img{" & vbCrLf & vbTab & vbTab & "float:  left;}" & vbCrLf
        html = RTrim(html) & vbTab & "#header div{" & vbCrLf & vbTab & vbTab & "float: right;" & vbCrLf & vbTab & vbTab & "text-align: right;" & vbCrLf & vbTab & vbTab & "margin: 10px 10px 0 0;" & vbCrLf & vbTab & vbTab & "font-size: 11px;}" & vbCrLf
        html = RTrim(html) & vbTab & "#subheader{" & vbCrLf & vbTab & vbTab & "text-align: left;" & vbCrLf & vbTab & vbTab & "width: 92%; height: auto;" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "margin: 0 0 20px 8%;" & vbCrLf & vbTab & vbTab & "font-size: 14px;}" & vbCrLf
        ' Each boxed section id, including #uploadedinfo and #ssnresponse used here, gets the same
        ' box: 96% width, 2% side margins, a 1px black border and page-break-after auto. Auto lets
        ' the printer break after a box but does not force a break.
        html = RTrim(html) & vbTab & "#uploadedinfo{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#ssnresponse{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#ssnresponse hr{" & vbCrLf & vbTab & vbTab & "margin: 0 4% 10px 4%;" & vbCrLf & vbTab & vbTab & "width: 92%;" & vbCrLf & vbTab & vbTab & "position: relative;" & vbCrLf & vbTab & vbTab & "float: right;}" & vbCrLf
        html = RTrim(html) & vbTab & "#pivresponse{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#phonelookup{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#aovresponse{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#employernumber{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#landlordnumber{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#personalref{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#reportinquiry{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        html = RTrim(html) & vbTab & "#alert1one{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "border: 1px black solid;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "page-break-after: auto;}" & vbCrLf
        ' The footer uses the same 96% box geometry as the sections but has no border.
        html = RTrim(html) & vbTab & "#footer{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        html = RTrim(html) & vbTab & "#footer div{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "margin: 0 8% 10px 8%;" & vbCrLf & vbTab & vbTab & "width: 84%; height: auto;" & vbCrLf & vbTab & vbTab & "display: inline-block;}" & vbCrLf
        html = RTrim(html) & vbTab & "#notice{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "font-size: 12px;}" & vbCrLf
        html = RTrim(html) & vbTab & "#notice span{" & vbCrLf & vbTab & vbTab & "float: right; text-align: right;}" & vbCrLf
        html = RTrim(html) & vbTab & "#alertclaim{" & vbCrLf & vbTab & vbTab & "color: maroon;" & vbCrLf & vbTab & vbTab & "font-size: 14px;}" & vbCrLf
        ' Error text is centred, bold and red at 18px. #validationmsg below is the same but
        ' left-aligned, with its h3 headings kept black.
        html = RTrim(html) & vbTab & "#errmsg{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 20px 2% 20px 2%;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "text-align: center;" & vbCrLf & vbTab & vbTab & "font-size: 18px; font-weight: bold;" & vbCrLf & vbTab & vbTab & "color: red;}" & vbCrLf
        html = RTrim(html) & vbTab & "#validationmsg{" & vbCrLf & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & "margin: 20px 2% 20px 2%;" & vbCrLf & vbTab & vbTab & "padding: 5px 0 10px 0;" & vbCrLf & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & "text-align: left;" & vbCrLf & vbTab & vbTab & "font-size: 18px; font-weight: bold;" & vbCrLf & vbTab & vbTab & "color: red;}" & vbCrLf
        html = RTrim(html) & vbTab & "#validationmsg h3{" & vbCrLf & vbTab & vbTab & "color: black;}" & vbCrLf
        ' This closes the shared block; the print-only block follows.
        html = RTrim(html) & "</style>" & vbCrLf

        'SHOW PRINT SPECIFIC STYLES
        html = RTrim(html) & "<style type=""text/css"" media=""print"">" & vbCrLf
        ' The print-only block shows .newpagehead as a full-width float with page-break-before
        ' always, so each header written by buildPageBreak begins a new printed page.
        html = RTrim(html) & vbTab & "@media print{" & vbCrLf & vbTab & vbTab & ".newpagehead{" & vbCrLf & vbTab & vbTab & vbTab & "margin: 0 2% 10px 2%;" & vbCrLf & vbTab & vbTab & vbTab & "width: 96%; height: auto;" & vbCrLf & vbTab & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & vbTab & "display: inline-block;" & vbCrLf & vbTab & vbTab & vbTab & "page-break-before: always;}" & vbCrLf
        html = RTrim(html) & vbTab & vbTab & ".newpagehead .memo{" & vbCrLf & vbTab & vbTab & vbTab & "width: auto; height: auto;" & vbCrLf & vbTab & vbTab & vbTab & "float: left;" & vbCrLf & vbTab & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & vbTab & "margin: 0 2% 0 0;}" & vbCrLf
        html = RTrim(html) & vbTab & vbTab & ".newpagehead .date{" & vbCrLf & vbTab & vbTab & vbTab & "width: auto; height: auto;" & vbCrLf & vbTab & vbTab & vbTab & "float: right;" & vbCrLf & vbTab & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & vbTab & "margin: 0 0 0 2%;}" & vbCrLf
        ' .cust is not floated, so it sits between the floated memo on the left and date on the
        ' right, 4% in from the memo.
        html = RTrim(html) & vbTab & vbTab & ".newpagehead .cust{" & vbCrLf & vbTab & vbTab & vbTab & "width: auto; height: auto;" & vbCrLf & vbTab & vbTab & vbTab & "float: none;" & vbCrLf & vbTab & vbTab & vbTab & "font-size: 14px;" & vbCrLf & vbTab & vbTab & vbTab & "margin: 0 auto 0 4%;}" & vbCrLf
        html = RTrim(html) & vbTab & "}" & vbCrLf
        ' Closes the print block; startHTML then closes the head after this returns.
        html = RTrim(html) & "</style>" & vbCrLf

    End Sub

    '------------------------------------
    'CREATE LOGO AND SOLNETIA INFORMATION
    '------------------------------------
    Public Sub buildHeading()
        ' The header is fixed markup with the logo and support contact lines; no data fields are
        ' read.
        htmlText = RTrim(htmlText) & vbTab & "<div id=""header"">" & vbCrLf
        ' The logo is referenced by an absolute URL, so it appears only where the viewer can reach
        ' that address when the page is rendered.
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<img alt=""SolneTia Logo"" src=""https://images.example/logo.jpg"" />" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "For Technical Support: (555)555-0100 <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Or - training@support.example <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "For all other questions: (555)555-0199" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    '-------------------------------------------------------
    'CREATE ADDRESS AT TOP OF PAGE FOR TITLE AND DESCRIPTION
    '-------------------------------------------------------
    Public Sub buildSubHeading()
        ' The subheader is a fixed two-line address block under the header.
        htmlText = RTrim(htmlText) & vbTab & "<div id=""subheader"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "100 Example Street, Suite 100 <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "Springfield, CA 90000" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    '------------------------------------------------
    'CREATE INTERNAL MEMO LEFT SIDE OF FIRST SECTION
    '------------------------------------------------
    Public Sub buildMemo()
        htmlText = RTrim(htmlText) & vbTab & "<div class=""memoleft"">" & vbCrLf
        ' refID is private to this module, so it has to be assigned by code inside post before
        ' this runs.
        htmlText = RTrim(htmlText) & vbTab & vbTab & "Internal Memo: " & encodeText(refID) & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    '----------------------------------------------
    'CREATE DATE RIGHT SIDE OF FIRST SECTION OF PDF
    '----------------------------------------------
    Public Sub buildDate()
        htmlText = RTrim(htmlText) & vbTab & "<div class=""dateright"">" & vbCrLf
        ' The date is read again here, separately from buildPageBreak, using the same long-date
        ' format.
        htmlText = RTrim(htmlText) & vbTab & vbTab & Format(Now, "Long Date") & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    '---------------------------------------
    'CREATE PROVIDED INFO FOR THE CONSUMER
    '---------------------------------------
    Public Sub buildProvidedInfo()
        ' Opens the boxed Provided Information section, with the uploaded consumer values on the
        ' left and the house address and phone on the right.
        htmlText = RTrim(htmlText) & vbTab & "<div id=""uploadedinfo"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Provided Information:</h2>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""left"">" & vbCrLf
        ' Each ul value is trimmed of trailing spaces before encoding. The name is printed as
        ' "Last, First".
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & encodeText(RTrim(ulLName)) & ", " & encodeText(RTrim(ulFName)) & "<br/>" & vbCrLf
        ' SSN and DOB are printed exactly as they are stored in ulSSN and ulDOB, with no masking
        ' or reformatting here.
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "SSN: " & encodeText(RTrim(ulSSN)) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "DOB: " & encodeText(RTrim(ulDOB)) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Employer: " & encodeText(RTrim(ulEmployer)) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Request ID: " & encodeText(RTrim(ulRequestID)) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""right"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Address <br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""address"">" & vbCrLf
        ' The house number comes before the street name, and the second line is "City, State Zip".
        ' Empty fields leave only the separators, for example ", ".
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(houseNumber) & " " & encodeText(houseName) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(houseCity) & ", " & encodeText(houseState) & " " & encodeText(houseZip) & "<br/>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
        ' formatPhone runs before encoding, so any characters its result adds are escaped too.
        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "Telephone: " & encodeText(formatPhone(housePhone)) & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub

    '---------------------------------------------
    'CREATE SSN INFO SECTION IN OUTPUT DOCUMENT
    '---------------------------------------------
    Public Sub buildSSNr()
        htmlText = RTrim(htmlText) & vbTab & "<div id=""ssnresponse"">" & vbCrLf
        htmlText = RTrim(htmlText) & vbTab & vbTab & "<h2>Social Security Number Lookup:</h2>" & vbCrLf
        'SSN VERIFICATION RESPONSE
        If SSNVerification = False Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Service Not Requested" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        ElseIf SSNVerification = True And arrSSNVerification.Count = 0 Then
            htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Nothing Returned" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
            htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
        Else
            ' The counter tracks each record's position so the loop can tell the last record apart
            ' when drawing separators.
            Dim iSSNCounter As Integer = 0
            For Each SSNVerificationInfo As SSNVerificationInfo In arrSSNVerification
                With SSNVerificationInfo
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "<div class=""wrap"">" & vbCrLf
                    ' Dead is compared as a string with "0". Any other value, including an empty
                    ' string, counts as deceased, and the record then shows only this notice with
                    ' no name or address.
                    If .Dead <> "0" Then
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "SSN Returned as Deceased" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    Else
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""left"">" & vbCrLf
                        ' The three name parts are joined with single spaces. An empty middle name
                        ' leaves two spaces, which HTML rendering collapses into one.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & encodeText(.FirstName) & " " & encodeText(.MiddleName) & " " & encodeText(.LastName) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Gender: " & encodeText(.Gender) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Phone: " & encodeText(formatPhone(.Phone)) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "DOB: " & encodeText(.DOB) & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "<div class=""right"">" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Address: <br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<div class=""ssnaddress"">" & vbCrLf
                        ' The first address is always printed, even when its fields are empty.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.Addr1) & "<br/>" & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.City1) & ", " & encodeText(.State1) & " " & encodeText(.Zip1) & vbCrLf
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                        ' The second address is printed only when Addr2, City2 and Zip2 are all
                        ' non-empty; State2 is not checked. For example, Addr2 "12 Oak St" with
                        ' City2 "" and Zip2 "90000" skips the block.
                        If .Addr2 <> "" And .City2 <> "" And .Zip2 <> "" Then
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Address: <br/>" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<div class=""ssnaddress"">" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.Addr2) & "<br/>" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.City2) & ", " & encodeText(.State2) & " " & encodeText(.Zip2) & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                        End If
                        ' The third address follows the same rule on its own, so it can appear
                        ' even when the second was skipped.
                        If .Addr3 <> "" And .City3 <> "" And .Zip3 <> "" Then
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "Address: <br/>" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "<div class=""ssnaddress"">" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.Addr3) & "<br/>" & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & vbTab & encodeText(.City3) & ", " & encodeText(.State3) & " " & encodeText(.Zip3) & vbCrLf
                            htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                        End If
                        ' Closes the right column, which only exists in the non-deceased branch.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & vbTab & "</div>" & vbCrLf
                    End If
                    ' Closes the record's wrap div in both branches, so every record ends level
                    ' with where it began.
                    htmlText = RTrim(htmlText) & vbTab & vbTab & "</div>" & vbCrLf
                    ' A rule goes between records but not after the last one.
                    If iSSNCounter < arrSSNVerification.Count - 1 Then
                        ' With three records the counter takes the values 0, 1 and 2 against Count
                        ' - 1 = 2, so rules follow only the first two records.
                        htmlText = RTrim(htmlText) & vbTab & vbTab & "<hr class=""hr2""/>" & vbCrLf
                    End If
                    ' The counter advances after the separator test, so it equals the current
                    ' record's index during that test.
                    iSSNCounter += 1
                End With
            Next
        End If
        ' Closes the ssnresponse box in all three outcomes.
        htmlText = RTrim(htmlText) & vbTab & "</div>" & vbCrLf
    End Sub
End Module
