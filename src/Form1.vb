''' <summary>
''' Runs a browser whose WebBrowser1 shows pages, dropped files, or typed and pasted text that
''' html_make wraps into HTML, beside a WebBrowser2 strip that widens over the page for any but its
''' two fixed pages. WndProc arms Timer1, which copies the page selection and, when the clipboard
''' text changes, opens Form2 near the mouse with a lookup page. Bookmark handlers edit bookmark.xml
''' as plain text by string search, rewrite it, and rebuild TreeView1 through bookmark_make.
''' Handlers pass state through form fields: str_main and str carry html_make's input and output,
''' bkmk_sts decides whether node selection navigates, and ad_sts routes back and forward.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Called from FormClosing after the page is blanked, to ask COM to unload libraries no longer
    ''' in use.
    ''' </summary>
    Declare Sub CoFreeUnusedLibraries Lib "ole32.dll" ()
    ''' <summary>
    ''' Text under consideration for lookup or translation: the clipboard text read by Timer1, the
    ''' page's inner text when Button2 or Button9 find the clipboard empty, or the stripped body
    ''' from source_to_txt.
    ''' </summary>
    Dim selectedText As String
    ''' <summary>
    ''' Text already looked up. Timer1 opens the popup only when the clipboard differs from it; Load
    ''' seeds it with the clipboard, so text present at start never pops up by itself.
    ''' </summary>
    Dim selectedText2 As String
    ''' <summary>
    ''' 1 means a copy check is pending for Timer1; WndProc sets it and Timer1 returns it to 0 once
    ''' the clipboard text changes. It starts at -1, which Timer1 treats like 0.
    ''' </summary>
    Dim sts As Integer = -1
    ''' <summary>
    ''' 0 is browse mode, where selecting a tree node opens its bookmark; 1, set by the add button
    ''' and by Edit, makes selection only pick a target. Every hide path puts it back to 0.
    ''' </summary>
    Dim bkmk_sts As Integer = 0
    ''' <summary>
    ''' Plain text handed to html_make; its CRLF pairs become line breaks in the built page.
    ''' </summary>
    Dim str_main As String
    ''' <summary>
    ''' Page built by html_make and read by callers right after the call; the drag-drop handler also
    ''' uses it briefly for the dropped text.
    ''' </summary>
    Dim str As String

    ''' <summary>
    ''' 1 while WebBrowser2 is widened over the page by web2_open, 0 while it is the narrow strip
    ''' after web2_close; SizeChanged and the back and forward buttons branch on it.
    ''' </summary>
    Dim ad_sts As Integer = 0


#Region "text to html"
    ''' <summary>
    ''' Builds a whole XHTML page in str from str_main: CRLF pairs become &lt;/br&gt;, and the text
    ''' goes into a body styled 11pt with 150% line height. The text is inserted unescaped, so
    ''' markup in it is rendered. Example: "a" &amp; CRLF &amp; "b" gives a body of a&lt;/br&gt;b.
    ''' </summary>
    Public Sub html_make()
        ' Only CRLF pairs are replaced; a lone LF stays and renders as a space. This changes
        ' str_main itself, so a second call finds no CRLF left.
        str_main = str_main.Replace(Chr(13) & Chr(10), "</br>")
        str = "<!DOCTYPE html PUBLIC -//W3C//DTD XHTML 1.0 Transitional//EN http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd>"
        str += "<html xmlns=http://www.w3.org/1999/xhtml>"

        str += "<head>                   <meta http-equiv=Content-Type content=text/html; charset=utf-8/>"
        str += "<title></title></head>"
        str += "<body style='font-size:11pt ; line-height:150%'>"
        str += str_main
        str += "</body></html>"

    End Sub
#End Region

#Region "textbox drag&drop"
    ''' <summary>
    ''' Routes a drop: a file list navigates to the first file or, for a shortcut, its target; text
    ''' starting with http navigates to it; any other text is shown as a page built by html_make.
    ''' </summary>
    Private Sub TextBox1_DragDrop _
                     (ByVal sender As System.Object, _
                      ByVal e As System.Windows.Forms.DragEventArgs) _
                  Handles TextBox1.DragDrop


        ' Both fields get the dropped string, which is Nothing for a file drop; str_main feeds
        ' html_make, and str is tested for the http prefix before html_make replaces it with the
        ' page.
        str_main = e.Data.GetData(GetType(String))
        str = e.Data.GetData(GetType(String))

        ' Read before the format test; F is only indexed inside the file-drop branch.
        Dim F As String() = e.Data.GetData(DataFormats.FileDrop)

        'ファイルの場合

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            ' Only the first dropped file is used. The extension test is case-sensitive, so ".URL"
            ' takes the plain-file branch.
            If F(0).Substring(F(0).Length - 4, 4) = ".url" Or F(0).Substring(F(0).Length - 4, 4) = ".lnk" Then

                ' WScript.Shell is late-bound; CreateShortcut on an existing .lnk or .url file
                ' loads it, and its TargetPath gives the address or path to open.
                Dim WshShell As Object = CreateObject("Wscript.Shell")
                Dim wsh_lnk As Object = WshShell.CreateShortcut(F(0))
                WebBrowser1.Navigate(New System.Uri(wsh_lnk.targetpath))

            Else

                ' Any other file is opened by its path, as a file URI.
                WebBrowser1.Navigate(New System.Uri(F(0)))

            End If

            'テキストの場合

        Else

            ' Len guards Substring against text shorter than four characters; the prefix test also
            ' covers https and is case-sensitive.
            If Len(str) >= 4 AndAlso str.Substring(0, 4) = "http" Then
                WebBrowser1.Navigate(New System.Uri(str))
            Else
                html_make()
                WebBrowser1.DocumentText = str
                ' Replaces the clipboard with an empty data object, so later reads by Timer1 or
                ' the translate buttons find no text.
                Clipboard.SetDataObject(New DataObject())
            End If

        End If
    End Sub

#End Region

#Region "textbox drag&drop ENTER"
    Private Sub TextBox1_DragEnter _
                      (ByVal sender As System.Object, _
                       ByVal e As System.Windows.Forms.DragEventArgs) _
                   Handles TextBox1.DragEnter
        ' Accepting the drag as a copy is what lets DragDrop fire; with the default effect of None
        ' the drop is refused.
        e.Effect = DragDropEffects.Copy
    End Sub
#End Region

#Region "FormClosing"
    ''' <summary>
    ''' Saves window geometry only in the Normal state, so a minimized or maximized size never
    ''' overwrites the stored one; Form2's size is saved with it. Then blanks the page, pumps
    ''' pending messages, and frees unused COM libraries.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case Me.WindowState
            Case FormWindowState.Normal
                My.Settings.w1 = Me.Width
                My.Settings.h1 = Me.Height
                My.Settings.w2 = Form2.Width
                My.Settings.h2 = Form2.Height
                My.Settings.pt1 = Me.Top
                My.Settings.pl1 = Me.Left

            Case FormWindowState.Minimized
            Case FormWindowState.Maximized
        End Select
        WebBrowser1.Navigate("about:blank")
        Application.DoEvents()
        CoFreeUnusedLibraries()

    End Sub
#End Region

#Region "FormLoad"
    ''' <summary>
    ''' Restores the home page and window geometry, sets the clipboard timer to 500 ms, hides the
    ''' bookmark controls until a toolbar button shows them, and loads the strip page.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WebBrowser1.Navigate(New System.Uri(My.Settings.HP))

        'クリップボード 2回目快渡し判断
        ad_sts = 0
        Timer1.Interval = 500
        ' Back and forward start disabled; web1_backforward and web2_backforward enable them once
        ' a history exists.
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        selectedText2 = Clipboard.GetText()
        Me.Width = My.Settings.w1
        Me.Height = My.Settings.h1
        Me.Top = My.Settings.pt1
        Me.Left = My.Settings.pl1
        TreeView1.Visible = False
        Button4.Visible = False
        Button5.Visible = False
        Button6.Visible = False
        Button7.Visible = False
        Button8.Visible = False
        Button10.Visible = False

        ' TextBox4 holds the strip's start page; WebBrowser2_Navigated and Button10 treat that
        ' address as the narrow state.
        TextBox4.Text = "http://ads.sample-portal.example/"
        WebBrowser2.Navigate(New System.Uri(TextBox4.Text))

        'IE11対応
        ' Only the first three characters are compared, e.g. "6.1.7601.65536" gives "6.1". A
        ' two-digit major version gives "10.", which matches no case, so no value is written.
        Dim os As String = Environment.OSVersion.Version.ToString.Substring(0, 3)

        Select Case os
            Case "6.2", "6.1"
                ' The value goes under the current user's FEATURE_BROWSER_EMULATION key, named by
                ' executable file name, so it applies to browser controls in a process with that
                ' name; the number written differs by OS case.
                Dim registry_1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
                registry_1.SetValue("E-browser.exe", 11001)
                registry_1.Close()
            Case "6.0"
                Dim registry_1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
                registry_1.SetValue("E-browser.exe", 9999)
                registry_1.Close()
        End Select


    End Sub
