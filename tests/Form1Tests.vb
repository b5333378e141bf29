' Drives the real Form1 under Xvfb, with the stand-in browser engine, in a temporary folder that
' holds its own bookmark.xml and pages; http pages are served from 127.0.0.1.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' A new folder under the temp path, made once for the whole class; every page, the bookmark
    ''' file and the http server's files live here.
    ''' </summary>
    Private Shared ReadOnly dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ebrowser-tests-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' Shared fields initialize in textual order, so dir already exists when Serve starts handing
    ''' out its files.
    ''' </summary>
    Private Shared ReadOnly web As String = Serve()
    ''' <summary>
    ''' The address the strip browser WebBrowser2 must show at start and again after its close
    ''' button.
    ''' </summary>
    Private Const Strip As String = "http://ads.sample-portal.example/"
    ''' <summary>
    ''' The opening of bookmark.xml exactly as Form1 must keep it; the assertions below compare
    ''' whole file texts that start with it.
    ''' </summary>
    Private Const Head As String = "<?xml version=""1.0""?>" & vbCrLf & "<Root>"
    Private ReadOnly f As Form1
    ''' <summary>
    ''' An instance initializer, so it runs before the constructor for each test and rewrites
    ''' home.html each time.
    ''' </summary>
    Private ReadOnly home As String = Page("home.html", "Home", "home")

    Public Sub New()
        ' Form1 reads and writes bookmark.xml by its relative name, so the current directory must
        ' point at dir before the file is written and before the form is made.
        Environment.CurrentDirectory = dir
        ' Seeds a Root with one folder, news, holding A, followed by B and C directly under Root.
        IO.File.WriteAllText("bookmark.xml", Head & vbCrLf & "<news>" & vbCrLf & Mark("A", web & "a.html") & "</news>" & vbCrLf & Mark("B", web & "b.html") & Mark("C", web & "c.html") & "</Root>" & vbCrLf)
        ' Settings are set before Form1 is created because its load reads them; pl1 = 15 and pt1 =
        ' 10 become Left and Top, giving the bounds (15, 10, 760, 650) that the first test checks.
        Settings.HP = home
        Settings.w1 = 760
        Settings.h1 = 650
        Settings.pt1 = 10
        Settings.pl1 = 15
        f = New Form1
        f.Show()
        ' The constructor returns only once the home page has loaded and its address shows in
        ' TextBox1.
        WaitFor(Function() f.TextBox1.Text = home)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ClosingSavesSizeAndPosition already closes the form, so Close runs only when it is still
        ' open.
        If Not f.IsDisposed Then f.Close()
        ' On a ".pdf" address every message rearms the copy timer, the last ones while the window
        ' is destroyed; stopped here, it can't tick into the next test.
        f.Timer1.Stop()
        ' Clears the default Form2 instance so that the next test's lookup window is a new one.
        Global.E_browser.My.MyProject.Forms.Form2 = Nothing
    End Sub

    Private Shared Function Settings() As Global.E_browser.My.MySettings
        Return Global.E_browser.My.Settings
    End Function

    Private Shared Function Form2() As Form2
        Return Global.E_browser.My.MyProject.Forms.Form2
    End Function

    ' Writes a page into the folder and gives its file address.
    Private Shared Function Page(name As String, title As String, body As String) As String
        ' Overwrites any file of that name, which lets a test change a page and then reload it.
        Dim path As String = IO.Path.Combine(dir, name)
        IO.File.WriteAllText(path, "<html><head><title>" & title & "</title></head><body>" & body & "</body></html>")
        Return New Uri(path).ToString()
    End Function

    Private Shared Function Mark(title As String, url As String) As String
        ' Builds one bookmark exactly as Form1 writes it, so the same text serves both to seed the
        ' file and to compare against it.
        Return "<bookmark>" & vbCrLf & "<title>" & title & "</title>" & vbCrLf & "<url>" & url & "</url>" & vbCrLf & "</bookmark>" & vbCrLf
    End Function

    ' Serves the folder's files on a free port of 127.0.0.1 and gives the base address.
    Private Shared Function Serve() As String
        ' Port 0 makes the system pick a free port; the listener is stopped right away and only
        ' its number is reused.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim base As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Dim l As New Net.HttpListener
        l.Prefixes.Add(base)
        l.Start()
        Dim t As New Threading.Thread(
            Sub()
                Do
                    ' Requests are served one at a time; the path after "/" names a file in dir,
                    ' and a query such as "?x=1&y=2" is not part of AbsolutePath, so q.html is
                    ' served.
                    Dim c As Net.HttpListenerContext = l.GetContext()
                    Dim b As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(dir, c.Request.Url.AbsolutePath.TrimStart("/"c)))
                    c.Response.OutputStream.Write(b, 0, b.Length)
                    c.Response.Close()
                Loop
            End Sub)
        ' A background thread, so GetContext blocking forever does not keep the process alive.
        t.IsBackground = True
        t.Start()
        Return base
    End Function

    Private Shared Sub WaitFor(cond As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Pumps messages while polling, because the engine's load events reach the form by
        ' BeginInvoke on this UI thread; it gives up after 10 seconds.
        Do Until cond() OrElse sw.ElapsedMilliseconds > 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' One last check after the wait, so a timeout fails the test here.
        Assert.True(cond())
    End Sub

    ' Raises a control's event as a user's key press or drop does.
    Private Shared Sub Fire(c As Control, name As String, e As EventArgs)
        ' Calls the protected On… method by name, such as "OnKeyDown" or "OnDragDrop", with the
        ' given event data.
        c.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    Private Sub Open(url As String)
        f.WebBrowser1.Navigate(New Uri(url))
        ' Form1 puts the address into TextBox1 once the page has loaded, so this marks the end of
        ' the navigation.
        WaitFor(Function() f.TextBox1.Text = url)
    End Sub

    ' Answers the next modal dialog (Form3 or a message box) when it shows.
    Private Shared Sub Answer(reply As Action(Of Form))
        ' A forms timer keeps ticking inside the modal message loop, while the click that opened
        ' the dialog has not yet returned; so Answer must be called before that click.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each d As Form In Application.OpenForms
                    ' Answers the first visible modal form it finds, and stopping the timer first
                    ' makes sure it answers only once.
                    If d.Modal AndAlso d.Visible Then
                        t.Stop()
                        reply(d)
                        Exit For
                    End If
                Next
            End Sub
        t.Start()
    End Sub

    Private Shared Sub Name(text As String)
        Answer(Sub(d)
                   ' Per Form3, OK copies TextBox1 back into Form1.TextBox2, which Form1 takes as
                   ' the new name.
                   DirectCast(d, Form3).TextBox1.Text = text
                   DirectCast(d, Form3).Button1.PerformClick()
               End Sub)
    End Sub

    Private Function Node(text As String) As TreeNode
        ' Searches only two levels, Root's children and theirs, and returns the first match by
        ' text or Nothing.
        For Each n As TreeNode In f.TreeView1.Nodes(0).Nodes
            If n.Text = text Then Return n
            For Each c As TreeNode In n.Nodes
                If c.Text = text Then Return c
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function Bookmarks() As String
        Return IO.File.ReadAllText("bookmark.xml")
    End Function

    <Fact>
    Public Sub StartOpensSavedBoundsAndLoadsHomeAndStrip()
        Assert.Equal(New Rectangle(15, 10, 760, 650), f.Bounds)
        Assert.Equal("Home", f.WebBrowser1.DocumentTitle)
        ' The strip loads by itself, so it is waited for instead of being asserted at once.
        WaitFor(Function() f.WebBrowser2.Url IsNot Nothing AndAlso f.WebBrowser2.Url.ToString() = Strip)
    End Sub

    <Fact>
    Public Sub EnterOpensAnAddressOrShowsTextAsPage()
        Page("p1.html", "Page One", "one")
        Dim url As String = web & "p1.html"
        f.TextBox1.Text = url
        Fire(f.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        WaitFor(Function() f.TextBox1.Text = url AndAlso f.WebBrowser1.DocumentTitle = "Page One")

        ' Text that holds a line break is not an address; Form1 shows it as a page at about:blank,
        ' and its body text must come back line for line.
        f.TextBox1.Text = "first line" & vbCrLf & "second line"
        Fire(f.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        WaitFor(Function() f.TextBox1.Text = "about:blank")
        Assert.Equal("first line" & vbCrLf & "second line", f.WebBrowser1.Document.Body.InnerText)
    End Sub

    <Fact>
    Public Sub DropOpensFilesShortcutsAddressesAndShowsText()
        Dim target As String = Page("target.html", "Target", "target")
        Dim url As String = IO.Path.Combine(dir, "t.url")
        IO.File.WriteAllText(url, "[InternetShortcut]" & vbCrLf & "URL=" & target & vbCrLf)
        Dim lnk As String = IO.Path.Combine(dir, "t.lnk")
        Dim path As Byte() = Text.Encoding.UTF8.GetBytes(New Uri(target).LocalPath)
        Using w As New IO.BinaryWriter(IO.File.Create(lnk))
            ' Shell Link header with HasLinkInfo, then a LinkInfo with a VolumeID and the local path.
            w.Write(&H4C)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            w.Write(2)
            ' 52 zero bytes fill the header: 4 + 16 + 4 + 52 = 76, where the LinkInfo starts
            ' because flag 1 (an item id list) is not set.
            w.Write(New Byte(51) {})
            ' LinkInfo size, header size 0x1C, flags 1, VolumeID at 0x1C, local base path at 0x2D,
            ' no network part, suffix right after the path, then the VolumeID itself; the stub
            ' reads the path offset at +16 and the suffix offset at +24.
            For Each n As Integer In {&H2D + path.Length + 2, &H1C, 1, &H1C, &H2D, 0, &H2D + path.Length + 1, &H11, 3, 0, &H10}
                w.Write(n)
            Next
            ' An empty volume label at 0x1C + 0x10 = 0x2C, so the path begins at 0x2D.
            w.Write(CByte(0))
            w.Write(path)
            ' One zero ends the path and one more is the empty common suffix, so the target is
            ' just the path.
            w.Write(New Byte(1) {})
        End Using
        Dim other As String = Page("other.html", "Other", "other")
        For Each file As String In {lnk, other, url}
            Fire(f.TextBox1, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            ' A dropped .lnk or .url opens its target, and any other file opens itself.
            Dim expected As String = If(file = other, other, target)
            WaitFor(Function() f.TextBox1.Text = expected)
            ' Going to about:blank between drops makes sure the next wait sees a new address.
            f.WebBrowser1.Navigate("about:blank")
            WaitFor(Function() f.TextBox1.Text = "about:blank")
        Next

        ' A dropped address is opened as it is, even when it names a shortcut file.
        Fire(f.TextBox1, "OnDragDrop", New DragEventArgs(New DataObject(web & "t.url"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        WaitFor(Function() f.TextBox1.Text = web & "t.url")

        ' Seeded so the test can show that dropping text leaves the clipboard empty.
        Clipboard.SetText("kept")
        Fire(f.TextBox1, "OnDragDrop", New DragEventArgs(New DataObject("dropped words"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        WaitFor(Function() f.TextBox1.Text = "about:blank")
        Assert.Equal("dropped words", f.WebBrowser1.Document.Body.InnerText)
        Assert.Equal("", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub BackForwardRefreshHomeFollowHistory()
        Dim one As String = Page("one.html", "One", "one")
        Dim two As String = Page("two.html", "Two", "two")
        ' Only the home page is in the history, so Back starts disabled.
        Assert.False(f.ToolStripButton1.Enabled)
        Open(one)
        Open(two)
        Assert.True(f.ToolStripButton1.Enabled)
        Assert.False(f.ToolStripButton2.Enabled)
        f.ToolStripButton1.PerformClick()
        WaitFor(Function() f.TextBox1.Text = one AndAlso f.ToolStripButton2.Enabled)
        f.ToolStripButton2.PerformClick()
        WaitFor(Function() f.TextBox1.Text = two AndAlso Not f.ToolStripButton2.Enabled)

        ' The engine fetches a page again on every visit; Refresh raises no load events, so the
        ' wait is on the changed body text.
        Page("two.html", "Two", "changed")
        f.ToolStripButton3.PerformClick()
        WaitFor(Function() f.WebBrowser1.Document.Body.InnerText = "changed")
        f.ToolStripButton4.PerformClick()
        WaitFor(Function() f.TextBox1.Text = home)
    End Sub

    <Fact>
    Public Sub PasteShowsClipboardAsPageAndEmptiesIt()
        Clipboard.SetText("pasted" & vbCrLf & "text")
        f.ToolStripButton7.PerformClick()
        WaitFor(Function() f.TextBox1.Text = "about:blank")
        Assert.Equal("pasted" & vbCrLf & "text", f.WebBrowser1.Document.Body.InnerText)
        Assert.Equal("", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub SetHomeKeepsTheCurrentAddress()
        Dim one As String = Page("one.html", "One", "one")
        Open(one)
        ' ToolStripMenuItem1 saves the address now showing as the home page setting.
        f.ToolStripMenuItem1.PerformClick()
        Assert.Equal(one, Settings.HP)
    End Sub

    <Fact>
    Public Sub TreeShowsRootFoldersAndTitlesAndOpensAPick()
        f.ToolStripButton5.PerformClick()
        Assert.True(f.TreeView1.Visible)
        Dim root As TreeNode = f.TreeView1.Nodes(0)
        Assert.Equal("Root", root.Text)
        Assert.Equal({"news", "B", "C"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal("A", root.Nodes(0).Nodes(0).Text)

        ' B points at b.html, which is written here so that following the pick finds a page.
        Page("b.html", "Bee", "bee")
        ' Picking a bookmark opens it and hides the tree.
        f.TreeView1.SelectedNode = Node("B")
        WaitFor(Function() f.TextBox1.Text = web & "b.html")
        Assert.False(f.TreeView1.Visible)

        f.ToolStripButton5.PerformClick()
        f.Button5.PerformClick()
        Assert.False(f.TreeView1.Visible)
    End Sub

    <Fact>
    Public Sub AddBookmarkAddsThePageAndNumbersATakenTitle()
        Page("p.html", "Page", "p")
        Open(web & "p.html")
        f.ToolStripButton6.PerformClick()
        ' With nothing picked, Add appends to the end of Root, and a title already taken is
        ' numbered: "Page", then "Page (2)".
        f.Button4.PerformClick()
        Assert.EndsWith(Mark("C", web & "c.html") & Mark("Page", web & "p.html") & "</Root>" & vbCrLf, Bookmarks())
        f.Button4.PerformClick()
        Assert.EndsWith(Mark("Page", web & "p.html") & Mark("Page (2)", web & "p.html") & "</Root>" & vbCrLf, Bookmarks())
        f.TreeView1.SelectedNode = Node("news")
        ' With a folder picked, the new bookmark goes at the end of that folder; the number keeps
        ' counting across the whole file, giving "(3)".
        f.Button4.PerformClick()
        Assert.Contains(Mark("A", web & "a.html") & Mark("Page (3)", web & "p.html") & "</news>", Bookmarks())

        ' A title and an address with "&" are written as XML text, so the tree still loads.
        Page("q.html", "Q & A", "q")
        ' Served as q.html, since the query string is not part of the served path.
        Open(web & "q.html?x=1&y=2")
        f.TreeView1.SelectedNode = Node("C")
        f.Button4.PerformClick()
        f.TreeView1.SelectedNode = Node("Q & A")
        f.Button4.PerformClick()
        Assert.Contains(Mark("C", web & "c.html") & Mark("Q &amp; A", web & "q.html?x=1&amp;y=2") & Mark("Q &amp; A (2)", web & "q.html?x=1&amp;y=2"), Bookmarks())
    End Sub

    <Fact>
    Public Sub MakeDirectoryAddsAFolderAndNumbersATakenName()
        f.ToolStripButton6.PerformClick()
        ' The answer is armed before Button6 opens the name dialog.
        Name("docs")
        f.Button6.PerformClick()
        Assert.StartsWith(Head & vbCrLf & "<docs>" & vbCrLf & "</docs>" & vbCrLf & "<news>", Bookmarks())
        Assert.Equal("docs", f.TreeView1.SelectedNode.Text)

        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
        Name("docs")
        f.Button6.PerformClick()
        ' A folder name already taken gets "_2", and this one is placed before docs.
        Assert.StartsWith(Head & vbCrLf & "<docs_2>" & vbCrLf & "</docs_2>" & vbCrLf & "<docs>", Bookmarks())

        f.TreeView1.SelectedNode = Node("C")
        Name("later")
        f.Button6.PerformClick()
        Assert.Contains("</news>" & vbCrLf & "<later>" & vbCrLf & "</later>" & vbCrLf & Mark("B", web & "b.html") & Mark("C", web & "c.html"), Bookmarks())

        ' A name that is no XML name is encoded, so the file stays valid.
        f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
        Name("my docs")
        f.Button6.PerformClick()
        ' A space is no XML name character, so it is encoded as _x0020_.
        Assert.Equal("my_x0020_docs", f.TreeView1.SelectedNode.Text)

        Dim before As String = Bookmarks()
        ' Cancel leaves the name "" and nothing is written.
        Answer(Sub(d) DirectCast(d, Form3).Button2.PerformClick())
        f.Button6.PerformClick()
        Assert.Equal(before, Bookmarks())
    End Sub

    <Fact>
    Public Sub RenameDeleteUpDownEditTheFile()
        f.ToolStripButton5.PerformClick()
        f.Button4.PerformClick()
        ' Opening the tree with ToolStripButton5 turns Button4 into Rename; Button6 then deletes,
        ' Button7 moves up and Button8 moves down.
        Assert.Equal("Rename", f.Button4.Text)

        f.TreeView1.SelectedNode = Node("B")
        Name("D")
        f.Button4.PerformClick()
        Dim news As String = "<news>" & vbCrLf & Mark("A", web & "a.html") & "</news>" & vbCrLf
        Assert.Equal(Head & vbCrLf & news & Mark("D", web & "b.html") & Mark("C", web & "c.html") & "</Root>" & vbCrLf, Bookmarks())

        f.TreeView1.SelectedNode = Node("C")
        f.Button7.PerformClick()
        Assert.Equal(Head & vbCrLf & news & Mark("C", web & "c.html") & Mark("D", web & "b.html") & "</Root>" & vbCrLf, Bookmarks())
        f.Button8.PerformClick()
        Assert.Equal(Head & vbCrLf & news & Mark("D", web & "b.html") & Mark("C", web & "c.html") & "</Root>" & vbCrLf, Bookmarks())

        ' Down stops at the end of Root.
        f.TreeView1.SelectedNode = Node("C")
        f.Button8.PerformClick()
        f.TreeView1.SelectedNode = Node("news")
        ' news moves past D, then past C, and the third press finds it last and leaves it there.
        For i As Integer = 1 To 3
            f.Button8.PerformClick()
        Next
        Assert.Equal(Head & vbCrLf & Mark("D", web & "b.html") & Mark("C", web & "c.html") & news & "</Root>" & vbCrLf, Bookmarks())

        f.TreeView1.SelectedNode = Node("news")
        f.Button6.PerformClick()
        Assert.Equal(Head & vbCrLf & Mark("D", web & "b.html") & Mark("C", web & "c.html") & "</Root>" & vbCrLf, Bookmarks())
        f.TreeView1.SelectedNode = Node("D")
        f.Button6.PerformClick()
        Assert.Equal(Head & vbCrLf & Mark("C", web & "c.html") & "</Root>" & vbCrLf, Bookmarks())

        ' Edits touch only the picked item, though its text stands in other items too.
        IO.File.WriteAllText("bookmark.xml", Head & vbCrLf & Mark("home", web) & Mark("page", web & "docs/page.html") & "<docs>" & vbCrLf & "</docs>" & vbCrLf & "</Root>" & vbCrLf)
        f.ToolStripButton5.PerformClick()
        ' Closing and opening the tree again reloads it from the file just written.
        f.ToolStripButton5.PerformClick()
        f.Button4.PerformClick()
        f.TreeView1.SelectedNode = Node("page")
        Name("P")
        f.Button4.PerformClick()
        f.TreeView1.SelectedNode = Node("docs")
        f.Button6.PerformClick()
        f.TreeView1.SelectedNode = Node("home")
        f.Button6.PerformClick()
        Assert.Equal(Head & vbCrLf & Mark("P", web & "docs/page.html") & "</Root>" & vbCrLf, Bookmarks())
    End Sub

    <Fact>
    Public Sub PdfPageTellsToCopyByHandThenACopyOpensTheLookup()
        Dim told As Boolean = False
        Answer(Sub(d)
                   told = True
                   d.Close()
               End Sub)
        ' The .pdf address makes Form1 show a message box, which the answer set up above closes.
        Open(Page("doc.pdf", "Doc", "apple pie"))
        WaitFor(Function() told)

        ' Timer1 watches the clipboard, and a copied word opens Form2 on a lookup address built
        ' from that word.
        Clipboard.SetText("apple")
        WaitFor(Function() Form2.Visible AndAlso Form2.WebBrowser1.Url IsNot Nothing AndAlso Form2.WebBrowser1.Url.ToString() = "http://eow.alc.co.jp/apple/UTF-8/")
    End Sub

    <Fact>
    Public Sub TranslateSendsThePageTextWhenTheClipboardIsEmpty()
        Open(Page("words.html", "Words", "good morning"))
        ' An empty clipboard makes Translate send the page's own text instead.
        Clipboard.SetDataObject(New DataObject())
        f.Button2.PerformClick()
        WaitFor(Function() Form2.Visible AndAlso Form2.WebBrowser1.Url IsNot Nothing AndAlso Form2.WebBrowser1.Url.ToString() = "http://translate.google.co.jp/#en|ja|good morning")
        ' Button9 swaps the language pair in the translate address.
        f.Button9.PerformClick()
        WaitFor(Function() Form2.WebBrowser1.Url IsNot Nothing AndAlso Form2.WebBrowser1.Url.ToString() = "http://translate.google.co.jp/#ja|en|good morning")
    End Sub

    <Fact>
    Public Sub OtherPageWidensTheStripAndCloseNarrowsIt()
        WaitFor(Function() f.WebBrowser2.Url IsNot Nothing)
        f.WebBrowser2.Navigate(New Uri(Page("ad.html", "Ad", "ad")))
        ' Leaving the strip address shows Button10 and widens the strip to the form's width.
        WaitFor(Function() f.Button10.Visible)
        Assert.Equal(f.Width, f.WebBrowser2.Width)
        f.Button10.PerformClick()
        Assert.False(f.Button10.Visible)
        ' Closing sets the strip back to 138 wide and sends it back to its own address.
        Assert.Equal(138, f.WebBrowser2.Width)
        WaitFor(Function() f.WebBrowser2.Url.ToString() = Strip)
    End Sub

    <Fact>
    Public Sub ClosingSavesSizeAndPosition()
        f.SetBounds(20, 30, 700, 600)
        f.Close()
        ' Closing stores Left and Top in pl1 and pt1, the size in w1 and h1, and Form2's size in
        ' w2 and h2.
        Assert.Equal({20, 30, 700, 600, Form2.Width, Form2.Height}, {Settings.pl1, Settings.pt1, Settings.w1, Settings.h1, Settings.w2, Settings.h2})
    End Sub
End Class
