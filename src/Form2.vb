''' <summary>
''' Shows one RSS item at a time from the XML file at Form1.XmlPass, and ComboBox1's selection
''' drives the whole view. On each selection ComboBox1_SelectedIndexChanged reloads the XML into the
''' shared Form1.doc and branches on the item's category elements. A "weather" item shows an image.
''' A "willcom" item has its HTML extracted and shown in WebBrowser1 or the shell browser. An empty
''' category shows an image that may be rebuilt from a stored .eml file. The handler then builds
''' TextBox1's text from either a cached download or the item's description plus pubDate.
''' MenuItem4_Click downloads the item's link into WorkDir\&lt;index&gt;.txt, which later selections
''' read back and MenuItem6_Click/MenuItem11_Click restore or reopen. Form3 settings choose keys,
''' scroll steps and viewers, and closing with DialogResult.OK hands the chosen position back to
''' Form1.ListBox1.
''' </summary>
Public Class Form2

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Set to False whenever the placeholder image is shown, and to True after an image has been
    ''' rebuilt from an .eml file.
    ''' </summary>
    Dim PictFlag As Boolean = True
    ''' <summary>
    ''' Set by an F20 key-up when Form3.XcrawlScrollFlag is on, so that the next Up or Down steps by
    ''' Form3.DescriptionXcrawlAmount instead of Form3.DescriptionAmount; every Up/Down press and
    ''' release and Timer1 clear it again.
    ''' </summary>
    Dim XcrawlFlag As Boolean = False
    'フォーム2の初期処理
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Stretches whatever image is assigned later to the box's fixed 240x180 size used by both
        ' layouts.
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

    End Sub

    Private Sub Form2_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    ''' <summary>
    ''' Runs when the form loses activation; only a close with OK (Enter or Left in ComboBox1, or
    ''' MenuItem1) brings Form1 forward and selects the same position in its ListBox1, so both lists
    ''' are paired purely by index.
    ''' </summary>
    Private Sub Form2_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Form1.Activate()
            Form1.ListBox1.SelectedIndex = ComboBox1.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Right moves focus forward and Back moves it backward; the loop only inspects the form's
    ''' direct child controls, and marking the key handled keeps it from acting further.
    ''' </summary>
    Private Sub Form2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Right 'フォーカス移動（→）
                For Each Target As Control In Me.Controls
                    If Target.Focused Then
                        Me.SelectNextControl(Target, True, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
            Case Keys.Back 'バックフォーカス移動（←）
                For Each Target As Control In Me.Controls
                    If Target.Focused Then
                        Me.SelectNextControl(Target, False, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' With Form3.RLChangeFlag on, Left confirms and closes with OK; otherwise it moves focus
    ''' forward like Right does at form level.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                If Form3.RLChangeFlag Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    e.Handled = True
                Else 'フォーカス移動（→）
                    For Each Target As Control In Me.Controls
                        If Target.Focused Then
                            Me.SelectNextControl(Target, True, True, True, True)
                            Exit For
                        End If
                    Next
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter confirms only when RLChangeFlag is off, so exactly one of Enter or Left closes the
    ''' form, depending on that setting.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        If Not Form3.RLChangeFlag Then
            If e.KeyChar = ControlChars.Cr Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up/Down move the caret by a fixed character count and scroll to it, clamped at 0 and
    ''' TextLength; Left moves focus forward.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                If XcrawlFlag Then
                    ' Example with DescriptionAmount 40 and the caret at 25: 25 is not greater
                    ' than 40, so the caret goes to 0 rather than negative.
                    If TextBox1.SelectionStart > Form3.DescriptionXcrawlAmount Then
                        TextBox1.SelectionStart -= Form3.DescriptionXcrawlAmount
                    Else
                        TextBox1.SelectionStart = 0
                    End If
                    TextBox1.ScrollToCaret()
                Else
                    If TextBox1.SelectionStart > Form3.DescriptionAmount Then
                        TextBox1.SelectionStart -= Form3.DescriptionAmount
                    Else
                        TextBox1.SelectionStart = 0
                    End If
                    TextBox1.ScrollToCaret()
                End If
                e.Handled = True
                ' Clearing here limits the larger step to a single key press.
                XcrawlFlag = False
            Case Keys.Down
                If XcrawlFlag Then
                    ' The +1 lets the caret step when it sits exactly one step from the end; with
                    ' length 100, step 40 and caret 60, 60 < 61 so it moves to 100, while at caret
                    ' 61 it is clamped to 100 instead.
                    If TextBox1.SelectionStart < TextBox1.TextLength - Form3.DescriptionXcrawlAmount + 1 Then
                        TextBox1.SelectionStart += Form3.DescriptionXcrawlAmount
                    Else
                        TextBox1.SelectionStart = TextBox1.TextLength
                    End If
                    TextBox1.ScrollToCaret()
                Else
                    If TextBox1.SelectionStart < TextBox1.TextLength - Form3.DescriptionAmount + 1 Then
                        TextBox1.SelectionStart += Form3.DescriptionAmount
                    Else
                        TextBox1.SelectionStart = TextBox1.TextLength
                    End If
                    TextBox1.ScrollToCaret()
                End If
                e.Handled = True
                XcrawlFlag = False
            Case Keys.Left 'フォーカス移動（→）
                For Each Target As Control In Me.Controls
                    If Target.Focused Then
                        Me.SelectNextControl(Target, True, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Releasing Up or Down always cancels any armed larger step.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Select Case e.KeyCode
            Case Keys.Up
                XcrawlFlag = False
            Case Keys.Down
                XcrawlFlag = False
        End Select
        ' A key-up of F20 arms the larger step for the next Up or Down, but only when
        ' Form3.XcrawlScrollFlag is set.
        Select Case e.KeyValue
            Case Keys.F20
                If Form3.XcrawlScrollFlag Then
                    XcrawlFlag = True
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Enter in the text returns focus to ComboBox1, where another Enter closes the form when
    ''' RLChangeFlag is off.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ComboBox1.Focus()
        End If


    End Sub

    ''' <summary>
    ''' After WebBrowser1 finishes loading, focus advances from whichever direct child control holds
    ''' it; if none reports focus, nothing moves.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        For Each Target As Control In Me.Controls
            If Target.Focused Then
                Me.SelectNextControl(Target, True, True, True, True)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets to the text view, reloads the XML, applies category-specific content, then builds the
    ''' title/body/date text; XML parse errors end the whole application, other errors only close
    ''' this form.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            'ブラウザは一旦引っ込める
            WebBrowser1.Hide()
            PictureBox1.Show()
            Label1.Show()
            Label2.Show()
            TextBox1.Show()
            ' Defaults per item: restore (MenuItem6) and open-cached (MenuItem11) off, download
            ' (MenuItem4) on; the branches below switch them as content allows.
            MenuItem6.Enabled = False
            MenuItem4.Enabled = True
            MenuItem11.Enabled = False

            Dim category As System.Xml.XmlNodeList
            Dim node As System.Xml.XmlNode
            Dim link As String
            'ラベルの更新
            Form1.doc.XmlResolver = Nothing
            ' Reloading on every selection makes each item read the file's current content; the
            ' resolver was cleared just before so loading does not fetch external resources.
            Form1.doc.Load(Form1.XmlPass)
            Dim text As New System.Text.StringBuilder()
            ' XPath positions start at 1, so SelectedIndex 0 maps to item[1]; with the third of
            ' ten entries selected Label1 reads "[ 3 / 10 ]".
            Dim index = ComboBox1.SelectedIndex + 1
            Label1.Text = "[ " & index & " / " & ComboBox1.Items.Count & " ]"

            'カテゴリーに応じてコンテンツのイベントが変わる
            category = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/category")
            ' Each category element is handled in turn; a "willcom" match exits the whole handler,
            ' skipping the text building below.
            For Each node In category
                Select Case node.InnerText
                    Case Is = "weather" '天気情報
                        ' With Form3.UseWInfoAgent the image comes from WorkDir by the file name
                        ' in image/url; without it the shared Form1.WeatherImg file is used.
                        If Form3.UseWInfoAgent Then '小画像がある
                            Dim listItem1 As System.Xml.XmlNodeList
                            Dim nodeItem1 As System.Xml.XmlNode
                            Dim ImageUrlText As String
                            listItem1 = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/image/url")
                            For Each nodeItem1 In listItem1
                                ImageUrlText = Uri.UnescapeDataString(nodeItem1.InnerText)
                                ' VB string comparison treats Nothing and "" alike, so an empty
                                ' url element also yields the placeholder.
                                If ImageUrlText = Nothing Then '小画像がない
                                    PictureBox1.Image = My.Resources.yareyare1
                                    PictFlag = False
                                Else
                                    ' Only the file name part of the unescaped URL is kept; the
                                    ' image must already exist in WorkDir.
                                    Dim filename As String = System.IO.Path.GetFileName(ImageUrlText)
                                    If System.IO.File.Exists(Form1.WorkDir & "\" & filename) Then
                                        PictureBox1.Image = New Bitmap(System.IO.Path.GetFullPath(Form1.WorkDir & "\" & filename))
                                    Else
                                        PictureBox1.Image = My.Resources.yareyare1
                                        PictFlag = False
                                    End If
                                End If
                            Next
                        Else
                            PictureBox1.Image = New Bitmap(System.IO.Path.GetFullPath(Form1.WeatherImg))
                        End If
                        MenuItem4.Enabled = False
                    ' encloser starts as Form1.Content and is replaced by WorkDir plus the file
                    ' name of every non-empty enclosure url attribute, so the last one found wins.
                    Case Is = "willcom" 'ウィルコムカテゴリーはDL・ブラウザ有効
                        Dim contentFile As String = ""
                        Dim encloser As String = ""
                        Dim listItem1 As System.Xml.XmlNodeList
                        Dim nodeItem1 As System.Xml.XmlNode

                        encloser = Form1.Content
                        '拡張属性の解析
                        listItem1 = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/enclosure")
                        For Each nodeItem1 In listItem1
                            Dim attributes = nodeItem1.Attributes
                            ' Attributes are walked with a 1-based counter, so each is fetched at
                            ' position i - 1.
                            For i = 1 To nodeItem1.Attributes.Count
                                Dim attribute = attributes(i - 1)
                                If attribute.Name = "url" And Not attribute.InnerText = "" Then
                                    encloser = Uri.UnescapeDataString(attribute.InnerText)
                                    encloser = Form1.WorkDir & "\" & System.IO.Path.GetFileName(encloser)
                                End If
                            Next
                        Next
                        '処理された実体ファイルがある場合
                        If (Form3.UseWInfoAgent = True) And System.IO.File.Exists(encloser) Then
                            ' The WorkDir copy is read only when UseWInfoAgent is on and that file
                            ' exists; otherwise Form1.Content is read, which also covers an item
                            ' without enclosure.
                            contentFile = encloser
                        Else
                            contentFile = Form1.Content
                        End If
                        ' The content file is decoded as code page 932, the same page used when
                        ' writing ContentHtml below.
                        Dim sr As New System.IO.StreamReader(contentFile, System.Text.Encoding.GetEncoding(932))
                        Dim eml As String
                        eml = sr.ReadToEnd()
                        sr.Close()

                        Dim ary As String()
                        ' Splitting on the HTML 4.0 Transitional doctype (case-insensitively)
                        ' keeps the text after its first occurrence without the doctype itself;
                        ' without that doctype ary has one element, ary(1) throws, and the general
                        ' Catch at the end closes the form.
                        ary = Split(eml, "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">", , vbTextCompare)
                        Dim sb As New System.Text.StringBuilder
                        sb.Insert(0, ary(1), 1)
                        ' These replacements undo quoted-printable escapes. "=3D" becomes "=",
                        ' and "=" before a line break joins the two lines.
                        sb.Replace("=3D", "=")
                        ' "=1B" becomes the escape character.
                        sb.Replace("=1B", ChrW(27))
                        sb.Replace("=" & vbCrLf, "")
                        ' Runs after the soft-break removal, so an encoded space at a line end
                        ' survives as a single space and the two lines are joined.
                        sb.Replace("=20" & vbCrLf, " ")
                        Dim ary2 As String()
                        ' Everything from the first run of four hyphens on is dropped; only
                        ' ary2(0) is written.
                        ary2 = Split(sb.ToString(), "----", , vbTextCompare)

                        ' ContentHtml is overwritten on each such selection.
                        Dim sw As New System.IO.StreamWriter(Form1.ContentHtml, False, System.Text.Encoding.GetEncoding(932))
                        sw.Write(ary2(0))
                        sw.Close()

                        '画像等がある場合もある
                        PictureBox1.Hide()
                        Label1.Hide()
                        Label2.Hide()
                        TextBox1.Hide()
                        ' Downloading does not apply to this content, so the menu item is disabled
                        ' while the HTML is shown.
                        MenuItem4.Enabled = False
                        ' Unless Form3.UnuseIEComponent is set the page opens in WebBrowser1;
                        ' otherwise the user is asked (No is the default) and a copy at
                        ' ContentHtml2 is opened through the shell's default handler.
                        If Not Form3.UnuseIEComponent Then
                            WebBrowser1.Show()
                            WebBrowser1.Url = New Uri(Form1.ContentHtml)
                        Else
                            If MessageBox.Show("HTMLコンテンツが見つかりました。" & vbCrLf & "標準ブラウザで開きますか？", "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                System.IO.File.Copy(Form1.ContentHtml, Form1.ContentHtml2, True)
                                Dim startInfo As New System.Diagnostics.ProcessStartInfo()
                                startInfo.FileName = Form1.ContentHtml2
                                System.Diagnostics.Process.Start(startInfo)
                            End If
                        End If
                        ' Leaving here keeps TextBox1's previous text, now hidden, and ignores any
                        ' further category elements.
                        Exit Sub
                    ' An empty category loads its image like "weather" does, but when the file is
                    ' missing and UseWInfoAgent is off it is rebuilt from stored mail data.
                    Case Is = "" '空カテゴリー
                        Try

                            Dim ListItem1 As System.Xml.XmlNodeList
                            Dim nodeItem1 As System.Xml.XmlNode
                            Dim ImageUrlText1 As String
                            ListItem1 = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/image/url")
                            For Each nodeItem1 In ListItem1
                                ImageUrlText1 = Uri.UnescapeDataString(nodeItem1.InnerText)
                                If ImageUrlText1 = Nothing Then '小画像がない
                                    PictureBox1.Image = My.Resources.yareyare1
                                    PictFlag = False
                                Else
                                    Dim filename As String = System.IO.Path.GetFileName(ImageUrlText1)
                                    If System.IO.File.Exists(Form1.WorkDir & "\" & filename) Then
                                        PictureBox1.Image = New Bitmap(System.IO.Path.GetFullPath(Form1.WorkDir & "\" & filename))
                                    ElseIf Form3.UseWInfoAgent Then 'W+INFO更新時のみ
                                        PictureBox1.Image = My.Resources.yareyare1
                                        PictFlag = False
                                    Else
                                        ' The status file is read with code page 50220; its first
                                        ' seven characters hold two-digit hex numbers at positions
                                        ' 2-3 and 5-6, and the character at 4 is skipped.
                                        Dim StatusReader As New System.IO.StreamReader(Form1.orgStatus, System.Text.Encoding.GetEncoding(50220))

                                        Dim StatusT As String = StatusReader.ReadToEnd()
                                        StatusReader.Close()
                                        Dim id As String = StatusT.Substring(0, 2)
                                        Dim crntN As String = StatusT.Substring(2, 2)
                                        Dim lastN As String = StatusT.Substring(5, 2)
                                        Dim crntNI As Int32 = Convert.ToInt32(crntN, 16)
                                        Dim lastNI As Int32 = Convert.ToInt32(lastN, 16)
                                        ' Counts back from the current number by the item's
                                        ' distance from the last one; e.g. current 0A (10), last
                                        ' 05 (5), index 3 gives 10 - (5 - 3 + 1) = 7.
                                        Dim calcN As Int32 = crntNI - (lastNI - index + 1)

                                        ' Adding 256 keeps the value positive and its last two hex
                                        ' digits wrap modulo 256: 7 becomes 263 = "107" → "07",
                                        ' and -2 becomes 254 = "FE".
                                        calcN += 256
                                        Dim calcH As String = calcN.ToString("X")
                                        ' A shifted value below 16 gives only one hex digit, so
                                        ' Substring throws and the Catch below shows the
                                        ' placeholder.
                                        calcH = calcH.Substring(calcH.Length - 2, 2)

                                        ' The first .eml file GetFiles returns in the orgData
                                        ' subfolder named by the hex pair is used; an empty folder
                                        ' makes filePath(0) throw into the Catch.
                                        Dim filePath As String() = System.IO.Directory.GetFiles(Form1.orgData & "\" & calcH, "*.eml")
                                        Dim sr As New System.IO.StreamReader(filePath(0), System.Text.Encoding.GetEncoding(932))
                                        Dim eml As String = Nothing
                                        eml = sr.ReadToEnd()
                                        sr.Close()

                                        Dim ary As String()
                                        ' The mail is cut at blank lines and the sixth block is
                                        ' decoded as Base64 image bytes; too few blocks or invalid
                                        ' Base64 also end in the Catch.
                                        ary = Split(eml, vbCrLf & vbCrLf, , vbTextCompare)
                                        Dim Timage As String = ary(5)
                                        Dim img() As Byte
                                        img = Convert.FromBase64String(Timage)

                                        ' The decoded image is saved under the URL's file name in
                                        ' WorkDir, overwriting any file there, so the File.Exists
                                        ' check finds it on later selections.
                                        Dim fs As New System.IO.FileStream(Form1.WorkDir & "\" & filename, _
                                            System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                        fs.Write(img, 0, img.Length)
                                        fs.Close()
                                        PictureBox1.Image = New Bitmap(System.IO.Path.GetFullPath(Form1.WorkDir & "\" & filename))
                                        PictFlag = True
                                    End If
                                End If
                            Next

                        Catch ex As Exception
                            ' Failures in this branch only swap in the placeholder; the text below
                            ' is still built.
                            PictureBox1.Image = My.Resources.yareyare1
                            PictFlag = False
                        End Try
                End Select
            Next
            link = Nothing
            ' The header holds the entry's title in 【】 followed by a line break.
            text.Insert(text.Length, "【" & ComboBox1.SelectedItem.ToString & "】" & vbCrLf, 1)

            ' WorkDir\<index>.txt is the raw page MenuItem4_Click saves, so its presence means the
            ' item was downloaded.
            If System.IO.File.Exists(Form1.WorkDir & "\" & index.ToString & ".txt") Then
                Dim sr As New System.IO.StreamReader(Form1.WorkDir & "\" & index.ToString & ".txt", System.Text.Encoding.GetEncoding(932))
                Dim orgText As String
                orgText = sr.ReadToEnd()
                sr.Close()
                ' For an empty category the cached page is cut to its first text line by HTMLConv;
                ' any other category clears it, so that item shows as unsupported.
                For Each node In category
                    If node.InnerText = "" Then 'デフォルトなら
                        HTMLConv(orgText)
                    Else
                        orgText = ""
                    End If
                Next
                ' HTMLConv returns "" only on an exception, so this branch is mostly reached
                ' through a non-empty category.
                If orgText = "" Then '未対応
                    Dim listItem As System.Xml.XmlNodeList
                    listItem = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/description")
                    ' When several description elements exist, the last one wins.
                    For Each node In listItem
                        link = node.InnerText
                    Next
                    Form1.StrConv(link)
                    text.Insert(text.Length, vbCrLf & link & vbCrLf & vbCrLf, 1)
                    Label2.ForeColor = Color.Gray
                    Label2.Text = "未対応の記事"
                    MenuItem4.Enabled = False
                Else
                    text.Insert(text.Length, orgText, 1)
                    Label2.ForeColor = Color.Green
                    Label2.Text = "ダウンロード済み"
                    MenuItem6.Enabled = True
                End If
                ' Opening the cached page is allowed whenever the cache file exists, even when the
                ' article is marked unsupported.
                MenuItem11.Enabled = True
            Else
                ' Without a cached download the description is shown as a blue preview.
                Dim listItem As System.Xml.XmlNodeList
                listItem = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/description")
                For Each node In listItem
                    link = node.InnerText
                Next
                Form1.StrConv(link)
                text.Insert(text.Length, vbCrLf & link & vbCrLf & vbCrLf, 1)
                Label2.ForeColor = Color.Blue
                Label2.Text = "W+Infoプレビュー"
            End If

            Dim infotime As System.Xml.XmlNodeList
            link = Nothing
            infotime = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/pubDate")
            For Each node In infotime
                link = node.InnerText
            Next
            Form1.StrConv(link)
            ' A missing pubDate element leaves link as Nothing, which also compares equal to "",
            ' so the placeholder text is used and downloading is disabled.
            If link = "" Then
                link = "更新日時情報なし"
                MenuItem4.Enabled = False
            End If
            text.Insert(text.Length, "(" & link & ")", 1)

            'TextBoxに書き込む 
            TextBox1.Text = text.ToString

        Catch ex As System.Xml.XmlException
            'デシリアライズに失敗した場合
            MessageBox.Show("記事ファイルが破損しているみたいです。", "強制終了します", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' An unreadable XML file ends the whole application, unlike other errors, which close
            ' only this form.
            System.Windows.Forms.Application.Exit()
        Catch ex As Exception
            MessageBox.Show("記事の表示に失敗しました:" & ex.Message, "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        End Try
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Closing with OK lets the Deactivate handler sync Form1's selection.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Clears the larger-step flag and stops the timer, so each enabling produces one tick.
        XcrawlFlag = False
        Timer1.Enabled = False

    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' Copies only the selected text; with nothing selected an empty string is placed on the
        ' clipboard.
        Clipboard.SetDataObject(TextBox1.SelectedText)
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        TextBox1.SelectAll()
    End Sub

    '詳細記事をダウンロードする
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' Fetches the page named by the item's link element, caches it raw, shows its converted
        ' first text line, and may launch the disconnect program; each failure type shows its own
        ' message and closes the form.
        Try
            Dim index As Integer
            Dim link As String = Nothing
            Dim pubdate As String = Nothing
            index = ComboBox1.SelectedIndex + 1
            ' GetXMLText reloads the XML file, so this method reads it twice.
            link = Uri.UnescapeDataString(Me.GetXMLText("link", index))
            pubdate = Me.GetXMLText("pubDate", index)
            Form1.StrConv(pubdate)
            If link = "" Then
                MessageBox.Show("この記事に詳細記事へのリンク情報はありません。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Label2.ForeColor = Color.Red
            Label2.Text = "ダウンロード中..."
            ' Refresh paints "downloading" before the blocking request ties up the UI thread.
            Label2.Refresh()
            'ダウンロード・改行が明示されてる所で処理を分ける
            Dim enc As System.Text.Encoding = _
                System.Text.Encoding.GetEncoding("Shift_JIS")

            Dim strHTML As String
            ' The half-second pause also runs on the UI thread, blocking the form.
            System.Threading.Thread.Sleep(500)

            Dim req As System.Net.WebRequest = _
                System.Net.WebRequest.Create(link)
            ' The response is decoded as Shift_JIS whatever charset the server reports.
            Dim res As System.Net.WebResponse = req.GetResponse()
            Dim stream As System.IO.Stream = res.GetResponseStream()
            Dim sr As New System.IO.StreamReader(stream, enc)

            strHTML = sr.ReadToEnd()
            sr.Close()
            stream.Close()
            ' The raw page is saved before conversion, as code page 932, so the selection handler
            ' can read it back and run HTMLConv again later.
            Dim sw As New System.IO.StreamWriter(Form1.WorkDir & "\" & index & ".txt", False, System.Text.Encoding.GetEncoding(932))
            sw.Write(strHTML)
            sw.Close()

            ' HTMLConv replaces the page with its first line not starting with a space, "<" or
            ' tab, with "<br>" turned into line breaks.
            HTMLConv(strHTML)
            TextBox1.Text = "【" & ComboBox1.SelectedItem.ToString & "】" & vbCrLf & strHTML & vbCrLf & "(" & pubdate & ")"
            Label2.ForeColor = Color.Green
            Label2.Text = "ダウンロード完了"

            '自動切断
            If Form3.AutoDisconnect Then
                ' Reached only after a successful download, when Form3.AutoDisconnect is on;
                ' Form1.Disconnecter is started through the shell.
                Dim startInfo As New System.Diagnostics.ProcessStartInfo()
                startInfo.FileName = Form1.Disconnecter
                System.Diagnostics.Process.Start(startInfo)
            End If

        Catch ex As System.Xml.XmlException
            'デシリアライズに失敗した場合
            MessageBox.Show("記事ファイルが破損しているみたいです。", "強制終了します", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Here an XML error closes only this form, unlike in the selection handler.
            Me.Close()
        Catch ex As IndexOutOfRangeException
            MessageBox.Show("HTMLの展開に失敗しました" & vbCrLf & "Webサイトが変更されたか、この記事を取得する必要がありません。" & ex.Message, "HTMLテキスト変換失敗", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        Catch ex As System.Net.WebException
            MessageBox.Show("ネットワークエラーです:" & ex.Message, "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("エラーが発生しました：" & ex.Message, "強制終了します", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        End Try
    End Sub

    '本文に記載されているリンクを開く
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Opens the item's link in the shell's default handler, but for the last entry opens a
        ' fresh ContentHtml2 copy of the extracted HTML instead.
        Dim link As String = Nothing
        Dim index As Integer
        index = ComboBox1.SelectedIndex + 1
        link = Uri.UnescapeDataString(Me.GetXMLText("link", index))
        If ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1 Then
            System.IO.File.Copy(Form1.ContentHtml, Form1.ContentHtml2, True)
            link = Uri.UnescapeDataString(Form1.ContentHtml2)
        Else
            ' ToWebLink turns any link that is not absolute http/https into "", which the check
            ' below reports as missing.
            link = ToWebLink(link)
        End If
        If link = "" Then
            MessageBox.Show("この記事にWebサイトへのリンク情報はありません。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim startInfo As New System.Diagnostics.ProcessStartInfo()
        startInfo.FileName = link
        System.Diagnostics.Process.Start(startInfo)
    End Sub

    '詳細記事を元に戻す
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Rebuilds the description preview the selection handler shows when no cache exists, with
        ' its own no-date text, and disables itself until a cached item is selected again.
        Dim link As String = Nothing
        Dim text As New System.Text.StringBuilder()
        Dim index As Integer
        index = ComboBox1.SelectedIndex + 1
        text.Insert(text.Length, "【" & ComboBox1.SelectedItem.ToString & "】" & vbCrLf, 1)
        ' Each GetXMLText call reloads the XML file, two loads here in all.
        link = Me.GetXMLText("description", index)
        Form1.StrConv(link)
        text.Insert(text.Length, vbCrLf & link & vbCrLf & vbCrLf, 1)
        Label2.ForeColor = Color.Blue
        Label2.Text = "W+Infoプレビュー"
        link = Me.GetXMLText("pubDate", index)
        Form1.StrConv(link)
        If link = "" Then
            link = "この記事に日時情報はありません"
        End If
        text.Insert(text.Length, "(" & link & ")", 1)
        'TextBoxに書き込む 
        TextBox1.Text = text.ToString
        MenuItem6.Enabled = False
    End Sub

    'この記事をメールで送信する
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim index As Integer
        index = ComboBox1.SelectedIndex + 1
        Dim startInfo As New System.Diagnostics.ProcessStartInfo()
        'mailto:?subject=<件名>&body=<本文>を指定する
        startInfo.FileName = "mailto:" & "?subject=" & ComboBox1.SelectedItem.ToString & "&body=" & TextBox1.Text
        System.Diagnostics.Process.Start(startInfo)
    End Sub

    'ブラウザで開きなおす
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim index As Integer
        index = ComboBox1.SelectedIndex + 1
        ' Copies the cached raw page to Form1.DownloadCache with overwrite and opens that copy;
        ' this menu item is only enabled when the cache file existed at selection time.
        System.IO.File.Copy(Form1.WorkDir & "\" & index & ".txt", Form1.DownloadCache, True)
        Dim startInfo As New System.Diagnostics.ProcessStartInfo()
        startInfo.FileName = Form1.DownloadCache
        System.Diagnostics.Process.Start(startInfo)
    End Sub

    'http/https の絶対URLのみを返す（それ以外は空文字）
    Private Shared Function ToWebLink(ByVal link As String) As String
        ' Empty or relative strings fail TryCreate, and schemes such as file or mailto fail the
        ' check; a match returns AbsoluteUri, the parsed and escaped form.
        Dim target As Uri = Nothing
        If Uri.TryCreate(link, UriKind.Absolute, target) AndAlso _
                (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
            Return target.AbsoluteUri
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reloads the whole XML file on each call and returns the InnerText of the last matching
    ''' element of item number index (1-based), or "" when none matches; item is appended to the
    ''' XPath as given.
    ''' </summary>
    Public Shared Function GetXMLText(ByVal item As String, ByVal index As Integer) As String
        Dim listItem As System.Xml.XmlNodeList
        Dim nodeItem As System.Xml.XmlNode
        Dim link = ""
        Form1.doc.XmlResolver = Nothing
        Form1.doc.Load(Form1.XmlPass)
        listItem = Form1.doc.SelectNodes("/rss/channel/item[" & index & "]/" & item)
        For Each nodeItem In listItem
            link = nodeItem.InnerText
        Next
        Return link
    End Function

    'HTMLコンテンツの解析をする
    Private Sub HTMLConv(ByRef strHTML As String)
        ' Keeps only the first non-empty line not starting with a space, "<" or tab, prefixed and
        ' followed by line breaks; e.g. "<p>", "Hello<br>World" gives CRLF "Hello" CRLF "World"
        ' CRLF CRLF, and text with no such line gives three CRLFs.
        Try
            Dim SR As New System.IO.StringReader(strHTML)
            Dim str As String
            Dim TMP As String = vbCrLf
            Do While SR.Peek() > -1
                str = SR.ReadLine
                ' Comparing with Nothing is true only for non-empty strings, so blank lines are
                ' skipped.
                If str <> Nothing Then
                    If str.StartsWith(" ") Or _
                            str.StartsWith("<") Or str.StartsWith(vbTab) Then
                        Continue Do
                    Else
                        TMP += str
                        Exit Do
                    End If
                End If
            Loop
            ' Only the exact lowercase "<br>" is converted; other tags stay in the text.
            TMP = TMP.Replace("<br>", vbCrLf)
            strHTML = TMP & vbCrLf & vbCrLf
        Catch ex As Exception
            ' Because strHTML is ByRef, the caller's string becomes "" on any exception.
            strHTML = ""
        End Try
    End Sub

    Private Sub Form2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The choice uses the primary screen's bounds, not the form's size, so every resize
        ' reapplies the same layout until the screen's shape changes.
        Dim scRectangle As Rectangle = Screen.PrimaryScreen.Bounds

        ' A screen wider than tall gets the 800-pixel side-by-side arrangement in Portrait; any
        ' other gets the 480-pixel stacked one in Landscape.
        If scRectangle.Width > Screen.PrimaryScreen.Bounds.Height Then
            Me.Portrait()
        Else
            Me.Landscape()
        End If
    End Sub

    ''' <summary>
    ''' TextBox1 and WebBrowser1 share one rectangle at (249, 50), so only the one the selection
    ''' handler leaves visible shows; image and labels take the left column.
    ''' </summary>
    Protected Sub Portrait()
        ComboBox1.Location = New System.Drawing.Point(0, 3)
        ComboBox1.Size = New System.Drawing.Size(800, 41)
        TextBox1.Location = New System.Drawing.Point(249, 50)
        TextBox1.Size = New System.Drawing.Size(551, 323)
        PictureBox1.Location = New System.Drawing.Point(3, 193)
        PictureBox1.Size = New System.Drawing.Size(240, 180)
        Label1.Location = New System.Drawing.Point(3, 50)
        Label1.Size = New System.Drawing.Size(228, 40)
        Label2.Location = New System.Drawing.Point(3, 90)
        Label2.Size = New System.Drawing.Size(228, 40)
        WebBrowser1.Location = New System.Drawing.Point(249, 50)
        WebBrowser1.Size = New System.Drawing.Size(551, 323)

    End Sub


    ''' <summary>
    ''' Stacked layout: WebBrowser1's 646-pixel height also covers the picture and label area below
    ''' the 457-pixel text box, which HTML items hide anyway.
    ''' </summary>
    Protected Sub Landscape()
        ComboBox1.Location = New System.Drawing.Point(0, 3)
        ComboBox1.Size = New System.Drawing.Size(480, 41)
        TextBox1.Location = New System.Drawing.Point(0, 50)
        TextBox1.Size = New System.Drawing.Size(480, 457)
        PictureBox1.Location = New System.Drawing.Point(3, 513)
        PictureBox1.Size = New System.Drawing.Size(240, 180)
        Label1.Location = New System.Drawing.Point(249, 653)
        Label1.Size = New System.Drawing.Size(228, 40)
        Label2.Location = New System.Drawing.Point(249, 613)
        Label2.Size = New System.Drawing.Size(228, 40)
        WebBrowser1.Location = New System.Drawing.Point(0, 50)
        WebBrowser1.Size = New System.Drawing.Size(480, 646)
    End Sub


End Class
