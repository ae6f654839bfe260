''' <summary>
''' Holds the program's display and feed settings as public fields, edits them in a dialog, and
''' stores them in the executable's .config file. On load, the fields are copied into the controls.
''' When the form deactivates with DialogResult.OK, the controls are copied back into the fields.
''' SaveSettings then writes the fields into the appSettings entries, and LoadSettings reads them
''' back and applies the chosen font to controls on Form1 and Form2. MenuItem1 and MenuItem2 set
''' that result and close the form, while the check-box handlers enable or disable the inputs that
''' depend on them.
''' </summary>
Public Class Form3

    ''' <summary>
    ''' FontSize1 sizes the font of Form1's list and status bar, and FontSize2 sizes Form2's combo
    ''' box and text box, as applied at the end of LoadSettings.
    ''' </summary>
    Public FontSize1 As Integer = 6
    Public FontSize2 As Integer = 11
    ''' <summary>
    ''' Index into ComboBox1's list as built in Form3_Load: 0 is "System", 1 the generic monospace
    ''' name, 2 sans serif and 3 serif. The default 2 selects the generic sans-serif family, and a
    ''' stored value outside 0..3 makes the SelectedIndex assignment throw.
    ''' </summary>
    Public FontSelectNumber As Integer = 2
    ''' <summary>
    ''' The family name actually used to build fonts; on OK it is taken from the selected item's
    ''' text, not from the index.
    ''' </summary>
    Public FontSelectFamily As String = "Tahoma"
    Public XcrawlScrollFlag As Boolean = True
    Public XcrawlScrollAmount As Integer = 5
    Public RLChangeFlag As Boolean = True
    Public RLScrollAmount As Integer = 10
    Public DescriptionAmount As Integer = 64
    Public DescriptionXcrawlAmount As Integer = 128
    Public AutoDisconnect As Boolean = True
    ''' <summary>
    ''' Default skip pattern: it matches any text containing one of the four alternatives. Button2
    ''' restores the same literal, so the two must be kept identical.
    ''' </summary>
    Public SkipRegex As String = ".*(スポニチ|総合運|今日は何の日|各種指標).*"
    Public UnuseIEComponent As Boolean = True
    Public UseWInfoAgent As Boolean = True
    Public WInfoAgentPath As String = "\recv.rss"

    ''' <summary>
    ''' Left and Right arrows move focus backward or forward through the tab order, wrapping at the
    ''' ends. Only the form's direct child controls are scanned, so a focused control nested inside
    ''' a container is not found, yet the key is still marked handled.
    ''' </summary>
    Private Sub Form3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim c As Control

        Select Case e.KeyCode
            Case Keys.Right
                For Each c In Me.Controls
                    If c.Focused Then
                        Me.SelectNextControl(c, True, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
            Case Keys.Left
                For Each c In Me.Controls
                    If c.Focused Then
                        Me.SelectNextControl(c, False, True, True, True)
                        Exit For
                    End If
                Next
                e.Handled = True
        End Select

    End Sub

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer

        ' Items must be in the list before SelectedIndex is set a few lines later, or index 2
        ' would be out of range.
        ComboBox1.Items.Clear()
        Dim ary() As String = {"System", FontFamily.GenericMonospace.Name, FontFamily.GenericSansSerif.Name, FontFamily.GenericSerif.Name}
        For i = 0 To ary.Length - 1
            ComboBox1.Items.Add(ary(i))
        Next i

        ComboBox1.SelectedIndex = FontSelectNumber
        ' A field outside a NumericUpDown's Minimum..Maximum range makes the Value assignment
        ' throw ArgumentOutOfRangeException.
        NumericUpDown1.Value = FontSize1
        NumericUpDown2.Value = FontSize2

        CheckBox4.Checked = XcrawlScrollFlag
        ' Setting Checked raises CheckStateChanged only when the state actually changes, so the
        ' dependent inputs are set explicitly here as well.
        If CheckBox4.Checked = False Then
            NumericUpDown6.Enabled = False
            NumericUpDown7.Enabled = False
        End If
        NumericUpDown6.Value = XcrawlScrollAmount
        CheckBox5.Checked = RLChangeFlag
        ' CheckBox5 works inversely: when it is checked, the scroll amount input is disabled.
        If CheckBox5.Checked = True Then
            NumericUpDown5.Enabled = False
        End If
        NumericUpDown5.Value = RLScrollAmount
        NumericUpDown8.Value = DescriptionAmount
        NumericUpDown7.Value = DescriptionXcrawlAmount
        CheckBox7.Checked = AutoDisconnect
        TextBox1.Text = SkipRegex
        CheckBox6.Checked = UnuseIEComponent
        CheckBox8.Checked = UseWInfoAgent
        If CheckBox8.Checked = True Then
            TextBox2.Enabled = True
            Button1.Enabled = True
        End If
        TextBox2.Text = WInfoAgentPath

    End Sub

    ''' <summary>
    ''' Deactivate also fires while the form closes, so settings are committed only when the result
    ''' is OK. On Cancel the fields keep their old values, and the next Load shows those again.
    ''' </summary>
    Private Sub Form3_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

        Select Case Me.DialogResult
            Case Windows.Forms.DialogResult.OK
                FontSelectNumber = ComboBox1.SelectedIndex
                FontSelectFamily = ComboBox1.SelectedItem.ToString
                ' NumericUpDown.Value is Decimal and is narrowed to Integer implicitly, so a
                ' fractional value is rounded.
                FontSize1 = NumericUpDown1.Value
                FontSize2 = NumericUpDown2.Value
                XcrawlScrollFlag = CheckBox4.Checked
                XcrawlScrollAmount = NumericUpDown6.Value
                RLChangeFlag = CheckBox5.Checked
                RLScrollAmount = NumericUpDown5.Value
                DescriptionAmount = NumericUpDown8.Value
                DescriptionXcrawlAmount = NumericUpDown7.Value
                AutoDisconnect = CheckBox7.Checked
                SkipRegex = TextBox1.Text
                UnuseIEComponent = CheckBox6.Checked
                WInfoAgentPath = TextBox2.Text
                ' The agent stays enabled only if the box is ticked and the path names an existing
                ' file. For example, ticked with a missing file gives UseWInfoAgent = False, which
                ' is then saved.
                If System.IO.File.Exists(WInfoAgentPath) = True Then
                    UseWInfoAgent = CheckBox8.Checked
                Else
                    UseWInfoAgent = False
                End If

                ' Saving and then reloading makes the fields hold exactly the text read from the
                ' file, and applies the new fonts to Form1 and Form2.
                SaveSettings()
                LoadSettings()

            Case Windows.Forms.DialogResult.Cancel

        End Select

    End Sub

    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown

    End Sub

    Private Sub NumericUpDown1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumericUpDown1.KeyDown

    End Sub

    Private Sub NumericUpDown2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumericUpDown2.KeyDown
    End Sub

    ''' <summary>
    ''' Builds the file name by appending ".config" to the executable's path, for example app.exe
    ''' becomes app.exe.config. Only existing "add" entries under appSettings are updated; a key
    ''' missing from the file is not created, and unknown keys are left untouched. Integers become
    ''' strings by implicit conversion, and Booleans become "True" or "False", which LoadSettings
    ''' converts back.
    ''' </summary>
    Public Sub SaveSettings()

        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim fileName As String = asm.Location & ".config"

        Try
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.Load(fileName)

            Dim xmlNode_add As Xml.XmlNode

            ' If the configuration or appSettings element is absent, the indexer yields Nothing
            ' and the loop throws. An "add" node without a key or value attribute also throws.
            ' Both cases land in the Catch below.
            For Each xmlNode_add In xmlDoc("configuration")("appSettings")
                If xmlNode_add.Name = "add" Then

                    Select Case xmlNode_add.Attributes.GetNamedItem("key").Value

                        Case "FontSelectNumber"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = FontSelectNumber

                        Case "FontSelectFamily"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = FontSelectFamily

                        Case "FontSize1"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = FontSize1

                        Case "FontSize2"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = FontSize2

                        Case "XcrawlScrollFlag"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = XcrawlScrollFlag.ToString

                        Case "XcrawlScrollAmount"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = XcrawlScrollAmount

                        Case "RLChangeFlag"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = RLChangeFlag.ToString

                        Case "RLScrollAmount"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = RLScrollAmount

                        Case "DescriptionAmount"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = DescriptionAmount

                        Case "DescriptionXcrawlAmount"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = DescriptionXcrawlAmount

                        Case "AutoDisconnect"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = AutoDisconnect.ToString

                        Case "SkipRegex"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = SkipRegex

                        Case "UnuseIEComponent"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = UnuseIEComponent.ToString

                        Case "UseWInfoAgent"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = UseWInfoAgent.ToString

                        Case "WInfoAgentPath"

                            xmlNode_add.Attributes.GetNamedItem("value").Value = WInfoAgentPath

                    End Select
                End If
            Next
            ' The file is written only after every entry has been updated, so a failure part-way
            ' leaves the file unchanged on disk.
            xmlDoc.Save(fileName)

        Catch ex As Exception

            ' The fields already assigned in memory stay changed even though the file was not
            ' saved.
            MessageBox.Show("致命的なエラーが発生しました:" & ex.Message, "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Me.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Reads every known key back into the fields, relying on implicit string conversion: "11"
    ''' becomes 11, "True" becomes True. A failure is reported; fields not read by then keep their
    ''' values.
    ''' </summary>
    Public Sub LoadSettings()

        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim fileName As String = asm.Location & ".config"

        Dim xmlDoc As New System.Xml.XmlDocument
        Try
            xmlDoc.Load(fileName)

            Dim xmlNode_child As System.Xml.XmlNode
            ' An appSettings entry that repeats a key is read in document order, so the last
            ' occurrence wins.
            For Each xmlNode_child In xmlDoc("configuration")("appSettings")
                If xmlNode_child.Name = "add" Then

                    Select Case xmlNode_child.Attributes.GetNamedItem("key").Value

                        Case "FontSelectNumber"

                            FontSelectNumber = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "FontSelectFamily"

                            FontSelectFamily = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "FontSize1"

                            FontSize1 = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "FontSize2"

                            FontSize2 = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "XcrawlScrollFlag"

                            XcrawlScrollFlag = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "XcrawlScrollAmount"

                            XcrawlScrollAmount = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "RLChangeFlag"

                            RLChangeFlag = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "RLScrollAmount"

                            RLScrollAmount = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "DescriptionAmount"

                            DescriptionAmount = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "DescriptionXcrawlAmount"

                            DescriptionXcrawlAmount = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "AutoDisconnect"

                            AutoDisconnect = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "SkipRegex"

                            SkipRegex = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "UnuseIEComponent"

                            UnuseIEComponent = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "UseWInfoAgent"

                            UseWInfoAgent = xmlNode_child.Attributes.GetNamedItem("value").Value

                        Case "WInfoAgentPath"

                            WInfoAgentPath = xmlNode_child.Attributes.GetNamedItem("value").Value

                    End Select
                End If
            Next

        Catch ex As Exception

            ' As in SaveSettings, a failure is reported. The fonts are still applied below.
            MessageBox.Show("致命的なエラーが発生しました:" & ex.Message, "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

        End Try

        ' These lines run even after a failed read, using whatever values the fields hold. Form1
        ' and Form2 are reached through their default instances. A size of zero would make the
        ' Font constructor throw.
        Form1.ListBox1.Font = New Font(FontSelectFamily, FontSize1, FontStyle.Regular)
        Form1.StatusBar1.Font = New Font(FontSelectFamily, FontSize1, FontStyle.Regular)
        Form2.ComboBox1.Font = New Font(FontSelectFamily, FontSize2, FontStyle.Regular)
        Form2.TextBox1.Font = New Font(FontSelectFamily, FontSize2, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' CheckBox4 governs both NumericUpDown6 and NumericUpDown7. The Indeterminate state leaves
    ''' them unchanged.
    ''' </summary>
    Private Sub CheckBox4_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckStateChanged

        With CType(sender, CheckBox)
            Select Case .CheckState
                Case CheckState.Checked
                    NumericUpDown6.Enabled = True
                    NumericUpDown7.Enabled = True
                Case CheckState.Unchecked
                    NumericUpDown6.Enabled = False
                    NumericUpDown7.Enabled = False
            End Select
        End With

    End Sub

    Private Sub CheckBox5_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckStateChanged

        With CType(sender, CheckBox)
            Select Case .CheckState
                Case CheckState.Checked
                    NumericUpDown5.Enabled = False
                Case CheckState.Unchecked
                    NumericUpDown5.Enabled = True
            End Select
        End With

    End Sub

    Private Sub CheckBox8_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckStateChanged

    End Sub

    ''' <summary>
    ''' This is handled on Click rather than CheckStateChanged, so the notices appear only when the
    ''' user clicks, not when Form3_Load sets Checked. It branches on the state after the click has
    ''' toggled it, and enables or disables the path box and browse button to match.
    ''' </summary>
    Private Sub CheckBox8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.Click

        With CType(sender, CheckBox)
            Select Case .CheckState
                Case CheckState.Checked
                    MessageBox.Show("W+Info Agentは暫定対応のため、正常に機能しない場合があります。" & vbNewLine & _
                                    "変更は次回起動時より有効になります。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TextBox2.Enabled = True
                    Button1.Enabled = True
                Case CheckState.Unchecked
                    MessageBox.Show("この機能を解除した場合、変更は次回起動時より有効になります。", "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    TextBox2.Enabled = False
                    Button1.Enabled = False
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Sets OK before closing, so Form3_Deactivate commits and saves the edited values.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel makes Form3_Deactivate skip the commit, discarding the edits.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Resets only the text box; the field changes only if the dialog is later closed with OK.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        TextBox1.Text = ".*(スポニチ|総合運|今日は何の日|各種指標).*"

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim filename As String = ""

        ' The path box is updated only when the dialog returns OK. On cancel, the previous text
        ' stays.
        With New OpenFileDialog
            ' The first filter entry shows only files named recv.rss; the second shows all files.
            .Filter = "W+Info記事ファイル(recv.rss)|recv.rss|すべてのファイル(*.*)|*.*"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                filename = .FileName
                TextBox2.Text = filename
            End If
            ' Disposed explicitly, since the With block creates the dialog without a Using
            ' statement.
            .Dispose()
        End With

    End Sub
End Class