#End Region

#Region "Clipboard"
    ''' <summary>
    ''' Lets the base class handle every message first, then arms Timer1 on message &amp;H21. It
    ''' also arms the timer on each message while TextBox1 ends in .pdf, so a PDF page keeps the
    ''' check pending.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        'クリップボードのシステムメッセージ
        If m.Msg = &H21 Then
            sts = 1
            Timer1.Start()
        End If
        ' Length > 4 keeps Substring in range; an address of exactly ".pdf" is skipped.
        If TextBox1.Text <> "" And TextBox1.Text.Length > 4 Then
            If TextBox1.Text.Substring(TextBox1.Text.Length - 4, 4) = ".pdf" Then
                sts = 1
                Timer1.Start()
            End If
        End If
    End Sub
#End Region

#Region "Timer"
    ''' <summary>
    ''' Does nothing while the left mouse button is held, so a selection being dragged is copied
    ''' only after release; the copy and the popup run only while sts is 1.
    ''' </summary>
    Private Sub Timer1_Tick _
                        (ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
                     Handles Timer1.Tick
        Dim lc As Integer = 0
        If (System.Windows.Forms.Control.MouseButtons And _
        System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If
        If sts = 1 Then '' copy
            ' lc locates the last dot of the address, or 1 for about:blank, so the extension test
            ' below has a position to read from.
            If TextBox1.Text <> "about:blank" Then
                lc = TextBox1.Text.LastIndexOf(".") 'debug用'ネットのコンテキストメニューでコピーした場合、ポジション必要
            Else
                lc = 1
            End If

            If lc > 0 And TextBox1.Text.Length - lc > 4 Then
                If TextBox1.Text.Substring(lc, 4) <> ".pdf" Then
                    ' ExecCommand copy puts WebBrowser1's current selection on the clipboard,
                    ' which the next step reads back.
                    WebBrowser1.Document.ExecCommand("copy", False, Nothing)
                Else

                End If
            End If

            selectedText = Clipboard.GetText()

            ' The timer stops only when the clipboard text differs from selectedText2; while it
            ' matches, each 500 ms tick repeats the copy until it changes.
            If selectedText <> selectedText2 Then
                ' Empty text stops the timer without being recorded, so selectedText2 keeps the
                ' last real lookup and copying that same text again opens nothing.
                If selectedText <> "" Then
                    Form2.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                    Form2.Visible = True
                    ' The borderless popup sits 20 pixels right of and below the cursor and stays
                    ' above other windows.
                    Form2.Top = Control.MousePosition.Y + 20
                    Form2.Left = Control.MousePosition.X + 20
                    Form2.TopMost = True
                    ' EscapeDataString percent-encodes the selection so spaces and slashes stay
                    ' inside one path segment of the lookup address.
                    Form2.WebBrowser1.Navigate(New System.Uri("http://eow.alc.co.jp/" & System.Uri.EscapeDataString(selectedText) & "/UTF-8/"))
                    selectedText2 = selectedText
                End If
                sts = 0
                Timer1.Stop()
            End If

        End If
    End Sub
#End Region

#Region "google transrate"
    ''' <summary>
    ''' Shows Form2 with an English-to-Japanese translation page for selectedText, which is appended
    ''' to the address fragment without escaping; t_flg is set to 1 each time.
    ''' </summary>
    Private Sub google_transrate()
        My.Settings.t_flg = 1
        Form2.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Form2.Visible = True
        Form2.WebBrowser1.Navigate(New System.Uri("http://translate.google.co.jp/#en|ja|" & selectedText))
    End Sub

    ''' <summary>
    ''' Same as google_transrate with the language pair reversed.
    ''' </summary>
    Private Sub google_transrate_j()
        My.Settings.t_flg = 1
        Form2.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Form2.Visible = True
        Form2.WebBrowser1.Navigate(New System.Uri("http://translate.google.co.jp/#ja|en|" & selectedText))
    End Sub

    ''' <summary>
    ''' Uses selectedText as Timer1 last read it, or the whole page's inner text when the clipboard
    ''' is empty; a clipboard emptied by a paste or drop therefore translates the entire page.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Clipboard.GetText() = "" Then
            selectedText = WebBrowser1.Document.Body.InnerText
        End If
        google_transrate()

    End Sub

    ''' <summary>
    ''' Same fallback as Button2, then translates Japanese to English.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Clipboard.GetText() = "" Then
            selectedText = WebBrowser1.Document.Body.InnerText
        End If
        google_transrate_j()
    End Sub

#End Region

#Region "source to txt"
    ''' <summary>
    ''' Strips WebBrowser1's HTML down to body text: keeps what lies between the end of the first
    ''' "&lt;body" tag and the first "&lt;/body&gt;", then removes every angle-bracket span.
    ''' Example: "&lt;body id=x&gt;&lt;p&gt;Hi&lt;/p&gt;&lt;/body&gt;" gives "Hi". Entities such as
    ''' &amp;amp; stay encoded. The result also goes into selectedText2, so Timer1 treats it as
    ''' already looked up.
    ''' </summary>
    Public Sub source_to_txt()
        selectedText = WebBrowser1.DocumentText

        Dim p1 As Integer = 0
        Dim p2 As Integer = 0
        p1 = selectedText.IndexOf("<body")
        ' p2 is the end of the opening body tag, so its attributes are cut away with it.
        p2 = selectedText.IndexOf(">", p1)

        selectedText = selectedText.Substring(p2 + 1, selectedText.Length - p2 - 1)
        p2 = selectedText.IndexOf("</body>")
        selectedText = selectedText.Substring(0, p2)

        ' Each pass removes the first remaining tag; the loop ends when no "<" is left.
        Do
            p1 = selectedText.IndexOf("<")
            If p1 = -1 Then
                Exit Do
            Else
                p2 = selectedText.IndexOf(">", p1)
                selectedText = selectedText.Remove(p1, p2 - p1 + 1)
            End If

        Loop
        selectedText2 = selectedText


    End Sub

#End Region

#Region "Form Size movement"
    ''' <summary>
    ''' WebBrowser1 is kept 65 pixels shorter and 136 pixels narrower than the form, leaving room at
    ''' the right for the strip; Button10 stays 38 pixels from the right edge.
    ''' </summary>
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        'ｗebBrowserコントロールのサイズと位置を変える
        WebBrowser1.Height = Me.Height - 65
        WebBrowser1.Width = Me.Width - 16 - 120

        Button10.Left = Me.Width - 38
        ' While widened (ad_sts = 1) the strip keeps covering the page view.
        If ad_sts = 1 Then
            WebBrowser2.Width = Me.Width
        Else
            ' While narrow, the strip only moves to stay 135 pixels from the right edge; its width
            ' keeps the 138 set by web2_close.
            WebBrowser2.Left = Me.Width - 135
        End If
        WebBrowser2.Height = Me.Height - 62

    End Sub
#End Region

#Region "Forward"
    ''' <summary>
    ''' Forward goes to WebBrowser1 unless the strip is widened and its close button shows, in which
    ''' case the strip's history moves.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Select Case ad_sts
            Case 0
                WebBrowser1.GoForward()

            Case 1
                If Button10.Visible = True Then
                    WebBrowser2.GoForward()
                Else
                    WebBrowser1.GoForward()
                End If

        End Select
    End Sub
#End Region

#Region "web1 backforward"
    ''' <summary>
    ''' Mirrors WebBrowser1's history into the back and forward buttons; called on its history and
    ''' navigation events and when the strip closes, so the buttons return to the main page.
    ''' </summary>
    Public Sub web1_backforward()

        If WebBrowser1.CanGoBack = True Then
            ToolStripButton1.Enabled = True
        Else
            ToolStripButton1.Enabled = False
        End If

        If WebBrowser1.CanGoForward = True Then
            ToolStripButton2.Enabled = True
        Else
            ToolStripButton2.Enabled = False
        End If

    End Sub
#End Region

#Region "web2 backforward"
    ''' <summary>
    ''' Mirrors the strip's history into the same buttons, but only while Button10 shows it is
    ''' widened; while narrow, its history events leave the buttons to WebBrowser1.
    ''' </summary>
    Public Sub web2_backforward()

        If Button10.Visible = True Then

            If WebBrowser2.CanGoBack = True Then
                ToolStripButton1.Enabled = True
            Else
                ToolStripButton1.Enabled = False
            End If

            If WebBrowser2.CanGoForward = True Then
                ToolStripButton2.Enabled = True
            Else
                ToolStripButton2.Enabled = False
            End If

        End If
    End Sub
#End Region

#Region "WebBrowser1_CanGoBackChanged"
    Private Sub WebBrowser1_CanGoBackChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.CanGoBackChanged
        web1_backforward()
    End Sub
#End Region

#Region "Back"
    ''' <summary>
    ''' Back follows the same routing as forward.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Select Case ad_sts
            Case 0
                WebBrowser1.GoBack()

            Case 1
                If Button10.Visible = True Then
                    WebBrowser2.GoBack()
                Else
                    WebBrowser1.GoBack()
                End If

        End Select
    End Sub
#End Region

#Region "WebBrowser1_CanGoForwardChanged"
    Private Sub WebBrowser1_CanGoForwardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.CanGoForwardChanged
        web1_backforward()
    End Sub
#End Region

#Region "WebBrowser1_DocumentCompleted"
    ''' <summary>
    ''' Shows the loaded address in TextBox1, where WndProc and Timer1 look for a .pdf ending, and
    ''' asks the user to copy PDF text by selecting it and using the right-click Copy.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        TextBox1.Text = WebBrowser1.Url.ToString
        If TextBox1.Text.Substring(TextBox1.Text.Length - 4, 4) = ".pdf" Then
            MsgBox("pdfファイルの場合は、｢選択後、右クリック→コピー｣でお願いします。")
        End If
    End Sub
#End Region

#Region "Refresh"
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        WebBrowser1.Refresh()
    End Sub
#End Region

#Region "GoHome"
    ''' <summary>
    ''' Opens the home page saved by the set-home menu item.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        WebBrowser1.Navigate(New System.Uri(My.Settings.HP))
    End Sub
#End Region

#Region "Bookmark"
    ''' <summary>
    ''' Toggles the bookmark tree in browse mode: builds it from the file, places the close and Edit
    ''' buttons next to it and expands Root. A second click hides the tree and all bookmark buttons
    ''' and returns to browse mode.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        If TreeView1.Visible = False Then
            TreeView1.Visible = True
            TreeView1.Left = 112
            ' The tree is built before Button4 is placed, because bookmark_make sets the tree's
            ' height from its item count.
            bookmark_make()

            Button5.Visible = True
            Button5.Left = TreeView1.Width + 92

            Button4.Visible = True
            Button4.Left = 113
            Button4.Top = TreeView1.Top + TreeView1.Height - 42
            Button4.Text = "Edit"
            ' Nodes(0) is the Root node that bookmark_make adds.
            TreeView1.Nodes(0).Expand()
        Else
            TreeView1.Visible = False
            Button4.Visible = False
            Button5.Visible = False
            Button6.Visible = False
            Button7.Visible = False
            Button8.Visible = False
            bkmk_sts = 0
        End If
    End Sub

    ''' <summary>
    ''' Parses bookmark.xml with a forward-only reader into TreeView1: Root holds folders, written
    ''' as elements named after the folder and holding bookmark elements, and bookmarks directly
    ''' under Root. A folder's bookmarks become its child nodes, a Root-level bookmark becomes a
    ''' leaf under Root, and each node shows its title text or folder element name. The tree's
    ''' height and the bookmark buttons' tops are then set from the item count.
    ''' </summary>
    Public Sub bookmark_make()

        Dim xmlr As System.Xml.XmlReader = System.Xml.XmlReader.Create("bookmark.xml")
        Dim top_tn As New TreeNode
        Dim file_tn As TreeNode
        Dim dir_tn As TreeNode
        Dim tg_tn As TreeNode

        Dim dir As String = ""
        ' base_f 1 means the next element starts a new item under Root; Root, a folder's end tag
        ' and a Root-level bookmark's title set it. aft_f becomes 1 at Root and stays 1. mk_f is 1
        ' inside a Root-level bookmark and 0 inside a folder; dir is the open folder's name; cnt
        ' counts Root, folders and bookmarks.
        Dim base_f As Integer = 0
        Dim aft_f As Integer = 0
        Dim mk_f As Integer = 0
        Dim cnt As Integer = 0
        Dim y As Integer = 0

        TreeView1.Nodes.Clear()

        Try
            While xmlr.Read = True

                ' Text and whitespace nodes have an empty LocalName and are skipped; only named
                ' nodes drive the flags.
                If xmlr.LocalName <> "" Then

                    If xmlr.NodeType = System.Xml.XmlNodeType.Element And xmlr.LocalName = "Root" Then

                        tg_tn = New TreeNode
                        tg_tn.Text = "Root"
                        top_tn.Nodes.Add(tg_tn)
                        base_f = 1
                        aft_f = 1
                        cnt = 1

                    Else

                        ' First element of a new item: a bookmark element marks a Root-level
                        ' bookmark, a url element leaves base_f set, and any other name opens a
                        ' folder node.
                        If xmlr.NodeType = System.Xml.XmlNodeType.Element And base_f = 1 And aft_f = 1 Then

                            base_f = 0
                            aft_f = 1
                            If xmlr.LocalName = "bookmark" Then

                                mk_f = 1

                            ElseIf xmlr.LocalName <> "url" Then
                                dir_tn = New TreeNode
                                dir_tn.Nodes.Clear()
                                dir_tn.Text = xmlr.LocalName
                                dir = xmlr.LocalName
                                tg_tn.Nodes.Add(dir_tn)
                                mk_f = 0
                                cnt = cnt + 1
                            Else
                                base_f = 1

                            End If

                        ElseIf aft_f = 1 And xmlr.LocalName = dir Then
                            ' Reached by the folder's end tag, so a new item can start. A folder
                            ' written as a self-closing tag has no end tag and leaves base_f at 0;
                            ' Make Directory writes separate open and close tags.
                            base_f = 1
                            aft_f = 1

                        Else

                            If xmlr.NodeType = System.Xml.XmlNodeType.Element And xmlr.LocalName = "title" Then

                                ' ReadString returns the title text. Inside a folder the title
                                ' becomes a child of the open folder node; at Root level it
                                ' becomes a node directly under Root and re-arms base_f for the
                                ' next item.
                                If mk_f = 0 Then
                                    file_tn = New TreeNode
                                    file_tn.Text = xmlr.ReadString
                                    dir_tn.Nodes.Add(file_tn)
                                    cnt = cnt + 1
                                Else
                                    dir_tn = New TreeNode
                                    dir_tn.Nodes.Clear()
                                    dir_tn.Text = xmlr.ReadString
                                    tg_tn.Nodes.Add(dir_tn)
                                    base_f = 1
                                    aft_f = 1
                                    cnt = cnt + 1
                                End If

                            End If

                        End If

                    End If
                End If
            End While

        Finally
            ' Closes the reader whether or not parsing throws; an exception still leaves the
            ' method, with the tree already cleared.
            xmlr.Close()
        End Try
        ' Root goes into the tree only after the whole file is read.
        TreeView1.Nodes.Add(tg_tn)
        ' Fifteen pixels per item plus a margin. Example: Root, two folders and three bookmarks
        ' give cnt 6, a height of 7 * 15 + 34 = 139, and buttons 97 pixels below the tree's top.
        TreeView1.Height = (cnt + 1) * 15 + 34
        y = TreeView1.Top + TreeView1.Height - 42

        Button4.Top = y
        Button6.Top = y
        Button7.Top = y
        Button8.Top = y

    End Sub
#End Region

#Region "TreeView1_AfterSelect"
    ''' <summary>
    ''' In browse mode, opens the bookmark whose title equals the selected node's text and hides the
    ''' tree; in edit or add mode selection does nothing here. Folder nodes match no title, so the
    ''' tree stays open.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        If bkmk_sts = 0 Then

            If TreeView1.SelectedNode Is Nothing Then
                MsgBox("not select")
                Exit Sub
            End If

            Dim dd As Integer = 0

            Dim xmlr As System.Xml.XmlReader = System.Xml.XmlReader.Create("bookmark.xml")

            While xmlr.Read = True
                If (xmlr.NodeType = System.Xml.XmlNodeType.Element And xmlr.LocalName = "title") Then
                    ' ReadString decodes entities, so the decoded node text compares directly; the
                    ' first equal title wins, and dd stays 1 for the rest of the scan.
                    If TreeView1.SelectedNode.Text = xmlr.ReadString Then
                        dd = 1
                    End If
                End If

                ' The url element follows its title inside the same bookmark, so the first url
                ' after a match is that bookmark's address.
                If xmlr.LocalName = "url" And dd = 1 Then
                    WebBrowser1.Navigate(New System.Uri(xmlr.ReadString()))
                    Exit While
                End If

            End While

            If dd = 1 Then
                TreeView1.Visible = False
                Button4.Visible = False
                Button5.Visible = False
            End If
            xmlr.Close()

        End If
    End Sub
#End Region

#Region "Add Bookmark"
    ''' <summary>
    ''' Opens the tree in add mode with Add and Make Directory buttons; bkmk_sts is set to 1 before
    ''' Root is selected, so that selection does not navigate. A second click hides everything and
    ''' returns to browse mode.
    ''' </summary>
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click

        bkmk_sts = 1

        If TreeView1.Visible = False Then
            TreeView1.Visible = True
            TreeView1.Left = 142
            bookmark_make()
            TreeView1.Nodes(0).Expand()
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            TreeView1.Focus()

            Dim y As Integer = TreeView1.Top + TreeView1.Height - 42

            Button4.Visible = True
            Button4.Left = 143
            Button4.Top = y
            Button4.Text = "Add"

            Button5.Visible = True
            Button5.Left = TreeView1.Width + 123

            Button6.Visible = True
            Button6.Width = 105
            Button6.Text = "Make Directory"
            Button6.Left = 204
            Button6.Top = y

            TreeView1.ExpandAll()

        Else
            TreeView1.Visible = False
            Button4.Visible = False
            Button5.Visible = False
            Button6.Visible = False
            Button7.Visible = False
            Button8.Visible = False
            bkmk_sts = 0
        End If

    End Sub
#End Region

#Region "Bookmark Button操作"
    ''' <summary>
    ''' Does one of three jobs chosen by the button's current label, then rebuilds the tree and
    ''' reselects the affected node by text, or Root when none was set. Add and Rename rewrite
    ''' bookmark.xml as text in the system's default ANSI encoding.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim sel_tt As String = "Root"

        Select Case Button4.Text

            Case "Add"

                'add処理   ;)
                If TreeView1.SelectedNode Is Nothing Then
                    Exit Sub
                End If

                Dim sl As String
                Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)

                sl = sr.ReadToEnd
                sr.Dispose()
                sr.Close()

                Dim strw As String = ""
                Dim tt As String = ""
                Dim tt2 As String = ""

                Dim d1 As Integer
                Dim p3 As Integer
                Dim strc As Integer

                ' tt is the escaped form of the selected node's text, because the file holds
                ' titles escaped by xml_text.
                tt = xml_text(TreeView1.SelectedNode.Text)
                tt2 = WebBrowser1.DocumentTitle

                ' Numbers a title already found anywhere in the file text, starting at 2: if
                ' "News" is present the new one becomes "News (2)", then "News (3)". The test is a
                ' substring search, so a title found inside a longer title or a url also counts.
                strc = 2
                Do
                    If sl.IndexOf(xml_text(tt2)) <> -1 Then
                        tt2 = WebBrowser1.DocumentTitle & " (" & strc & ")"
                        strc = strc + 1
                    End If

                Loop Until sl.IndexOf(xml_text(tt2)) = -1

                ' Bookmark block with title and address escaped; the leading and trailing CRLFs
                ' are collapsed below.
                strw = vbNewLine & "<bookmark>" & vbNewLine & "<title>" & xml_text(tt2)
                strw = strw + "</title>" & vbNewLine & "<url>" & xml_text(WebBrowser1.Url.ToString)
                strw = strw + "</url>" & vbNewLine & "</bookmark>" & vbNewLine

                sel_tt = tt2

                ' Tree nodes are found by their text between title tags, else by their folder tag.
                ' Titles and folder names are kept unique so that this lands on the right item.
                d1 = node_at(sl, tt) + tt.Length

                ' d1 is just past the selected item's text. If "</title>" follows, the selection
                ' is a bookmark and the new block goes right after its "</bookmark>", 11
                ' characters long; for Root it goes before "</Root>"; for a folder, before that
                ' folder's closing tag, as its last bookmark.
                If sl.Substring(d1, 8) = "</title>" Then

                    p3 = sl.IndexOf("</bookmark>", d1) + 11

                ElseIf TreeView1.SelectedNode.Text = "Root" Then

                    p3 = sl.IndexOf("</Root>", d1)
                    strw = strw + vbNewLine

                Else

                    p3 = sl.IndexOf("</" & tt & ">", d1)

                End If

                sl = sl.Insert(p3, strw)
                ' One non-overlapping pass: two CRLFs in a row become one, but three leave two.
                sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)


                Dim sw As New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
                sw.Write(sl)
                sw.Dispose()
                sw.Close()

            ' Turns browse mode into edit mode: the button becomes Rename, Button6 becomes Delete,
            ' and Button7 and Button8, which move the selected item up and down, appear along the
            ' tree's bottom; bkmk_sts 1 stops selection from navigating.
            Case "Edit"

                Button4.Text = "Rename"
                Button4.Width = 60

                Dim y As Integer = TreeView1.Top + TreeView1.Height - 42

                Button6.Visible = True
                Button6.Width = 60
                Button6.Text = "Delete"
                Button6.Left = 174
                Button6.Top = y

                Button7.Visible = True
                Button7.Left = 235
                Button7.Top = y

                Button8.Visible = True
                Button8.Top = y
                Button8.Left = 268

                bkmk_sts = 1

            ' Renames a bookmark's title or a folder's element name through the Form3 dialog; Root
            ' is never renamed.
            Case "Rename"

                If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Text = "Root" Then
                    Exit Sub
                End If

                Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)
                Dim sl As String

                sl = sr.ReadToEnd
                sr.Dispose()
                sr.Close()

                Dim p1 As Integer = 0
                Dim p2 As Integer

                Dim tt As String = ""
                Dim tt2 As String

                Dim st As Integer = 2
                Dim p4 As Integer
                Dim f As Integer = 0

                tt = xml_text(TreeView1.SelectedNode.Text)
                ' p4 is where the selected text starts. A preceding "<title>" marks a bookmark;
                ' otherwise it is a folder name and p1 becomes 1.
                p4 = node_at(sl, tt)

                f = 0
                If sl.Substring(p4 - 7, 7) = "<title>" Then

                    Do

                        If sl.Substring(p4 + tt.Length, 8) = "</title>" Then

                            p2 = sl.IndexOf("</title>", p4)
                            f = 1

                        Else
                            p4 = sl.IndexOf(tt, p4 + 1)
                            p2 = sl.IndexOf(">", p4)
                        End If

                    Loop Until f = 1
                Else
                    p2 = sl.IndexOf(">", p4)
                    p1 = 1

                End If

                ' TextBox2 and TextBox3 pass the prompt and current name to the modal dialog;
                ' afterwards TextBox2 is read as the new name, and empty means nothing is changed.
                TextBox2.Text = "Rename"
                TextBox3.Text = TreeView1.SelectedNode.Text
                st = 2
                Dim frm3 As New Form3
                frm3.ShowDialog(Me)
                frm3.Dispose()

                If TextBox2.Text <> "" Then

                    ' A folder name must be an XML element name, so it is encoded: "My Links"
                    ' becomes "My_x0020_Links".
                    If p1 = 1 Then TextBox2.Text = System.Xml.XmlConvert.EncodeLocalName(TextBox2.Text)
                    tt2 = TextBox2.Text

                    ' Appends _2, _3 and so on while an element tag of that name exists: renaming
                    ' to "Work" beside a folder Work gives "Work_2".
                    Do

                        If sl.IndexOf("<" & tt2 & ">") <> -1 Then
                            tt2 = TextBox2.Text & "_" & st
                            st = st + 1
                        End If

                    Loop Until sl.IndexOf("<" & tt2 & ">") = -1

                    If p1 = 0 Then

                        ' A title rename replaces the old title between its tags. A folder rename
                        ' touches only its opening and closing tags.
                        sl = sl.Replace("<title>" & tt & "</title>", "<title>" & xml_text(tt2) & "</title>")

                    Else

                        ' Every opening and closing tag with the old name changes, which stays one
                        ' folder because folder names are kept unique.
                        sl = sl.Replace("<" & tt & ">", "<" & tt2 & ">")
                        sl = sl.Replace("</" & tt & ">", "</" & tt2 & ">")

                    End If

                    sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)

                    Dim sw As New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
                    sw.Write(sl)
                    sw.Dispose()
                    sw.Close()
                    TextBox3.Text = ""

                    ' A folder node shows its element name, so the encoded name is what
                    ' reselection must match.
                    sel_tt = tt2

                End If

        End Select

        ' The tree is rebuilt after every branch; GetAllNodes lists nodes depth first, so the
        ' first node with that text is selected.
        bookmark_make()
        TreeView1.ExpandAll()

        For Each nd As TreeNode In GetAllNodes(TreeView1.Nodes)

            If nd.Text = sel_tt Then

                TreeView1.SelectedNode = nd
                TreeView1.Focus()
                Exit For
            End If
        Next

    End Sub
#End Region

#Region "bookmark invisible"
    ''' <summary>
    ''' Hides the tree and every bookmark button and returns to browse mode; does nothing when the
    ''' tree is already hidden.
    ''' </summary>
    Public Sub invisible()
        If TreeView1.Visible = True Then
            TreeView1.Visible = False
            Button4.Visible = False
            Button5.Visible = False
            Button6.Visible = False
            Button7.Visible = False
            Button8.Visible = False
            bkmk_sts = 0
        End If
    End Sub
#End Region

#Region "bookmark cls button"
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        invisible()
    End Sub
#End Region

#Region "bookmark Button6"
    ''' <summary>
    ''' Deletes the selected item or adds a folder, chosen by the button's label, then rebuilds the
    ''' tree and reselects the new folder or Root.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim sel_tt As String = "Root"

        Select Case Button6.Text

            Case "Delete"

                If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Text = "Root" Then
                    Exit Sub
                End If

                Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)
                Dim sl As String

                sl = sr.ReadToEnd
                sr.Dispose()
                sr.Close()

                Dim tt As String
                Dim p1 As Integer
                Dim p2 As Integer
                Dim tg As String
                Dim ff As Integer

                tt = xml_text(TreeView1.SelectedNode.Text)
                p1 = node_at(sl, tt)


                ' "</title>" right after the text means a bookmark; otherwise the folder branch
                ' removes the whole element.
                If sl.Substring(p1 + tt.Length, 8) = "</title>" Then

                    ' p1 ends inside the url text, so searching back for "<bookmark>" from each
                    ' hit finds the block that holds it. The loop repeats until no url element holds
                    ' that url.
                    p1 = sl.IndexOf("<url>", p1) + 5
                    ' tt now holds the bookmark's url, still escaped as in the file.
                    p2 = sl.IndexOf("</url>", p1)
                    tt = sl.Substring(p1, p2 - p1)

                    'urlが一緒の物を削除

                    ff = 0

                    Do
                        p1 = sl.LastIndexOf("<bookmark>", p1)
                        p2 = sl.IndexOf("</bookmark>", p1) + 11

                        ' Removes from "<bookmark>" through "</bookmark>" and collapses the blank
                        ' line left behind, so positions found on the next pass refer to the
                        ' shortened text.
                        sl = sl.Remove(p1, p2 - p1)
                        sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)
                        p1 = sl.IndexOf("<url>" & tt & "</url>")

                        If p1 = -1 Then
                            ff = 1
                        End If


                    Loop Until ff = 1


                Else

                    ' Steps back to the folder's opening tag, reads its name, and removes through
                    ' the matching closing tag, bookmarks inside included. Example: for
                    ' "<Work>...</Work>" tg is "Work" and the end is the closing tag's index plus
                    ' 4 + 3.
                    p1 = sl.LastIndexOf("<", p1)
                    p2 = sl.IndexOf(">", p1)
                    tg = sl.Substring(p1 + 1, p2 - p1 - 1)

                    p2 = sl.IndexOf("</" & tg & ">", p1) + tg.Length + 3
                    sl = sl.Remove(p1, p2 - p1)

                    sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)

                End If

                Dim sw As New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
                sw.Write(sl)
                sw.Dispose()
                sw.Close()

            ' Inserts an empty folder: after "<Root>" when Root is selected, before the folder's
            ' opening tag when a folder is selected, and before the first of a run of adjacent
            ' bookmarks when a bookmark is selected.
            Case "Make Directory"

                If TreeView1.SelectedNode Is Nothing Then
                    Exit Sub
                End If

                Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)
                Dim sl As String

                sl = sr.ReadToEnd
                sr.Dispose()
                sr.Close()

                Dim str As String = ""
                Dim p1 As Integer
                Dim p2 As Integer

                Dim tt As String
                Dim ff As Integer

                If TreeView1.SelectedNode.Text = "Root" Then

                    p1 = sl.IndexOf("<Root>") + 6

                Else
                    p1 = node_at(sl, xml_text(TreeView1.SelectedNode.Text))

                    If sl.Substring(p1 - 7, 7) = "<title>" Then

                        ff = 0
                        Do

                            p1 = sl.LastIndexOf("<bookmark>", p1)

                            ' The 11 characters ending 2 before "<bookmark>" are checked against
                            ' "</bookmark>", skipping the CRLF between blocks; a match means
                            ' another bookmark comes first, so the search steps back and repeats
                            ' until the run's first block.
                            If sl.Substring(p1 - 13, 11) <> "</bookmark>" Then
                                ff = 1
                            Else
                                p1 = p1 - 1
                            End If

                        Loop Until ff = 1

                    Else
                        p1 = sl.LastIndexOf("<", p1)
                    End If

                End If

                TextBox2.Text = "DirectoryName"
                ' p2 is reused here as the counter for the _2, _3 suffixes.
                p2 = 2
                Dim frm3 As New Form3
                frm3.ShowDialog(Me)
                frm3.Dispose()

                If TextBox2.Text <> "" Then
                    ' Folder names are element names, so one that is no XML name is encoded.
                    TextBox2.Text = System.Xml.XmlConvert.EncodeLocalName(TextBox2.Text)
                    tt = TextBox2.Text

                    Do

                        If sl.IndexOf("<" & tt & ">") <> -1 Then
                            tt = TextBox2.Text & "_" & p2
                            p2 = p2 + 1
                        End If

                    Loop Until sl.IndexOf("<" & tt & ">") = -1

                    ' Open and close tags are written separately, each on its own line, which is
                    ' the form bookmark_make recognizes as an empty folder.
                    str = vbNewLine & "<" & tt & ">" & vbNewLine & "</" & tt & ">" & vbNewLine

                    sl = sl.Insert(p1, str)
                    sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)

                    Dim sw As New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
                    sw.Write(sl)
                    sw.Dispose()
                    sw.Close()

                    sel_tt = tt

                End If

        End Select
        bookmark_make()
        TreeView1.ExpandAll()

        For Each nd As TreeNode In GetAllNodes(TreeView1.Nodes)

            If nd.Text = sel_tt Then

                TreeView1.SelectedNode = nd
                TreeView1.Focus()
                Exit For
            End If
        Next


    End Sub

    ' ================================================================ 
    ' Nodesコレクションからすべてのノードを取得する関数 
    ' ================================================================ 
    Private Function GetAllNodes(ByVal Nodes As TreeNodeCollection) _
      As ArrayList
        ' Flattens a node collection depth first, each parent before its children. Example: Root
        ' holding A (with A1) and B gives Root, A, A1, B.
        Dim list As New ArrayList
        For Each nd As TreeNode In Nodes
            list.Add(nd)
            If nd.GetNodeCount(False) > 0 Then
                list.AddRange(GetAllNodes(nd.Nodes))
            End If
        Next
        Return (list)
    End Function

    ' Writes a title or url as XML text.
    Private Function xml_text(ByVal s As String) As String
        ' Ampersands are escaped first so the entities added for < and > are not escaped again.
        ' Example: "a<b&c" gives "a&lt;b&amp;c". Quotes stay as they are.
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ' Finds a node's text in the file: between title tags, else in its folder's opening tag.
    Private Function node_at(ByVal sl As String, ByVal tt As String) As Integer
        ' Returns the index of the text's first character: 7 past the match for a title, 1 past
        ' "<" for a folder tag. When neither occurs, IndexOf gives -1 and the result is 0.
        Dim p As Integer = sl.IndexOf("<title>" & tt & "</title>")
        If p <> -1 Then Return p + 7
        Return sl.IndexOf("<" & tt & ">") + 1
    End Function
