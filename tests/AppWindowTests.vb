''' <summary>
''' Drives the appwindow form in-process through xUnit, against the lyric server that the shared
''' constructor starts once for the whole class. xUnit builds a new instance for each test, so each
''' test gets a freshly shown form, which Dispose closes afterwards. Tests feed input by calling the
''' controls' protected On methods through Raise and read the search thread from the private Thrd
''' field through Worker. WaitFor pumps the UI thread's messages while that thread runs. Dialogs
''' wraps an action so that each modal dialog it opens is closed and recorded instead of blocking
''' the test.
''' </summary>
Public Class AppWindowTests
    Implements IDisposable

    ReadOnly form As appwindow

    ''' <summary>
    ''' Runs once before the first instance, so the server's listener binds its port only once for
    ''' all tests.
    ''' </summary>
    Shared Sub New()
        LyricServer.LyricServer.Start()
    End Sub

    Public Sub New()
        form = New appwindow()
        ' Showing the form creates its window handle, which Invoke and BeginInvoke on its controls
        ' need.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    ' Runs the UI thread's messages until done holds or ten seconds pass.
    Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        ' The limit keeps a condition that never holds from hanging the test: WaitFor then returns
        ' False and the caller's assertion fails.
        Dim limit As Date = Date.Now.AddSeconds(10)
        While Not done() AndAlso Date.Now < limit
            ' The test thread created the form, so it is the UI thread; without DoEvents, calls
            ' marshalled onto it and the ticks of Dialogs' timer would never run.
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        ' done is checked once more, so a condition met just as the limit passes still counts.
        Return done()
    End Function

    ' Closes each modal dialog, on any thread, that opens while act runs or the worker lives, and
    ' returns the dialogs' messages or titles.
    Function Dialogs(ByVal act As Action) As List(Of String)
        Dim seen As New List(Of String)
        ' A Windows Forms timer ticks on this thread, so it fires only while messages are pumped,
        ' either by WaitFor or by a dialog's own modal loop.
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' ToList takes a snapshot, so OpenForms is not enumerated
                                       ' while the dialogs are being closed.
                                       For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                           ' A form type with a private msgbox_text field is
                                           ' recorded by that field's text; any other modal form
                                           ' is recorded by its caption.
                                           Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           seen.Add(If(message Is Nothing, dialog.Text, CStr(message.GetValue(dialog))))
                                           ' BeginInvoke runs Close on the thread that owns the
                                           ' dialog without making the tick wait for that thread.
                                           dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.Close))
                                       Next
                                   End Sub
            timer.Start()
            act()
            ' Waiting for the worker catches dialogs that the search thread shows after act
            ' returns; if no search was started, Worker is Nothing and the wait ends at once.
            WaitFor(Function() Worker() Is Nothing OrElse Not Worker().IsAlive)
        End Using
        Return seen
    End Function

    Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        ' Calling a protected On method fires the control's event as real input would, without
        ' focus, keyboard or mouse.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    Function Field(ByVal name As String) As FieldInfo
        ' Gives Nothing when appwindow has no private instance field of that name, so a renamed
        ' field makes the caller fail with a null reference.
        Return GetType(appwindow).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    Function Worker() As Thread
        ' Thrd stays Nothing until a search starts; after that it holds the latest search thread.
        Return CType(Field("Thrd").GetValue(form), Thread)
    End Function

    Sub Search(ByVal song As String, ByVal byIcon As Boolean)
        form.searchbox.Text = song
        ' ChrW(13) is the Enter key's character; byIcon chooses the click on PictureBox3 instead.
        If byIcon Then Raise(form.PictureBox3, "OnClick", EventArgs.Empty) Else Raise(form.searchbox, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        ' The search counts as over only once its thread has ended and the progress bar is hidden
        ' again.
        Assert.True(WaitFor(Function() Not Worker().IsAlive AndAlso Not form.ProgressBar1.Visible))
    End Sub

    Function Lines() As String()
        ' Splitting on both CRLF and LF and then trimming makes the checks independent of line
        ' endings and padding: "a" & vbCrLf & "b" & vbLf gives "a", "b" and "".
        Return form.lyricbox.Text.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheWindowInItsStartingState()
        Dim app As New Global.Lyric_Grabr.My.MyApplication()
        ' OnCreateMainForm builds the startup form and sets MainForm, so the window is made as it
        ' is at launch, without running the application's message loop.
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        ' This window is separate from the test's own form, and Using disposes it.
        Using main As appwindow = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
            main.Show()
            Assert.Equal("Type song name and album name", main.searchbox.Text)
            Assert.Equal("Drag and Drop your Mp3 file to fetch lyric", main.Label1.Text)
            Assert.True(main.LinkLabel1.Visible AndAlso main.PictureBox3.Visible AndAlso Not main.lyricbox.Visible)
            Assert.NotNull(main.PictureBox1.BackgroundImage)
            Assert.NotNull(main.Icon)
        End Using
    End Sub

    ' The search's own blog and a post holding "Download" are passed over.
    <Fact>
    Public Sub SearchShowsTheFilteredLyricAndItsSite()
        Search("Paper Lanterns Harbour Lights", False)
        Assert.Equal("Powered By: moonlitverses.blogspot.com", form.LinkLabel2.Text)
        Assert.True(form.LinkLabel2.Visible AndAlso form.lyricbox.Visible AndAlso Not form.Label1.Visible)
        Assert.Equal("Paper lanterns on the water", Lines()(0))
        Assert.Contains("Bring the summer back again", Lines())
        Assert.DoesNotContain(Lines(), Function(l) l.Contains("Album") OrElse l.Contains("facebook"))
    End Sub

    <Fact>
    Public Sub NextSearchShowsItsOwnLyricOrNone()
        Search("Copper Kettle Morning Slow River", True)
        Assert.Equal("Powered By: inkandchorus.blogspot.com", form.LinkLabel2.Text)
        Assert.Equal("The kettle sings before the sun", Lines()(0))
        ' A second search on the same form must replace the earlier lyric rather than keep it.
        Search("Zebra Xylophone", False)
        Assert.Equal("Lyric Grabr is unable to find lyric at this time or may be it is not available.", Lines().Last())
    End Sub

    ' A second Enter during a search waits for the running one, so the two don't mix, and the
    ' newest search is shown last.
    <Fact>
    Public Sub SecondSearchDuringASearchShowsItsOwnLyric()
        form.searchbox.Text = "Paper Lanterns Harbour Lights"
        Raise(form.searchbox, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        ' Read right after Enter, before the second search replaces Thrd, so first keeps the first
        ' search's thread.
        Dim first As Thread = Worker()
        Assert.Empty(Dialogs(Sub()
                                 Search("Copper Kettle Morning Slow River", False)
                                 ' Waiting for the first thread as well means the checks below see
                                 ' both searches finished.
                                 WaitFor(Function() Not first.IsAlive)
                             End Sub))
        Assert.Equal("Powered By: inkandchorus.blogspot.com", form.LinkLabel2.Text)
        Assert.Equal("The kettle sings before the sun", Lines()(0))
    End Sub

    ' A search page that can't be fetched ends as a search with no result, and needs no site name.
    <Fact>
    Public Sub UnreachableSearchShowsNoLyric()
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' DefaultWebProxy applies to the whole process; pointing it at port 1 on the loopback
        ' address keeps the search page from being fetched.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
        Try
            Assert.Empty(Dialogs(Sub() Search("Paper Lanterns Harbour Lights", False)))
        Finally
            ' Restored in Finally, even when the assertion fails, so later tests still reach the
            ' server.
            WebRequest.DefaultWebProxy = proxy
        End Try
        Assert.Equal("Lyric Grabr is unable to find lyric at this time or may be it is not available.", Lines().Last())
    End Sub

    <Fact>
    Public Sub EmptySearchBoxAsksForASong()
        form.searchbox.Text = ""
        Assert.Equal({"Enter song name and album name or drag and drop song file."}, Dialogs(Sub() Raise(form.searchbox, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
        ' No search thread was started.
        Assert.Null(Worker())
    End Sub

    ' Lines with a colon, a hyphen or a sharing word are dropped, a run of blank lines is kept as one,
    ' and less than 300 characters is no lyric.
    <Fact>
    Public Sub FilterKeepsLyricLinesAndNeedsEnoughOfThem()
        Dim lyric As String = "Verse: one" & vbLf & "share on twitter" & vbLf & vbLf & vbLf & String.Join(vbLf, Enumerable.Repeat("a lyric line here", 15))
        ' Writing the private lyric field and calling Filter directly tests the filter without any
        ' fetch.
        Field("lyric").SetValue(form, lyric)
        form.Filter()
        ' The first empty entry is the run of three blank lines kept as one, and the last comes
        ' from the text ending with a line break; the colon line and the twitter line are gone.
        Assert.Equal({""}.Concat(Enumerable.Repeat("a lyric line here", 15)).Concat({""}), Lines())
        ' Ten lines of 17 characters joined by 9 line feeds make 179 characters, under 300.
        Field("lyric").SetValue(form, String.Join(vbLf, Enumerable.Repeat("a lyric line here", 10)))
        form.Filter()
        Assert.Equal("Lyric Grabr is unable to find lyric at this time or may be it is not available.", Lines().Last())
    End Sub

    Sub Drop(ByVal ParamArray files() As String)
        Raise(form, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    Shared Function Mp3(ByVal name As String, ByVal title As String, ByVal album As String) As String
        Dim tag(127) As Byte
        ' The title goes right after TAG, at offset 3, and the album at 63, the offsets MP3ID3v1
        ' reads; the bytes left at zero are trimmed by that reader.
        Text.Encoding.ASCII.GetBytes("TAG" & title).CopyTo(tag, 0)
        Text.Encoding.ASCII.GetBytes(album.PadRight(30)).CopyTo(tag, 63)
        Dim file As String = Path.Combine(Path.GetTempPath(), name)
        ' 1000 zero bytes ahead of the tag make a 1128-byte file whose last 128 bytes are the tag.
        IO.File.WriteAllBytes(file, New Byte(999) {}.Concat(tag).ToArray())
        Return file
    End Function

    <Fact>
    Public Sub DroppedTaggedMp3FetchesItsLyric()
        Drop(Mp3("kettle.mp3", "Copper Kettle Morning", "Slow River"))
        ' The tag's title and album go into the box joined by one space, and the search starts
        ' without Enter.
        Assert.Equal("Copper Kettle Morning Slow River", form.searchbox.Text)
        Assert.True(WaitFor(Function() form.LinkLabel2.Visible))
        Assert.Equal("The kettle sings before the sun", Lines()(0))
    End Sub

    ' Files shorter than a tag or without "TAG" are passed over; a tag naming Track puts the file
    ' name in the box.
    <Fact>
    Public Sub DroppedMp3WithoutUsableTagStartsNoSearch()
        Dim tooShort As String = Path.Combine(Path.GetTempPath(), "short.mp3"), untagged As String = Path.Combine(Path.GetTempPath(), "untagged.mp3")
        ' 100 bytes is shorter than a tag, and 1000 zero bytes end without TAG.
        IO.File.WriteAllBytes(tooShort, New Byte(99) {})
        IO.File.WriteAllBytes(untagged, New Byte(999) {})
        ' All three files come in one drop; only the third has a tag, with the title Track 01 and
        ' an album of spaces that the reader trims to empty.
        Dim seen = Dialogs(Sub() Drop(tooShort, untagged, Mp3("Unknown track.mp3", "Track 01", "")))
        Assert.Equal("Unknown track", form.searchbox.Text)
        Assert.Equal({"This file doesn't contain album name or title, Type song Title,Album name and press enter."}, seen)
        Assert.Null(Worker())
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutDialog()
        ' The About form has no msgbox_text field, so Dialogs records its caption.
        Assert.Equal({"About Lyric Grabr"}, Dialogs(Sub() Raise(form.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.LinkLabel1.Links(0)))))
    End Sub

    ' The first click clears the placeholder; a later click keeps typed text and brings back what
    ' MouseLeave saved only into an empty box.
    <Fact>
    Public Sub SearchBoxPlaceholderClearsOnFirstClick()
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        ' At start the box holds the placeholder, which this first click empties.
        Raise(form.searchbox, "OnMouseClick", click)
        Assert.Equal("", form.searchbox.Text)
        form.searchbox.Text = "Paper Lanterns"
        ' MouseLeave saves the text typed so far.
        Raise(form.searchbox, "OnMouseLeave", EventArgs.Empty)
        form.searchbox.Text = "Paper Lanterns Harbour Lights"
        Raise(form.searchbox, "OnMouseClick", click)
        Assert.Equal("Paper Lanterns Harbour Lights", form.searchbox.Text)
        form.searchbox.Text = ""
        ' Only an empty box gets the saved text back.
        Raise(form.searchbox, "OnMouseClick", click)
        Assert.Equal("Paper Lanterns", form.searchbox.Text)
    End Sub

    ' The worker waits on the UI thread, which doesn't run its messages, until the window closes.
    <Fact>
    Public Sub ClosingDuringSearchEndsTheWorker()
        form.searchbox.Text = "Paper Lanterns Harbour Lights"
        Raise(form.searchbox, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        ' Dialogs closes any dialog that closing shows, and waits until the worker is gone.
        Dialogs(Sub() form.Close())
        Assert.False(Worker().IsAlive)
        ' The And is nonzero when either abort flag is set, so the worker was stopped by an abort
        ' rather than by finishing.
        Assert.NotEqual(0, Worker().ThreadState And (Threading.ThreadState.AbortRequested Or Threading.ThreadState.Aborted))
    End Sub

    ' Once a text is not found, later searches stay blocked.
    <Fact>
    Public Sub FindMyTextGivesTheIndexOrMinusOne()
        form.lyricbox.Text = "Paper lanterns on the water"
        form.lyricbox.Visible = True
        ' "Paper " is 6 characters and "lanterns " is 9, so "on the" starts at index 15.
        Assert.Equal(15, form.FindMyText("on the", 0, -1))
        Assert.Equal(-1, form.FindMyText("river", 0, -1))
        ' Paper starts at index 0, yet the miss on river just before still blocks this search.
        Assert.Equal(-1, form.FindMyText("Paper", 0, -1))
    End Sub
End Class
