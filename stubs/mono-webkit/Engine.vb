' Part of the stand-in browser engine (see WebBrowser.vb). It renders nothing: it fetches the page
' (about:blank, a file, or http/https) and shows the page's text, read-only, in a text view inside
' the WebBrowser, keeps the history and raises the load events. It serves as the browser, its
' navigation and window, and the document with its root element and body.
Namespace Mono.WebKit

    Friend Class Engine

        Private relay As Relay
        Private host As Control
        Private view As TextBox
        ' Each entry is {url, html}; html is Nothing for a page that is fetched on each visit.
        Private hist As New List(Of String())
        Private pos As Integer = -1
        Private loadId As Integer
        Private html As String = ""

        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler

        Public Sub New(owner As Relay)
            relay = owner
        End Sub

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            host = Control.FromHandle(handle)
            view = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .BackColor = Drawing.SystemColors.Window}
            ' A click into the page raises the WebBrowser's own GotFocus, as on Windows, while the
            ' view keeps the focus for selecting and copying.
            AddHandler view.GotFocus, Sub() host.GetType().GetMethod("OnGotFocus", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(host, {EventArgs.Empty})
            host.Controls.Add(view)
            ' An undisposed WebBrowser's finalizer would call Shutdown through the proxy, which Mono
            ' can't invoke on its finalizer thread at exit; Shutdown has nothing to free anyway.
            GC.SuppressFinalize(host)
            Return True
        End Function

        Public Sub Go(url As String)
            Visit(url, Nothing)
        End Sub

        Private Sub Visit(url As String, page As String)
            hist.RemoveRange(pos + 1, hist.Count - pos - 1)
            hist.Add({New Uri(url).ToString(), page})
            OpenEntry(hist.Count - 1, True)
        End Sub

        ' Loads the entry off the UI thread; the events follow on the UI thread, after Go returned.
        Private Sub OpenEntry(i As Integer, events As Boolean)
            pos = i
            loadId += 1
            Dim id As Integer = loadId
            Dim u As String = hist(i)(0)
            Dim h As String = hist(i)(1)
            Threading.ThreadPool.QueueUserWorkItem(
                Sub()
                    If h Is Nothing Then h = Fetch(u)
                    Try
                        host.BeginInvoke(New MethodInvoker(Sub() If id = loadId Then Show(u, h, events)))
                    Catch ex As InvalidOperationException
                        ' The WebBrowser's window is gone: there is nothing left to show the page in.
                    End Try
                End Sub)
        End Sub

        Private Shared Function Fetch(u As String) As String
            Try
                Dim uri As New Uri(u)
                If uri.Scheme = "about" Then Return ""
                If uri.IsFile Then Return IO.File.ReadAllText(uri.LocalPath, Text.Encoding.UTF8)
                Dim rq As Net.WebRequest = Net.WebRequest.Create(uri)
                rq.Timeout = 15000
                Using rs As Net.WebResponse = rq.GetResponse(), sr As New IO.StreamReader(rs.GetResponseStream(), Text.Encoding.UTF8)
                    Return sr.ReadToEnd()
                End Using
            Catch ex As Global.System.Exception
                Dim t As String = Net.WebUtility.HtmlEncode(u)
                Return "<html><head><title>" & t & "</title></head><body>This page can't be opened: " & t & "<br>" & Net.WebUtility.HtmlEncode(ex.Message) & "</body></html>"
            End Try
        End Function

        Private Sub Show(u As String, h As String, events As Boolean)
            Url = u
            html = h
            view.Text = InnerText
            If Not events Then Return
            RaiseEvent LoadStarted(Me, New LoadStartedEventArgs(u, ""))
            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(u))
            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(u))
            ' Mono builds the document, and with it DocumentTitle, only when it is read.
            Dim d As Object = DirectCast(host, Global.System.Windows.Forms.WebBrowser).Document
        End Sub

        Public Function Back() As Boolean
            If CanGoBack Then OpenEntry(pos - 1, True)
            Return CanGoBack
        End Function

        Public Function Forward() As Boolean
            If CanGoForward Then OpenEntry(pos + 1, True)
            Return CanGoForward
        End Function

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return pos > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return pos < hist.Count - 1
            End Get
        End Property

        ' Mono's WebBrowser calls this on Refresh, and also each time it is enabled or disabled, as
        ' a modal dialog does. As on Windows, a refresh raises no load events; the page stays
        ' readable meanwhile, though Mono's Refresh drops its document until a load finishes.
        Public Sub Reload([option] As ReloadOption)
            GetType(WebBrowserBase).GetField("documentReady", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(host, True)
            If pos >= 0 Then OpenEntry(pos, False)
        End Sub

        ' The browser, its navigation, its window and the document are all this engine.
        Public ReadOnly Property Navigation As INavigation
            Get
                Return relay.GetTransparentProxy()
            End Get
        End Property

        Public ReadOnly Property Window As IWindow
            Get
                Return relay.GetTransparentProxy()
            End Get
        End Property

        Public ReadOnly Property Document As IDocument
            Get
                Return relay.GetTransparentProxy()
            End Get
        End Property

        Public ReadOnly Property DocumentElement As IElement
            Get
                Return relay.GetTransparentProxy()
            End Get
        End Property

        Public ReadOnly Property Body As IElement
            Get
                Return relay.GetTransparentProxy()
            End Get
        End Property

        ' Absolute, or Nothing before the first load.
        Public Property Url As String

        Public ReadOnly Property Title As String
            Get
                Return Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(html, "(?is)<title[^>]*>(.*?)</title>").Groups(1).Value).Trim()
            End Get
        End Property

        ' The page's html; setting it (DocumentText) shows that html as the page at about:blank.
        Public Property OuterHTML As String
            Get
                Return html
            End Get
            Set(value As String)
                Visit("about:blank", value)
            End Set
        End Property

        ' The body's text with its tags removed; a <br> or </br> gives a line break.
        Public ReadOnly Property InnerText As String
            Get
                Dim b As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(html, "(?is)<body[^>]*>(.*)</body>")
                Dim t As String = If(b.Success, b.Groups(1).Value, html)
                t = Text.RegularExpressions.Regex.Replace(t, "(?i)</?br\s*/?>", vbCrLf)
                t = Text.RegularExpressions.Regex.Replace(t, "(?is)<(script|style)\b.*?</\1\s*>|<[^>]*>", "")
                Return Net.WebUtility.HtmlDecode(t)
            End Get
        End Property

    End Class

End Namespace