#End Region

#Region "bookmark Button7"
    ''' <summary>
    ''' Moves the selected item up by swapping its text block with the block or tag just before it,
    ''' then rewrites the file and reselects it. Root and the first item under Root do not move.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If TreeView1.SelectedNode.Text = "Root" Then
            Exit Sub
        End If

        Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)
        Dim sw As System.IO.StreamWriter
        Dim sl As String
        Dim tt As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim ff As Integer

        Dim p4 As Integer

        sl = sr.ReadToEnd
        sr.Dispose()
        sr.Close()

        tt = xml_text(TreeView1.SelectedNode.Text)
        p1 = node_at(sl, tt)

        ff = 0

        If sl.Substring(p1 - 7, 7) = "<title>" Then

            Do
                If sl.Substring(p1 + tt.Length, 8) = "</title>" Then

                    ' p3 ends after the bookmark's "</bookmark>", and p1 moves back to its
                    ' "<bookmark>".
                    p3 = sl.IndexOf("</bookmark>", p1) + 11
                    p1 = sl.LastIndexOf("<bookmark>", p1)

                    ' A bookmark just before, checked 13 characters back past the CRLF, is swapped
                    ' whole. Otherwise the item swaps with the single tag just before it: passing
                    ' its folder's opening tag moves the bookmark out of that folder, and passing
                    ' "</Work>" moves it into Work as its last bookmark.
                    If sl.Substring(p1 - 13, 11) = "</bookmark>" Then
                        p4 = sl.LastIndexOf("<bookmark>", p1 - 1)
                        p2 = sl.IndexOf("</bookmark>", p4) + 11
                    Else

                        If sl.Substring(p1 - 6, 6) = "<Root>" Then
                            Exit Sub
                        Else
                            p4 = sl.LastIndexOf("<", p1 - 1)
                            p2 = sl.IndexOf(">", p4) + 1

                        End If
                    End If

                    ff = 1

                Else
                    p1 = sl.IndexOf(tt, p1 + 1)
                    p3 = sl.IndexOf(">", p1)

                End If

            Loop Until ff = 1

        Else
            ' node_at found the name just after "<", so stepping back one puts p1 on the opening
            ' tag. p3 ends after "</name>", which is the name length plus 3.
            p1 = p1 - 1
            p3 = sl.IndexOf("</" & tt & ">", p1) + tt.Length + 3

            ' The nearest closing tag before the folder ends the previous sibling; its name finds
            ' that sibling's opening tag, so p4 to p2 spans a whole bookmark or folder. None found
            ' means the folder is first and stays.
            p4 = sl.LastIndexOf("</", p1)

            If p4 > 0 Then

                p2 = sl.IndexOf(">", p4)
                Dim tt2 As String = sl.Substring(p4 + 2, p2 - 2 - p4)
                p4 = sl.LastIndexOf("<" & tt2 & ">", p4)
                p2 = sl.IndexOf("</" & tt2 & ">", p4) + tt2.Length + 3
            Else
                Exit Sub
            End If

        End If

        ' t1 is the moving item and t2 its neighbour. Both are removed with Replace, which drops
        ' every identical copy, then reinserted at p4, where t2 began, in swapped order; p4 stays
        ' valid because t2 ends before p1.
        Dim t1 As String = sl.Substring(p1, p3 - p1)
        Dim t2 As String = sl.Substring(p4, p2 - p4)
        sl = sl.Replace(t1, "")
        sl = sl.Replace(t2, "")
        sl = sl.Insert(p4, t1 & vbNewLine & t2)
        sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)
        ' Puts adjacent tags on separate lines, so the fixed CRLF offsets used by the move checks
        ' hold for the rewritten file.
        sl = sl.Replace("><", ">" & vbNewLine & "<")
        sw = New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
        sw.Write(sl)
        sw.Dispose()
        sw.Close()

        bookmark_make()
        TreeView1.ExpandAll()

        For Each nd As TreeNode In GetAllNodes(TreeView1.Nodes)

            ' Node text is escaped before comparing, because tt holds the escaped form.
            If xml_text(nd.Text) = tt Then

                TreeView1.SelectedNode = nd
                TreeView1.Focus()
                Exit For
            End If
        Next

    End Sub
#End Region

#Region "bookmark Button8"
    ''' <summary>
    ''' Moves the selected item down by swapping it with the block or tag just after it; the last
    ''' item under Root stays.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

        If TreeView1.SelectedNode.Text = "Root" Then
            Exit Sub
        End If

        Dim sr As New System.IO.StreamReader("bookmark.xml", System.Text.Encoding.Default)
        Dim sw As System.IO.StreamWriter
        Dim sl As String
        Dim tt As String
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer
        Dim ff As Integer

        Dim p4 As Integer

        sl = sr.ReadToEnd
        sr.Dispose()
        sr.Close()

        tt = xml_text(TreeView1.SelectedNode.Text)
        p1 = node_at(sl, tt)

        ff = 0

        If sl.Substring(p1 - 7, 7) = "<title>" Then

            Do
                If sl.Substring(p1 + tt.Length, 8) = "</title>" Then

                    p3 = sl.IndexOf("</bookmark>", p1) + 11
                    p1 = sl.LastIndexOf("<bookmark>", p1)

                    ' Skipping the 2-character CRLF after "</bookmark>" shows whether the next
                    ' item is another bookmark, or the end of Root, where nothing moves.
                    If sl.Substring(p3 + 2, 7) = "</Root>" Then
                        Exit Sub
                    End If
                    ' A bookmark right after is swapped whole. Otherwise the item swaps with the
                    ' single tag after it: passing a folder's opening tag moves the bookmark into
                    ' that folder as its first bookmark, and passing its own folder's closing tag
                    ' moves it out to Root level.
                    If sl.Substring(p3 + 2, 10) = "<bookmark>" Then
                        p4 = sl.IndexOf("<bookmark>", p1 + 1)
                        p2 = sl.IndexOf("</bookmark>", p4) + 11
                    Else
                        p4 = sl.IndexOf("<", p3)
                        p2 = sl.IndexOf(">", p4) + 1

                    End If

                    ff = 1

                Else
                    p1 = sl.IndexOf(tt, p1 + 1)
                    p3 = sl.IndexOf(">", p1)

                End If

            Loop Until ff = 1

        Else
            p1 = p1 - 1
            p3 = sl.IndexOf("</" & tt & ">", p1) + tt.Length + 3

            ' p4 is the next tag after the folder's closing tag.
            p4 = sl.IndexOf("<", p3 + 1)

            ' A closing tag next means the folder is last under Root, and nothing moves.
            If p4 > 0 AndAlso sl.Substring(p4, 2) <> "</" Then

                ' The next element's name gives its full span, a bookmark block or a whole folder.
                p2 = sl.IndexOf(">", p4)
                Dim tt2 As String = sl.Substring(p4 + 1, p2 - 1 - p4)
                p4 = sl.IndexOf("<" & tt2 & ">", p4)
                p2 = sl.IndexOf("</" & tt2 & ">", p4) + tt2.Length + 3

            Else
                Exit Sub
            End If

        End If

        Dim t1 As String = sl.Substring(p1, p3 - p1)
        Dim t2 As String = sl.Substring(p4, p2 - p4)
        sl = sl.Replace(t1, "")
        sl = sl.Replace(t2, "")
        ' After both removals, p1 is where the moving item began, so inserting the neighbour first
        ' and then the item swaps them.
        sl = sl.Insert(p1, t2 & vbNewLine & t1)
        sl = sl.Replace(vbNewLine & vbNewLine, vbNewLine)
        sl = sl.Replace("><", ">" & vbNewLine & "<")
        sw = New System.IO.StreamWriter("bookmark.xml", False, System.Text.Encoding.Default)
        sw.Write(sl)
        sw.Dispose()
        sw.Close()

        bookmark_make()
        TreeView1.ExpandAll()

        For Each nd As TreeNode In GetAllNodes(TreeView1.Nodes)

            If xml_text(nd.Text) = tt Then

                TreeView1.SelectedNode = nd
                TreeView1.Focus()
                Exit For
            End If
        Next

    End Sub
