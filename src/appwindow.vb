Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Text.RegularExpressions
Imports mshtml
Imports Lyric_Grabr.MP3ID3v1
Public Class appwindow
    Dim list As New ArrayList
    Public query As String = ""
    Public oldquery As String = ""
    Public IsMousePressed = 0
    Public IsMousePressed1 = 0
    Public a
    Public b
    Dim IsInsideControl
    Dim PBLocation, PBLocation1
    Dim urls(), sites() As String
    Dim i As Integer = 0
    Dim lyric As String
    Dim isok As Boolean = True
    Dim plock As Boolean = False
    Dim llock As Boolean = False
    Dim nolyric As Boolean = False
    Dim start As Integer = 0
    Dim indexOfSearchText As Integer = 0
    Dim power As String = ""
    Dim Thrd As Thread = Nothing
    Dim thrdflag As Boolean
    Dim searchtitle, searchalbum As String
    Dim stext As String = ""

    Private Sub appwindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If thrdflag = True Then
            ' Abort raises ThreadAbortException in the worker.
            Thrd.Abort()
        End If
    End Sub
    Private Sub appwindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lyricbox.ForeColor = Color.White
        Label1.BackColor = Color.FromArgb(67, 78, 83)
        lyricbox.BackColor = Color.FromArgb(67, 78, 83)
    End Sub

    Private Sub searchbox_KeyPress(sender As Object, eventargs As KeyPressEventArgs) Handles searchbox.KeyPress
        Select Case (eventargs.KeyChar)
            ' Enter starts a search.
            Case ControlChars.Cr
                startsearch()

            Case ControlChars.NullChar : eventargs.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' A searchEnd of -1 searches to the end of the text. Once Find returns -1, indexOfSearchText
    ''' blocks further searches until it is reset.
    ''' </summary>
    Public Function FindMyText(ByVal txtToSearch As String, ByVal searchStart As Integer, ByVal searchEnd As Integer) As Integer
        ' Unselect the previously searched string
        If searchStart > 0 AndAlso searchEnd > 0 AndAlso indexOfSearchText >= 0 Then
            ' Undo reverts the previous highlight before the next search.
            lyricbox.Undo()
        End If
        ' Set the return value to -1 by default.
        Dim retVal As Integer = -1
        ' A valid starting index should be specified.
        ' if indexOfSearchText = -1, 
        ' the end of search
        If searchStart >= 0 AndAlso indexOfSearchText >= 0 Then
            ' A valid ending index
            If searchEnd > searchStart OrElse searchEnd = -1 Then
                ' Find the position of search string in RichTextBox
                indexOfSearchText = lyricbox.Find(txtToSearch, searchStart, searchEnd, RichTextBoxFinds.None)
                ' Determine whether the text was found in lyricbox.
                If indexOfSearchText <> -1 Then
                    ' Return the index to the specified search text.
                    retVal = indexOfSearchText
                End If
            End If
        End If
        Return retVal
    End Function

    Public Sub Filter()
        Dim flag As Boolean = True, filtered As String = ""
        Dim txtread As StringReader
        ' Retries until the reader exists. A null lyric becomes an empty reader, so Filter still
        ' runs and reports no lyric.
        While True
            Try
                txtread = New StringReader(If(lyric, ""))
                Exit While
            Catch ex As Exception

            End Try
        End While
        UpdateProgress(80)

        While (txtread.Peek <> -1)
            Dim line1 As String = txtread.ReadLine
            ' The test runs before Trim, so a whitespace-only line takes this branch and is kept
            ' as three spaces.
            If line1 <> "" Then
                line1 = line1.Trim
                ' The test is case-sensitive. Any line with a colon or hyphen is dropped,
                ' including lyric lines.
                If Not line1.Contains(":") AndAlso Not line1.Contains("-") AndAlso Not line1.Contains("blogspot") AndAlso Not line1.Contains("email") AndAlso Not line1.Contains("facebook") AndAlso Not line1.Contains("twitter") AndAlso Not line1.Contains("share") Then
                    filtered = filtered & "   " & line1 & vbNewLine
                End If
                ' flag is set even when the line was dropped, so one blank line may follow it.
                flag = True
            Else
                ' Runs of blank lines collapse to one, because a blank line is kept only after a
                ' non-blank line.
                If flag Then
                    filtered = filtered & "   " & line1 & vbNewLine
                    flag = False
                End If
            End If
        End While
        ' Each kept line adds three spaces and a two-character newline. For example, 20 lines of
        ' 10 characters give 20 × 15 = 300, just enough to count as a lyric.
        If filtered.Length < 300 Then
            filtered = vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "Lyric Grabr is unable to find lyric at this time or may be it is not available."
            nolyric = True
        End If
        UpdateLyric(filtered)
        plock = True
    End Sub

    Private Sub GetLyric()
        Dim entry As Integer = 0
        ' Visits the first i entries left by GetLinks. power is set before each fetch, so it names
        ' the last site tried even when no post was accepted.
        For entry = 0 To i - 1
            ' Hits from the search's own blog are skipped.
            If (Not sites(entry).Equals("atozsongslyrics.blogspot.com")) Then
                power = sites(entry)
                Dim LyricPageHtml As String = GetPage(urls(entry))
                UpdateProgress(50)
                Dim divElements As IHTMLElementCollection = parseMyHtml(LyricPageHtml, "div")
                UpdateProgress(60)
                For Each tag As IHTMLElement In divElements
                    ' The class name must match this exact string; other blog layouts yield
                    ' nothing.
                    If tag.className = "post-body entry-content" Then
                        If Not tag.outerText.Equals("") Then
                            Dim linkRegex As New Regex("<a.*?href=[""'](?<url>.*?)[""'].*?>(?<name>.*?)</a>", RegexOptions.IgnoreCase)
                            Dim scriptRegex As New Regex("<script.*?src=[""'](?<url>.*?)[""'].*?>(?<name>.*?)</script>", RegexOptions.IgnoreCase)
                            Dim linkMatches As MatchCollection = linkRegex.Matches(tag.outerText)
                            Dim scriptMatches As MatchCollection = scriptRegex.Matches(tag.outerText)

                            For Each m As Match In linkMatches
                                tag.outerText = tag.outerText.Replace(m.ToString(), "")
                            Next

                            For Each m As Match In scriptMatches
                                tag.outerText = tag.outerText.Replace(m.ToString(), "")
                            Next
                            ' Posts containing "Download" are passed over. The first accepted post
                            ' ends the whole search.
                            If Not tag.outerText.Contains("Download") Then

                                lyric = tag.outerText
                                isok = True
                                UpdateProgress(70)

                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If

        Next
    End Sub

    ' Parse the html from the atozsongslyrics.blogspot.com
    Public Function GetLinks(ByVal html As String) As String

        Dim retstr As String = "", urlParts() As String

        ' get the tags to be parsed to get the urls
        Dim h3Elements As IHTMLElementCollection = parseMyHtml(html, "h3")

        ' for every tag in the collection attach its html 
        ' to the string which will be parsed later
        For Each mytag As Object In h3Elements
            retstr += mytag.outerHTML
        Next

        ' Parse the href attribute from the html tags
        ' to get all the urls
        Dim regex As New Regex( _
            "href\s*=\s*(?:""(?<1>[^""]*)""|(?<1>\S+))", _
            RegexOptions.IgnoreCase Or RegexOptions.Compiled _
            )
        Dim match As Match = regex.Match(retstr)
        ' i is the total number of urls 
        i = 0
        retstr = ""
        While match.Success
            Try
                Dim url As String = match.Groups(1).Value
                urlParts = url.Split("/")

                ' Both arrays grow by one slot per match so that urls(k) and sites(k) stay paired.
                ReDim Preserve urls(i)
                ReDim Preserve sites(i)
                ' creating 2 arrays for storing urls and their websites
                'for ex: http://www.bollywoodeasy.com/dhoom2-lyrics/ - urls
                'for ex: bollywoodeasy.com  - sites
                urls(i) = match.Groups(1).Value
                sites(i) = urlParts(2)
                retstr += urlParts(2) & " " & match.Groups(1).Value & vbNewLine
                match = match.NextMatch()
                i = i + 1
            Catch ex As Exception
                MsgBox(ex.Message)
                match = match.NextMatch()
            End Try
        End While
        Return retstr
    End Function

    ' Getting page associated with url
    Public Function GetPage(ByVal pageUrl As String) As String
        Dim retValue As String = ""

        Try
            Dim req As HttpWebRequest = WebRequest.Create(pageUrl)
            Dim response As HttpWebResponse = req.GetResponse()

            Using reader As StreamReader = New StreamReader(response.GetResponseStream())
                retValue = reader.ReadToEnd()
            End Using
        Catch ex As Exception
            ' Errors come back as text starting with "FAIL: " rather than as exceptions. Callers
            ' parse that text as HTML and find no matching elements.
            retValue = "FAIL: " + ex.Message
        End Try

        Return retValue
    End Function

    ''' <summary>
    ''' Loads the string into an MSHTML document and returns the elements under body with the given
    ''' tag name.
    ''' </summary>
    Public Function parseMyHtml(ByVal htmlToParse As String, ByVal tag As String)
        Dim oHtmlDocument As IHTMLDocument2 = New HTMLDocumentClass()
        oHtmlDocument.write(New Object() {htmlToParse})
        oHtmlDocument.close()
        Dim _body As IHTMLElement = oHtmlDocument.body
        Dim allElements As IHTMLElementCollection = _body.all
        Dim tagElements As IHTMLElementCollection = allElements.tags(tag)

        Return tagElements
    End Function
    Public Sub getlyrics()
        ' Searches run one at a time, as they share the fields; a waiting one then reads the newest
        ' query.
        Monitor.Enter(list)
        Try
            ' get the html of query result page
            Dim retstr As String = GetPage("http://www.google.co.in/search?sourceid=chrome&ie=UTF-8&q=" + Uri.EscapeDataString(query) + "+lyrics+site:blogspot.com")
            UpdateProgress(15)

            Dim divElements As IHTMLElementCollection = parseMyHtml(retstr, "div")

            UpdateProgress(25)
            ' Each search starts with no links and no lyric, so a page without the results block
            ' (or a failed fetch) ends with no lyric.
            i = 0
            lyric = Nothing
            For Each tag As IHTMLElement In divElements
                ' Search the target content with the help of id
                If tag.id = "ires" Then
                    UpdateProgress(30)
                    ' Get the links from the content with the help of regular expression
                    GetLinks(tag.outerHTML)
                    UpdateProgress(45)
                    Exit For
                End If
            Next
            ' The order matters: GetLyric sets lyric and power, Filter reads lyric, and
            ' searchlbox shows power.
            GetLyric()
            UpdateProgress(85)
            Filter()
            UpdateProgress(100)
            searchlbox(power)
        Catch ex As Exception
            MsgBox("There is a Problem Fetching Lyric. Please check song name and album name, try to add some more words and search again")
            MsgBox(ex.Message)
        Finally
            Monitor.Exit(list)
        End Try
    End Sub

    Delegate Sub SetProgressCallback(ByVal val As Integer)
    Delegate Sub SetTextCallback(ByVal text As String)
    Delegate Sub SetsearchCallback(ByVal text As String)
    ' These functions should be called from anonymous thread
    Friend Sub UpdateProgress(ByVal val As Integer)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.ProgressBar1.InvokeRequired Then
            Dim d As New SetProgressCallback(AddressOf UpdateProgress)
            ' Invoke is synchronous, so the worker waits until the UI thread has applied the
            ' value.
            Me.Invoke(d, New Object() {val})
        Else
            Me.ProgressBar1.Value = val
            ' The bar is hidden at 100, and startsearch shows it again.
            If val = 100 Then
                Me.ProgressBar1.Hide()
            End If
        End If
    End Sub
    Friend Sub UpdateLyric(ByVal text As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf UpdateLyric)
            Me.Invoke(d, New Object() {text})
        Else
            Me.lyricbox.Text = text
            Me.lyricbox.Visible = True
        End If
    End Sub
    Friend Sub searchlbox(ByVal text As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Me.InvokeRequired Then
            Dim d As New SetsearchCallback(AddressOf searchlbox)
            Me.Invoke(d, New Object() {text})
        Else
            ' Site names longer than 40 characters are cut to 40 and followed by "..".
            If text.Count() > 40 Then
                text = text.Substring(0, 40) + ".."
            End If
            LinkLabel2.Text = "Powered By: " + text
            RemoveHandler LinkLabel2.Click, AddressOf powered
            AddHandler LinkLabel2.Click, AddressOf powered
            LinkLabel2.Visible = True
            Label1.Visible = False
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        startsearch()
    End Sub

    Sub startsearch()
        ' we wont start search if query is blank
        If searchbox.Text = "" Then
            MsgBox("Enter song name and album name or drag and drop song file.")
        Else
            Label1.Visible = True
            Label1.Text = "Loading Lyric.."
            LinkLabel2.Visible = False
            lyricbox.Visible = False
            plock = False
            query = searchbox.Text
            'starting new thread to get lyric asynchronously
            ProgressBar1.Visible = True
            ProgressBar1.Value = 0
            lyricbox.Text = "Loading Lyric " + query + ".."
            Me.Text = "Lyric Grabr - Loading Lyric: " + query + ".."
            Dim ThrdStart As New System.Threading.ThreadStart(AddressOf getlyrics)
            Thrd = New System.Threading.Thread(ThrdStart)
            ' Thrd has just been created and not started, so IsAlive is false and Start always
            ' runs.
            Thrd.Priority = ThreadPriority.Highest
            If Thrd.IsAlive Then
                Thrd.Abort()
            Else
                Thrd.Start()
                ' This flag lets FormClosing abort the worker so that it stops calling Invoke on
                ' the closing form.
                thrdflag = True
            End If
        End If
    End Sub


    Private Sub appwindow_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub appwindow_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            ' Each tagged file starts its own search thread, and Thrd refers only to the last one.
            For Each file As String In files
                Dim fileobject As New MP3ID3v1(file)
                If fileobject.TagExists = True Then
                    searchtitle = fileobject(MP3ID3v1.FrameTypes.Title)
                    searchalbum = fileobject(MP3ID3v1.FrameTypes.Album)
                    searchbox.Text = searchtitle & " " & searchalbum
                    ' If the tag text contains these words, the file name is used instead and no
                    ' search starts.
                    If searchbox.Text.Contains("Track") Or searchbox.Text.Contains("Artist") Or searchbox.Text.Contains("Album") Then
                        searchbox.Text = Path.GetFileNameWithoutExtension(file)
                        MsgBox("This file doesn't contain album name or title, Type song Title,Album name and press enter.")
                    Else
                        startsearch()
                    End If
                End If

            Next
        End If
    End Sub

    Private Sub PictureBox3_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox3.Click
        startsearch()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' The first click clears the placeholder; a later click in an empty box restores the text
    ''' saved on MouseLeave.
    ''' </summary>
    Private Sub searchbox_MouseClick(sender As Object, e As System.EventArgs) Handles searchbox.MouseClick
        If searchbox.Text = "Type song name and album name" Then
            searchbox.Text = ""
        ElseIf searchbox.Text = "" Then
            searchbox.Text = stext
        End If
    End Sub

    Private Sub searchbox_mouseout(sender As Object, e As System.EventArgs) Handles searchbox.MouseLeave
        stext = searchbox.Text
    End Sub

    Private Sub powered()
        Dim target As Uri = Nothing
        ' power is a bare host name. Only an absolute http URL with a host is opened.
        If Uri.TryCreate("http://" + power, UriKind.Absolute, target) AndAlso target.Scheme = Uri.UriSchemeHttp AndAlso target.Host <> "" Then
            System.Diagnostics.Process.Start(target.AbsoluteUri)
        End If
    End Sub
End Class
