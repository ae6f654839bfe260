Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>The settings screen (Form3), opened from the main window's menu 5.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub Settings_ShowsAndSavesEveryKeyOnOkAndKeepsThemOnCancel()
        ' LayOut restores the settings file from App.config, so the first values shown are the
        ' shipped ones.
        Program.LayOut()
        ' This copy of the real feed in the temp folder is the agent file picked in the file
        ' dialog at the end.
        Dim agentFile = Path.Combine(Path.GetTempPath(), "recv.rss")
        File.Copy(Path.Combine(Program.FeedBase, "Tmp", "recv.rss"), agentFile, True)
        Dim form3 = Function() Program.Form3
        Dim focus As New List(Of Boolean)
        Dim boxes = Program.Run({},
            Sub() Program.Form1.MenuItem6.PerformClick(),
            Sub()
                Assert.Equal(6, form3().NumericUpDown1.Value)
                Assert.Equal(".*(スポニチ|総合運|今日は何の日|各種指標).*", form3().TextBox1.Text)
                ' With agent mode off on the form, the agent path box, its browse button and
                ' NumericUpDown5 all start disabled.
                Assert.False(form3().NumericUpDown5.Enabled Or form3().TextBox2.Enabled Or form3().Button1.Enabled)
                form3().NumericUpDown1.Value = 9
                ' Unchecking CheckBox4 and CheckBox5 disables NumericUpDown6 and NumericUpDown7
                ' and enables NumericUpDown5.
                form3().CheckBox4.CheckState = CheckState.Unchecked
                form3().CheckBox5.CheckState = CheckState.Unchecked
                Assert.False(form3().NumericUpDown6.Enabled Or form3().NumericUpDown7.Enabled)
                Assert.True(form3().NumericUpDown5.Enabled)
                form3().TextBox1.Text = "x"
                ' The saved SkipRegex at the end is still the original pattern, so Button2 puts it
                ' back over the typed x.
                form3().Button2.PerformClick()
                form3().ComboBox1.Focus()
                ' Right on the form moves focus from ComboBox1 to CheckBox4, and Left moves it
                ' back.
                Program.Press(form3(), Keys.Right)
                focus.Add(form3().CheckBox4.Focused)
                Program.Press(form3(), Keys.Left)
                focus.Add(form3().ComboBox1.Focused)
                form3().ScrollControlIntoView(form3().CheckBox8)
                Program.Click(form3().CheckBox8)
            End Sub,
            Sub()
                ' Checking CheckBox8 with a real click enables the browse button, and this step
                ' waits until it does.
                Program.WaitFor(form3().Button1.Enabled)
                ' The agent file does not exist: agent mode is not kept.
                form3().TextBox2.Text = "/nowhere/recv.rss"
                form3().MenuItem1.PerformClick()
            End Sub,
            Sub()
                ' OK saves FontSize1 and applies it at once: the main list and the status bar take
                ' 9, and the viewer's text box takes FontSize2, 11.
                Program.WaitFor(Program.Setting("FontSize1") = "9")
                Assert.Equal(9, Program.Form1.ListBox1.Font.Size)
                Assert.Equal(9, Program.Form1.StatusBar1.Font.Size)
                Assert.Equal(11, Program.Form2.TextBox1.Font.Size)
                Program.Form1.MenuItem6.PerformClick()
            End Sub,
            Sub()
                Assert.Equal(9, form3().NumericUpDown1.Value)
                form3().NumericUpDown1.Value = 12
                ' MenuItem2 closes without saving, so the 12 is lost and FontSize1 stays 9.
                form3().MenuItem2.PerformClick()
            End Sub,
            Sub() Program.Form1.MenuItem6.PerformClick(),
            Sub()
                Program.WaitFor(form3().Visible)
                form3().WindowState = FormWindowState.Maximized
            End Sub,
            Sub() Program.Click(form3().CheckBox8),
            Sub()
                Program.WaitFor(form3().CheckBox8.Checked)
                ' 参照... picks the agent file in the file dialog.
                form3().Button1.PerformClick()
            End Sub,
            Sub()
                ' Types the path into the open file dialog and confirms it, which fills TextBox2.
                Process.Start("xdotool", "type --delay 20 " & agentFile).WaitForExit()
                Process.Start("xdotool", "key Return").WaitForExit()
            End Sub,
            Sub()
                Program.WaitFor(form3().TextBox2.Text = agentFile)
                form3().MenuItem1.PerformClick()
            End Sub,
            Sub() Program.WaitFor(Program.Setting("UseWInfoAgent") = "True"))
        Assert.Equal({True, True}, focus)
        ' Three boxes: the work-folder box, then one agent notice for each OK pressed while agent
        ' mode was checked.
        Assert.Equal(3, boxes.Count)
        Assert.All(boxes.Skip(1), Sub(box) Assert.Contains("W+Info Agentは暫定対応のため", box))
        Assert.Equal({"9", "11", "False", "False", agentFile, ".*(スポニチ|総合運|今日は何の日|各種指標).*"},
                     {Program.Setting("FontSize1"), Program.Setting("FontSize2"), Program.Setting("XcrawlScrollFlag"),
                      Program.Setting("RLChangeFlag"), Program.Setting("WInfoAgentPath"), Program.Setting("SkipRegex")})

        ' Without the settings file, saving and reading back each say so; the fonts still apply.
        boxes = Program.Run({},
            Sub()
                ' The file is deleted inside the run, after start-up has read it, so the settings
                ' screen opened next has no file to read or write.
                File.Delete(Path.Combine(Program.Folder, "WisEx.exe.config"))
                Program.Form1.MenuItem6.PerformClick()
            End Sub,
            Sub()
                form3().NumericUpDown1.Value = 7
                form3().MenuItem1.PerformClick()
            End Sub,
            Sub() Assert.Equal(7, Program.Form1.ListBox1.Font.Size))
        ' Exactly two fatal-error boxes: one from reading the settings and one from saving them.
        Assert.Equal(2, boxes.Where(Function(box) box.StartsWith("致命的なエラーが発生しました:")).Count())
    End Sub

End Class