#End Region

#Region "TextBox1 Keydown"
    ''' <summary>
    ''' Enter with more than four characters either navigates, for text starting with http, or shows
    ''' the typed text as a built page; shorter input is ignored.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        If e.KeyCode = Keys.Enter Then
            If TextBox1.Text.Length > 4 Then

                If TextBox1.Text.Substring(0, 4) = "http" Then
                    WebBrowser1.Navigate(New System.Uri(TextBox1.Text))
                Else
                    str_main = TextBox1.Text
                    html_make()
                    WebBrowser1.DocumentText = str
                End If
            End If
        End If

    End Sub
#End Region

#Region "toolbar paste"
    ''' <summary>
    ''' Shows the clipboard text as a built page, then empties the clipboard, so Timer1 and the
    ''' translate buttons find no text afterwards.
    ''' </summary>
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        str_main = Clipboard.GetText()
        Clipboard.SetDataObject(New DataObject())
        html_make()
        WebBrowser1.DocumentText = str
    End Sub
#End Region

#Region "ContextMenu ToolStripMenuItem1 Click  Set Home"
    ''' <summary>
    ''' Stores the current address as the home page used at load and by the home button.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        My.Settings.HP = WebBrowser1.Url.ToString
    End Sub
#End Region

#Region "WebBrowser2_CanGoBackChanged"
    Private Sub WebBrowser2_CanGoBackChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser2.CanGoBackChanged
        web2_backforward()
    End Sub
#End Region

#Region "WebBrowser2_CanGoForwardChanged"
    Private Sub WebBrowser2_CanGoForwardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser2.CanGoForwardChanged
        web2_backforward()
    End Sub
#End Region

#Region "WebBrowser2_DocumentCompleted"
    ''' <summary>
    ''' Enables the strip's scrollbars and scrolls each loaded strip page to a fixed offset.
    ''' </summary>
    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted

        WebBrowser2.ScrollBarsEnabled = True
        WebBrowser2.Document.Window.ScrollTo(New Point(700, 475))

    End Sub
