Imports System.IO
Imports System.Linq
Imports Xunit

''' <summary>The main window's jobs (Form1), each run from Form1.Main on the sample feed.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub Start_CopiesTheFeedIntoANewCacheAndListsItsTitles()
        Program.LayOut()
        Dim titles As String() = Nothing, combo As String() = Nothing, status As String = Nothing
        Dim boxes = Program.Run({},
            Sub()
                titles = Program.Form1.ListBox1.Items.Cast(Of String).ToArray()
                combo = Program.Form2.ComboBox1.Items.Cast(Of String).ToArray()
                Program.Form1.ListBox1.SelectedIndex = 1
            End Sub,
            Sub() status = Program.Form1.StatusBar1.Text)

        Assert.Contains("作業フォルダを作成します", Assert.Single(boxes))
        Assert.Equal({"天気予報(東京)", "スポーツ: 首位攻防は引き分け", "経済: 新しい駅が開業",
                      "今日は何の日: 12月15日", "お知らせ: リンクのない記事", "ウィルコムからのお知らせ"}, titles)
        Assert.Equal(titles, combo)
        Dim tmp = Path.Combine(Program.FeedBase, "Tmp")
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "recv.rss")), File.ReadAllBytes(Path.Combine(Program.Cache, "w-info.xml")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "weather_large.jpg")), File.ReadAllBytes(Path.Combine(Program.Cache, "weather.jpg")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "contents.eml")), File.ReadAllBytes(Path.Combine(Program.Cache, "willcom.eml")))
        ' The description is cut to 64 characters before StrConv converts it.
        Assert.Equal("首位攻防 A＆B '決着' 勝率50％" & vbCrLf & "延", status)
    End Sub

End Class
