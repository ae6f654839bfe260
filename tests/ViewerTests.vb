Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>The article viewer's jobs (Form2), opened from the main window's menu 1.</summary>
Public Class ViewerTests

    ''' <summary>
    ''' Compares the size and three pixels, the top-left corner, the centre and the bottom-right
    ''' corner, by their ARGB values, not every pixel.
    ''' </summary>
    Private Shared Sub AssertSamePicture(ByVal expected As Image, ByVal actual As Image)
        Dim e = CType(expected, Bitmap), a = CType(actual, Bitmap)
        Assert.Equal(e.Size, a.Size)
        For Each p In {New Point(0, 0), New Point(e.Width \ 2, e.Height \ 2), New Point(e.Width - 1, e.Height - 1)}
            Assert.Equal(e.GetPixel(p.X, p.Y).ToArgb(), a.GetPixel(p.X, p.Y).ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub ShowAnItem_TakesItsPictureFromTheCacheTheDataStoreOrThePlaceholder()
        ' LayOut leaves no cache, so only the start-up copies exist when the viewer first opens.
        Program.LayOut()
        Dim photo = Path.Combine(Program.Cache, "photo3.jpg")
        Dim boxes = Program.Run({},
            Sub() Program.Form1.MenuItem14.PerformClick(),
            Sub()
                Assert.Equal("[ 1 / 6 ]", Program.Form2.Label1.Text)
                ' The title in brackets, a blank line, the description, a blank line and the date
                ' in parentheses: the layout every item text follows in these tests.
                Assert.Equal("【天気予報(東京)】" & vbCrLf & vbCrLf & "晴れ のち くもり" & vbCrLf & "最高 12℃ 最低 3℃" &
                             vbCrLf & vbCrLf & "(2026/12/15 06:00)", Program.Form2.TextBox1.Text)
                Assert.Equal("W+Infoプレビュー", Program.Form2.Label2.Text)
                ' The weather item takes its picture from the cache's weather.jpg.
                AssertSamePicture(New Bitmap(Path.Combine(Program.Cache, "weather.jpg")), Program.Form2.PictureBox1.Image)
                ' Item 3's picture is not copied into the cache until that item is shown.
                Assert.False(File.Exists(photo))
                ' Status.txt "0102 06": item 3 lies in folder 02 - (06 - 3 + 1) + 100 = FE.
                Program.Form2.ComboBox1.SelectedIndex = 2
            End Sub,
            Sub()
                ' Showing item 3 copied its 160 by 120 picture from data-store folder FE into the
                ' cache as photo3.jpg.
                AssertSamePicture(New Bitmap(photo), Program.Form2.PictureBox1.Image)
                Assert.Equal(New Size(160, 120), Program.Form2.PictureBox1.Image.Size)
                ' Item 2's folder FD is not in the store.
                Program.Form2.ComboBox1.SelectedIndex = 1
            End Sub,
            Sub() AssertSamePicture(WisEx.My.Resources.yareyare1, Program.Form2.PictureBox1.Image))
        ' Opening the viewer and switching items raises no box of its own.
        Assert.Contains("作業フォルダを作成します", Assert.Single(boxes))
    End Sub

    ''' <summary>
    ''' A step that selects an item in the main list and opens the viewer at it through MenuItem14.
    ''' </summary>
    Private Shared Function Open(ByVal index As Integer) As Action
        Return Sub()
                   Program.Form1.ListBox1.SelectedIndex = index
                   Program.Form1.MenuItem14.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Path of a file in the program's cache folder.
    ''' </summary>
    Private Shared Function Cached(ByVal name As String) As String
        Return Path.Combine(Program.Cache, name)
    End Function

    <Fact>
    Public Sub ShowAWillcomItem_CutsTheHtmlOutOfTheMailForTheOfferOrTheBrowser()
        Program.LayOut()
        ' The expected file holds the HTML with line breaks before and after it, as cut from the
        ' mail.
        Dim html = vbCrLf & "<html><body bgcolor=""#ffffff""><p>ウィルコムからの<b>お知らせ</b>です。</p> <p>料金プランが新しくなりました。</p>" &
                   vbCrLf & "</body></html>" & vbCrLf & vbCrLf
        ' Open(5) shows the last item; the No declines opening it in the standard browser, which
        ' leaves neither the text box nor the browser visible.
        Dim boxes = Program.Run({DialogResult.No}, Open(5),
            Sub()
                Assert.False(Program.Form2.TextBox1.Visible Or Program.Form2.WebBrowser1.Visible)
                ' contents.eht holds the HTML part of the mail, read in code page 932, Shift_JIS.
                Assert.Equal(html, File.ReadAllText(Cached("contents.eht"), System.Text.Encoding.GetEncoding(932)))
            End Sub)
        Assert.Contains("標準ブラウザで開きますか", boxes.Last())

        ' With UnuseIEComponent False the HTML shows in WebBrowser1 and the run shows no box at
        ' all; since the first run's cache is still there, not even the work-folder box appears.
        Program.Configure("UnuseIEComponent", "False")
        boxes = Program.Run({}, Open(5),
            Sub() Assert.True(Program.Form2.WebBrowser1.Visible And Not Program.Form2.TextBox1.Visible))
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ShowAnItem_WithADownloadedFileOrNoDate_ShowsItsFirstTextLineOrSaysWhatIsMissing()
        Program.LayOut()
        ' Item 4 loses its date.
        Dim feed = Path.Combine(Program.FeedBase, "Tmp", "recv.rss"), sjis = System.Text.Encoding.GetEncoding(932)
        ' Removing the 08:00 pubDate leaves item 4 without a date; the file is read and written
        ' back in Shift_JIS.
        File.WriteAllText(feed, File.ReadAllText(feed, sjis).Replace("<pubDate>2026/12/15 08:00</pubDate>", ""), sjis)
        ' A first run creates the cache, so the files written next are found as downloads.
        Program.Run({})
        ' The expected text shows what the viewer takes from this file: the <html> line, the lines
        ' starting with spaces or a tab and the empty line are passed over, and <br> becomes a
        ' line break.
        File.WriteAllLines(Cached("3.txt"), {"<html>", "  <h1>見出し</h1>", vbTab & "字下げ", "", "本文<br>二行目", "後続"}, System.Text.Encoding.GetEncoding(932))
        ' A 1.txt for the weather item changes nothing: the item is still shown as unsupported,
        ' with MenuItem4 off.
        File.WriteAllText(Cached("1.txt"), "<p>天気</p>")
        Dim preview = ""
        Program.Run({}, Open(2),
            Sub()
                Assert.Equal("【経済: 新しい駅が開業】" & vbCrLf & vbCrLf & "本文" & vbCrLf & "二行目" & vbCrLf & vbCrLf & "(2026/12/15 07:30)", Program.Form2.TextBox1.Text)
                Assert.Equal("ダウンロード済み", Program.Form2.Label2.Text)
                ' Back to the preview (action 4).
                Program.Form2.MenuItem6.PerformClick()
                Assert.Equal("【経済: 新しい駅が開業】" & vbCrLf & vbCrLf & "郊外に新しい駅が開業し、朝から多くの人が訪れた。" & vbCrLf & vbCrLf & "(2026/12/15 07:30)", Program.Form2.TextBox1.Text)
                Assert.Equal("W+Infoプレビュー", Program.Form2.Label2.Text)
                ' Back on the preview, MenuItem6 is switched off.
                Assert.False(Program.Form2.MenuItem6.Enabled)
                ' Reopen in the browser (action 3) copies the download to dlcache.htm first.
                Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() Program.Form2.MenuItem11.PerformClick())
                ' dlcache.htm is a byte copy of 3.txt, made before the hand-off throws.
                Assert.Equal(File.ReadAllBytes(Cached("3.txt")), File.ReadAllBytes(Cached("dlcache.htm")))
                Program.Form2.ComboBox1.SelectedIndex = 0
                Assert.Equal("未対応の記事", Program.Form2.Label2.Text)
                Assert.False(Program.Form2.MenuItem4.Enabled)
                ' Index 3 is item 4, whose date was removed, and MenuItem4 is off for it as well.
                Program.Form2.ComboBox1.SelectedIndex = 3
                Assert.EndsWith(vbCrLf & vbCrLf & "(更新日時情報なし)", Program.Form2.TextBox1.Text)
                Assert.False(Program.Form2.MenuItem4.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Navigate_LeftOrEnterClosesTheViewerAndMovesTheList()
        Program.LayOut()
        Dim focus As New List(Of Boolean)
        ' A click on the viewer makes it the active window, as a user's would, so that closing it
        ' hands the item back through Form2_Deactivate.
        Program.Run({}, Open(0), Sub() Program.Click(Program.Form2.Label1),
            Sub()
                ' Enter on the combo box leaves the viewer open; Left then closes it and hands
                ' index 3 back to the main list.
                Program.Form2.ComboBox1.SelectedIndex = 3
                Program.Press(Program.Form2.ComboBox1, Keys.Enter)
                Assert.True(Program.Form2.Visible)
                Program.Press(Program.Form2.ComboBox1, Keys.Left)
            End Sub,
            Sub() Program.WaitFor(Program.Form1.ListBox1.SelectedIndex = 3))
        ' With RLChangeFlag False, Right moves focus to the text box, Back returns it to the combo
        ' box, Left on the combo box moves it to the text box, and Enter closes the viewer.
        Program.Configure("RLChangeFlag", "False")
        Program.Run({}, Open(0), Sub() Program.Click(Program.Form2.Label1),
            Sub()
                Program.Form2.ComboBox1.Focus()
                Program.Press(Program.Form2, Keys.Right)
                focus.Add(Program.Form2.TextBox1.Focused)
                Program.Press(Program.Form2, Keys.Back)
                focus.Add(Program.Form2.ComboBox1.Focused)
                Program.Press(Program.Form2.ComboBox1, Keys.Left)
                focus.Add(Program.Form2.TextBox1.Focused)
                Program.Form2.ComboBox1.SelectedIndex = 4
                ' Enter on the combo box now closes the viewer and hands index 4 back.
                Program.Press(Program.Form2.ComboBox1, Keys.Enter)
            End Sub,
            Sub() Program.WaitFor(Program.Form1.ListBox1.SelectedIndex = 4))
        Assert.Equal({True, True, True}, focus)
    End Sub

    <Fact>
    Public Sub DownloadTheFullArticle_SavesAndShowsItOrReportsTheMissingLinkOrNetworkError()
        Program.LayOut()
        Dim boxes As List(Of String)
        Using Program.ServePages()
            ' Item 3, at index 2, links to article3.html on the local server.
            boxes = Program.Run({}, Open(2),
                Sub()
                    ' MenuItem4 downloads the full article and shows its text between the title
                    ' and the date, with the label saying the download is complete.
                    Program.Form2.MenuItem4.PerformClick()
                    Assert.Equal("【経済: 新しい駅が開業】" & vbCrLf & vbCrLf & "郊外の新駅が今朝開業した。" & vbCrLf & "記念式典には多くの人が集まった。" &
                                 vbCrLf & vbCrLf & vbCrLf & "(2026/12/15 07:30)", Program.Form2.TextBox1.Text)
                    Assert.Equal("ダウンロード完了", Program.Form2.Label2.Text)
                    ' Index 4, item 5, has no link, so MenuItem4 only shows the missing-link box.
                    Program.Form2.ComboBox1.SelectedIndex = 4
                    Program.Form2.MenuItem4.PerformClick()
                End Sub)
        End Using
        ' The download is saved as 3.txt, byte for byte the served page.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Program.Stubs, "pages", "article3.html")), File.ReadAllBytes(Cached("3.txt")))
        Assert.Equal("この記事に詳細記事へのリンク情報はありません。", boxes.Last())
        Dim shown = True
        ' Outside the Using block nothing answers, so downloading item 2 fails with the
        ' network-error box and the viewer is hidden afterwards.
        boxes = Program.Run({}, Open(1),
            Sub() Program.Form2.MenuItem4.PerformClick(),
            Sub() shown = Program.Form2.Visible)
        Assert.StartsWith("ネットワークエラーです:", boxes.Last())
        Assert.False(shown)
    End Sub

    <Fact>
    Public Sub OpenTheSiteOrMail_PreparesTheHandOffToTheDesktop()
        Program.LayOut()
        ' The No answers the standard-browser question that showing the mail item raises.
        Dim boxes = Program.Run({DialogResult.No}, Open(4),
            Sub()
                ' Item 5 has no site link, so MenuItem5 shows a box, the second of the run after
                ' the work-folder box.
                Program.Form2.MenuItem5.PerformClick()
                ' MenuItem8 gets as far as the hand-off to the desktop, which throws.
                Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() Program.Form2.MenuItem8.PerformClick())
                Program.Form2.ComboBox1.SelectedIndex = 5
            End Sub,
            Sub()
                ' The last item opens the local copy of the mail's HTML.
                Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() Program.Form2.MenuItem5.PerformClick())
                ' Before the hand-off, MenuItem5 on the mail item copied contents.eht to
                ' contents.htm.
                Assert.Equal(File.ReadAllBytes(Cached("contents.eht")), File.ReadAllBytes(Cached("contents.htm")))
            End Sub)
        Assert.Equal("この記事にWebサイトへのリンク情報はありません。", boxes(1))
    End Sub

    <Fact>
    Public Sub TextKeysAndContextMenu_MoveTheCaretAndCopy()
        Program.LayOut()
        ' Up and Down move the caret by DescriptionAmount, 5; after F20, the next Up or Down moves
        ' it by DescriptionXcrawlAmount, 20.
        Program.Configure("DescriptionAmount", "5", "DescriptionXcrawlAmount", "20")
        Dim text = Function() Program.Form2.TextBox1
        Dim seen As New List(Of Integer)
        Program.Run({}, Open(0),
            Sub()
                ' From 0: Down 5, Down 10, Up 5. F20 leaves 5, then Down goes to 25. F20 then Up
                ' goes to 5, Up goes to 0 and the next Up stays at 0. F20 then Down goes to 20,
                ' and Down goes to 25.
                For Each key In {Keys.Down, Keys.Down, Keys.Up, Keys.F20, Keys.Down, Keys.F20, Keys.Up, Keys.Up, Keys.F20, Keys.Down, Keys.Down}
                    Program.Press(text(), key)
                    seen.Add(text().SelectionStart)
                Next
                Program.Press(text(), Keys.Enter)
                ' Enter in the text box moves focus back to the combo box.
                Assert.True(Program.Form2.ComboBox1.Focused)
                Program.Form2.MenuItem7.PerformClick()
                ' MenuItem7 and then MenuItem3 leave the whole text on the clipboard.
                Program.Form2.MenuItem3.PerformClick()
                Assert.Equal(text().Text, Clipboard.GetText())
            End Sub)
        ' The text has 46 characters; the steps stop at 0 and at the end.
        Assert.Equal({5, 10, 5, 5, 25, 25, 5, 0, 0, 20, 25}, seen)
    End Sub

    <Fact>
    Public Sub Layout_FollowsTheScreenShapeAndCloseHandsBackTheItem()
        Program.LayOut()
        Program.Run({}, Open(0), Sub() Program.Click(Program.Form2.Label1),
            Sub()
                ' Widening the viewer by 10 makes it lay itself out again.
                Program.Form2.Width += 10
                ' This screen is wider than tall.
                Assert.Equal(New Point(249, 50), Program.Form2.TextBox1.Location)
                ' On this wider-than-tall screen the text box starts at x 249, y 50 and the
                ' picture at x 3, y 193.
                Assert.Equal(New Point(3, 193), Program.Form2.PictureBox1.Location)
                Program.Form2.ComboBox1.SelectedIndex = 2
                ' Closing by MenuItem1 at index 2 hands that index back to the main list.
                Program.Form2.MenuItem1.PerformClick()
            End Sub,
            Sub() Program.WaitFor(Program.Form1.ListBox1.SelectedIndex = 2))
    End Sub

    <Fact>
    Public Sub ShowAnItem_FindsItsPictureInTheDataStoreFolderPastFF()
        Program.LayOut()
        ' The data store under FeedBase that holds the per-item picture folders.
        Dim data = Path.Combine(Program.FeedBase, "Accounts", "Server", "Storage", "DATA")
        ' Item 3 with current F0 and last F2: F0 - (F2 - 3 + 1) + 100 = 100, folder 00.
        File.WriteAllText(Path.Combine(data, "Status.txt"), "01F0 F2")
        ' The picture moves to folder 00, where the wrapped count now points.
        Directory.Move(Path.Combine(data, "FE"), Path.Combine(data, "00"))
        Program.Run({}, Open(2), Sub() Assert.Equal(New Size(160, 120), Program.Form2.PictureBox1.Image.Size))
        ' The picture found in folder 00 is copied into the cache as photo3.jpg.
        Assert.True(File.Exists(Cached("photo3.jpg")))
    End Sub

    <Fact>
    Public Sub ShowAnItem_InAgentMode_TakesThePictureAndMailFromTheAgentsFolder()
        Program.LayOut()
        Dim agent = Program.LayOutAgent()
        Using small As New Bitmap(64, 48)
            ' A 64 by 48 weather_small.jpg in the agent's folder is shown for the weather item
            ' instead of the cache's picture.
            small.Save(Path.Combine(agent, "weather_small.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        ' The agent's mail here is plain HTML after a DOCTYPE line.
        File.WriteAllText(Path.Combine(agent, "contents.eml"), "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN""><p>Agent</p>")
        Program.Configure("UnuseIEComponent", "False")
        Program.Run({}, Open(0),
            Sub()
                Assert.Equal(New Size(64, 48), Program.Form2.PictureBox1.Image.Size)
                File.Delete(Path.Combine(agent, "weather_small.jpg"))
                Program.Form2.ComboBox1.SelectedIndex = 5
            End Sub,
            Sub()
                ' contents.eht is written in the agent's folder, holding only what follows the
                ' DOCTYPE.
                Assert.Equal("<p>Agent</p>", File.ReadAllText(Path.Combine(agent, "contents.eht")))
                ' Back at item 1 with weather_small.jpg deleted, the viewer falls back to the
                ' placeholder picture.
                Program.Form2.ComboBox1.SelectedIndex = 0
            End Sub,
            Sub() AssertSamePicture(WisEx.My.Resources.yareyare1, Program.Form2.PictureBox1.Image))
    End Sub

End Class
