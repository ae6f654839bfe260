Imports System.Drawing
Imports System.IO
Imports Xunit

''' <summary>The article viewer's jobs (Form2), opened from the main window's menu 1.</summary>
Public Class ViewerTests

    Private Shared Sub AssertSamePicture(ByVal expected As Image, ByVal actual As Image)
        Dim e = CType(expected, Bitmap), a = CType(actual, Bitmap)
        Assert.Equal(e.Size, a.Size)
        For Each p In {New Point(0, 0), New Point(e.Width \ 2, e.Height \ 2), New Point(e.Width - 1, e.Height - 1)}
            Assert.Equal(e.GetPixel(p.X, p.Y).ToArgb(), a.GetPixel(p.X, p.Y).ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub ShowAnItem_TakesItsPictureFromTheCacheTheDataStoreOrThePlaceholder()
        Program.LayOut()
        Dim photo = Path.Combine(Program.Cache, "photo3.jpg")
        Dim boxes = Program.Run({},
            Sub() Program.Form1.MenuItem14.PerformClick(),
            Sub()
                Assert.Equal("[ 1 / 6 ]", Program.Form2.Label1.Text)
                Assert.Equal("【天気予報(東京)】" & vbCrLf & vbCrLf & "晴れ のち くもり" & vbCrLf & "最高 12℃ 最低 3℃" &
                             vbCrLf & vbCrLf & "(2026/12/15 06:00)", Program.Form2.TextBox1.Text)
                Assert.Equal("W+Infoプレビュー", Program.Form2.Label2.Text)
                AssertSamePicture(New Bitmap(Path.Combine(Program.Cache, "weather.jpg")), Program.Form2.PictureBox1.Image)
                Assert.False(File.Exists(photo))
                ' Status.txt "0102 06": item 3 lies in folder 02 - (06 - 3 + 1) + 100 = FE.
                Program.Form2.ComboBox1.SelectedIndex = 2
            End Sub,
            Sub()
                AssertSamePicture(New Bitmap(photo), Program.Form2.PictureBox1.Image)
                Assert.Equal(New Size(160, 120), Program.Form2.PictureBox1.Image.Size)
                ' Item 2's folder FD is not in the store.
                Program.Form2.ComboBox1.SelectedIndex = 1
            End Sub,
            Sub() AssertSamePicture(WisEx.My.Resources.yareyare1, Program.Form2.PictureBox1.Image))
        Assert.Contains("作業フォルダを作成します", Assert.Single(boxes))
    End Sub

End Class