#End Region

#Region "WebBrowser2_Navigated"
    ''' <summary>
    ''' The two fixed addresses keep the strip narrow; any other page widens it. TextBox5 shows
    ''' ad_sts after the change.
    ''' </summary>
    Private Sub WebBrowser2_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser2.Navigated
        If WebBrowser2.Url.ToString() = "http://www.product-site.example/ad3.html" Or WebBrowser2.Url.ToString() = "http://ads.sample-portal.example/" Then
            web2_close()
        Else
            web2_open()
        End If
        TextBox5.Text = ad_sts
    End Sub
#End Region

#Region "Web2_Openの処理"
    ''' <summary>
    ''' Widens the strip from WebBrowser1's left edge across the whole form and shows its close
    ''' button. Button10 is shown before web2_backforward runs, because that method only updates the
    ''' buttons while Button10 is visible.
    ''' </summary>
    Sub web2_open()

        WebBrowser2.Left = WebBrowser1.Left
        WebBrowser2.Width = Me.Width
        Button10.Left = Me.Width - 38
        Button10.Visible = True
        WebBrowser2.ScrollBarsEnabled = True
        web2_backforward()
        ad_sts = 1
    End Sub
#End Region

#Region "Button10 X 処理"
    ''' <summary>
    ''' Narrows the strip, then reloads its start page, whose Navigated event calls web2_close
    ''' again.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        web2_close()
        WebBrowser2.Navigate(New System.Uri("http://ads.sample-portal.example/"))
    End Sub
