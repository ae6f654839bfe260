Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Starts WisEx as its users do (Form1.Main) on a thread of its own, so that each run gets new
''' default form instances, and plays a script there as a user would: every message box is
''' answered (OK where it has only OK, else the next of the given answers) and its text kept;
''' every step runs in turn once the main window is shown and no box is open. The first failure
''' ends the run and is thrown again to the test.
''' </summary>
Friend NotInheritable Class Program

    Public Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(WisEx.Form1).Assembly.Location)
    Public Shared ReadOnly Cache As String = Path.Combine(Folder, "cache")
    Public Shared ReadOnly FeedBase As String = "/Application Data/FeedBase"
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(Folder, "../../../.."))
    Public Shared ReadOnly Stubs As String = Path.Combine(Root, "stubs")
    Private Shared ReadOnly Config As String = Path.Combine(Folder, "WisEx.exe.config")

    Public Shared ReadOnly Property Form1 As WisEx.Form1
        Get
            Return WisEx.My.MyProject.Forms.Form1
        End Get
    End Property

    Public Shared ReadOnly Property Form2 As WisEx.Form2
        Get
            Return WisEx.My.MyProject.Forms.Form2
        End Get
    End Property

    Public Shared ReadOnly Property Form3 As WisEx.Form3
        Get
            Return WisEx.My.MyProject.Forms.Form3
        End Get
    End Property

    ''' <summary>
    ''' Lays out the sample feed of stubs/FeedBase where the program reads it, with the program's
    ''' own settings and no cache folder.
    ''' </summary>
    Public Shared Sub LayOut()
        If Directory.Exists(FeedBase) Then Directory.Delete(FeedBase, True)
        Copy(Path.Combine(Stubs, "FeedBase"), FeedBase)
        If Directory.Exists(Cache) Then Directory.Delete(Cache, True)
        File.Copy(Path.Combine(Root, "src", "App.config"), Config, True)
    End Sub

    ''' <summary>Puts a copy of the sample feed into an agent's folder and turns agent mode on for it.</summary>
    Public Shared Function LayOutAgent() As String
        Dim agent = Path.Combine(Path.GetTempPath(), "wisex-agent")
        If Directory.Exists(agent) Then Directory.Delete(agent, True)
        Directory.CreateDirectory(agent)
        Dim feed = Path.Combine(agent, "recv.rss")
        File.Copy(Path.Combine(FeedBase, "Tmp", "recv.rss"), feed)
        File.SetLastWriteTime(feed, Date.Now)
        Configure("UseWInfoAgent", "True", "WInfoAgentPath", feed)
        Return agent
    End Function

    Private Shared Sub Copy(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f In Directory.GetFiles(source)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d In Directory.GetDirectories(source)
            Copy(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Sets keys of the program's settings file, WisEx.exe.config.</summary>
    Public Shared Sub Configure(ByVal ParamArray keyValues As String())
        Dim doc As New Xml.XmlDocument()
        doc.Load(Config)
        For i = 0 To keyValues.Length - 1 Step 2
            doc.SelectSingleNode("//add[@key='" & keyValues(i) & "']").Attributes("value").Value = keyValues(i + 1)
        Next
        doc.Save(Config)
    End Sub

    Public Shared Function Setting(ByVal key As String) As String
        Dim doc As New Xml.XmlDocument()
        doc.Load(Config)
        Return doc.SelectSingleNode("//add[@key='" & key & "']").Attributes("value").Value
    End Function

    ''' <summary>Presses and releases a key on a control, as its window would pass it on.</summary>
    Public Shared Sub Press(ByVal target As Control, ByVal key As Keys)
        Raise(target, "OnKeyDown", New KeyEventArgs(key))
        If key = Keys.Enter Then Raise(target, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Raise(target, "OnKeyUp", New KeyEventArgs(key))
    End Sub

    ''' <summary>Clicks the middle of a control with the X server's pointer, as a user would.</summary>
    Public Shared Sub Click(ByVal target As Control)
        Dim p = target.PointToScreen(New Drawing.Point(target.Width \ 2, target.Height \ 2))
        Process.Start("xdotool", "mousemove " & p.X & " " & p.Y & " click 1").WaitForExit()
    End Sub

    Private Shared Sub Raise(ByVal target As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>Serves stubs/pages on 127.0.0.1:8731, where the sample feed's links point.</summary>
    Public Shared Function ServePages() As Net.HttpListener
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:8731/")
        listener.Start()
        Dim answer As AsyncCallback = Nothing
        answer = Sub(result)
                     Dim context As Net.HttpListenerContext
                     Try
                         context = listener.EndGetContext(result)
                     Catch ex As Exception
                         Return
                     End Try
                     listener.BeginGetContext(answer, Nothing)
                     Dim page = Path.Combine(Stubs, "pages", Path.GetFileName(context.Request.Url.AbsolutePath))
                     If File.Exists(page) Then
                         Dim data = File.ReadAllBytes(page)
                         context.Response.OutputStream.Write(data, 0, data.Length)
                     Else
                         context.Response.StatusCode = 404
                     End If
                     context.Response.Close()
                 End Sub
        listener.BeginGetContext(answer, Nothing)
        Return listener
    End Function

    ''' <summary>The texts of the boxes that the last run showed.</summary>
    Public Shared Boxes As List(Of String)

    ''' <summary>Whether the last run's program ended before the test closed its windows.</summary>
    Public Shared EndedByItself As Boolean

    ''' <summary>Runs the program through the steps; returns the texts of the boxes it showed.</summary>
    Public Shared Function Run(ByVal answers As DialogResult(), ByVal ParamArray steps As Action()) As List(Of String)
        Dim shownBoxes As New List(Of String)
        Boxes = shownBoxes
        Dim replies As New Queue(Of DialogResult)(answers)
        Dim position = 0, tries = 0
        Dim failure As Exception = Nothing
        Dim shown As Boolean = False, pending As Boolean = False, closing As Boolean = False
        Dim thread As New Thread(CType(
            Sub()
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each box As Form In Application.OpenForms
                            If box.GetType().Name = "MessageBoxForm" Then
                                If box.DialogResult <> DialogResult.None Then Return
                                shownBoxes.Add(CStr(Field(box, "msgbox_text")))
                                If CType(Field(box, "msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.OK Then
                                    box.DialogResult = DialogResult.OK
                                ElseIf replies.Count > 0 Then
                                    box.DialogResult = replies.Dequeue()
                                Else
                                    box.DialogResult = DialogResult.No
                                End If
                                Return
                            End If
                        Next
                        If Not shown OrElse pending Then Return
                        If failure Is Nothing AndAlso position < steps.Length Then
                            ' Run from the message queue, not from this tick, so that the timer
                            ' ticks again while the step waits in a modal window.
                            Dim [step] = steps(position)
                            position += 1
                            pending = True
                            Form1.BeginInvoke(New MethodInvoker(
                                Sub()
                                    pending = False
                                    Try
                                        [step]()
                                        tries = 0
                                    Catch ex As NotYet When tries < 30
                                        tries += 1
                                        position -= 1
                                    Catch ex As Exception
                                        If failure Is Nothing Then failure = ex
                                    End Try
                                End Sub))
                        Else
                            ' The windows are closed one a tick, the last opened first.
                            closing = True
                            Dim open = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                            If open Is Nothing Then Application.ExitThread() Else open.Close()
                        End If
                    End Sub
                AddHandler Form1.Shown, Sub() shown = True
                timer.Start()
                Try
                    WisEx.Form1.Main()
                Catch ex As Exception
                    If failure Is Nothing Then failure = ex
                End Try
                EndedByItself = Not closing
                timer.Dispose()
                ' The viewer and the settings are only hidden; their windows go with this run.
                Form2.Dispose()
                Form3.Dispose()
                Application.DoEvents()
            End Sub, ThreadStart))
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(60000) Then Throw New TimeoutException("WisEx did not close")
        If failure IsNot Nothing Then Throw New Exception("WisEx run failed", failure)
        Return shownBoxes
    End Function

    ''' <summary>Lets a step wait, a tick at a time for up to 3 s, until the program has done something.</summary>
    Public Shared Sub WaitFor(ByVal condition As Boolean, <Runtime.CompilerServices.CallerLineNumber> Optional ByVal line As Integer = 0)
        If Not condition Then Throw New NotYet("still waiting at line " & line)
    End Sub

    Private Class NotYet
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Private Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(target)
    End Function

End Class