#End Region

#Region "web2_close"
    ''' <summary>
    ''' Hides the close button first, so strip history events stop driving the buttons, then narrows
    ''' the strip to 138 pixels at 135 from the right and hands the buttons back to WebBrowser1.
    ''' </summary>
    Sub web2_close()
        Button10.Visible = False
        WebBrowser2.Left = Me.Width - 135
        WebBrowser2.Width = 138
        ad_sts = 0
        web1_backforward()

    End Sub
#End Region

#Region "ToolStripButton8_Click"
    ''' <summary>
    ''' Opens the support page through the shell's default handler for web addresses, outside this
    ''' window.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        Process.Start("http://www.product-site.example/support.html")
    End Sub
#End Region

#Region "WebBrowser_Got Focus"
    ''' <summary>
    ''' Hides the lookup popup when the page takes focus.
    ''' </summary>
    Private Sub WebBrowser1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebBrowser1.GotFocus
        Form2.Visible = False
    End Sub

#End Region

#Region "WebBrowser1_Navigated"
    ''' <summary>
    ''' Refreshes the buttons after each WebBrowser1 navigation, alongside the history-change
    ''' events.
    ''' </summary>
    Private Sub WebBrowser1_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated
        web1_backforward()
    End Sub
#End Region

End Class
