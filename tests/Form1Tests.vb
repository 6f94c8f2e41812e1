' Drives Form1 as the program makes it. Run from the build folder, under a display, with HOME
' holding .cache/whisper/small.pt (see the README's test command).
Public Class Form1Tests

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' With no other context on the thread, WinForms installs its own, so Form1's Await
    ' continuations come back to this thread.
    Private Shared Function ShowForm() As Form1
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ' Runs action and closes the MessageBox it shows; returns its message, or Nothing when none
    ' was shown. The message is read from Mono's MessageBoxForm.
    Private Shared Function CloseMessage(action As Action) As String
        Dim message As String = Nothing
        Using timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f IsNot Form1).ToList()
                                           message = CStr(box.GetType().GetField("msgbox_text", Flags).GetValue(box))
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return message
    End Function

    Private Shared Sub Drop(form As Form1, filePath As String)
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, {filePath}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", Flags).Invoke(form.txtResult, {args})
    End Sub

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    End Function

    Private Shared Sub Run(program As String, arguments As String)
        Using p = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardError = True})
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    Private Shared Function Speech(folder As String) As String
        Dim wav = Path.Combine(folder, "speech.wav")
        Run("espeak-ng", $"-w ""{wav}"" ""hello world. this is a test of the speech recognition system.""")
        Return wav
    End Function

    Private Shared Sub Transcribe(form As Form1, filePath As String)
        Drop(form, filePath)
        form.btnStartTranscribe.PerformClick()
        Dim waited = Stopwatch.StartNew()
        Do Until form.lblStatus.Text.StartsWith("【文字起こし完了】")
            Assert.True(waited.Elapsed < TimeSpan.FromMinutes(2), form.lblStatus.Text)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Dim stamped = form.txtResult.Lines.Where(Function(l) l.Contains("-->")).ToList()
        Assert.NotEmpty(stamped)
        ' The runner gives minutes and seconds under an hour; SRT needs the hour field.
        Dim first = Regex.Match(stamped(0), "^\[(\d\d:\d\d)\.(\d{3}) --> (\d\d:\d\d)\.(\d{3})\] (\S.*)$")
        Assert.True(first.Success, stamped(0))
        Assert.Contains($"1{vbLf}00:{first.Groups(1)},{first.Groups(2)} --> 00:{first.Groups(3)},{first.Groups(4)}", form.txtSRTResult.Text.Replace(vbCr, ""))
        Assert.StartsWith(first.Groups(5).Value, form.txtPlainResult.Text)
        ' Every line the runner printed reaches the views, the last one included.
        Assert.EndsWith(stamped.Last().Substring(stamped.Last().IndexOf("] ") + 2), form.txtSRTResult.Text)
        Assert.False(File.Exists(Path.Combine(Application.StartupPath, "mjoks.wav")))
        Dim transcript = Path.Combine(Path.GetDirectoryName(filePath), Path.GetFileNameWithoutExtension(filePath) & ".txt")
        Assert.StartsWith(first.Groups(5).Value, File.ReadAllText(transcript))
    End Sub

    <Fact>
    Public Sub Start_ShowsSmallModelAndColouredTabs()
        Using form = ShowForm()
            Assert.Equal("small", form.cmbModel.SelectedItem)
            ' Paints each tab through the DrawItem event, as the TabControl does.
            Using shot As New Bitmap(form.TabControl1.Width, form.TabControl1.Height), g = Graphics.FromImage(shot)
                For Each index In {0, 1}
                    Dim tab = form.TabControl1.GetTabRect(index)
                    GetType(TabControl).GetMethod("OnDrawItem", Flags).Invoke(form.TabControl1, {New DrawItemEventArgs(g, form.Font, tab, index, DrawItemState.None)})
                    Assert.Equal(If(index = 0, Color.LightPink, Color.LightBlue).ToArgb(), shot.GetPixel(tab.Left + 2, tab.Top + 2).ToArgb())
                Next
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Drop_NamesTheFile()
        Using form = ShowForm()
            Drop(form, "/tmp/a/talk.mp4")
            Assert.Equal(Color.Green, form.lblStatus.ForeColor)
            Assert.StartsWith("【ファイル選択完了】", form.lblStatus.Text)
            Assert.Contains("【talk.mp4】", form.Label2.Text)
        End Using
    End Sub

    ' Each tab saves beside the source under its own name; with CheckBox1 checked the folder is
    ' opened (the explorer stand-in) and the save still reports success.
    <Fact>
    Public Sub Save_WritesTheShownTab()
        Using form = ShowForm()
            Assert.Equal("保存する元ファイルが選択されていません。", CloseMessage(AddressOf form.btnSaveCurrentView.PerformClick))
            Dim folder = NewFolder()
            Drop(form, Path.Combine(folder, "talk.mp4"))
            form.CheckBox1.Checked = True
            form.txtResult.Text = "[00:00:01.000 --> 00:00:02.000] hi"
            form.txtPlainResult.Text = "hi"
            form.txtSRTResult.Text = "1"
            For Each saved In {New With {.Tab = 0, .Name = "talk.txt", .Text = form.txtResult.Text},
                               New With {.Tab = 1, .Name = "talk_plain.txt", .Text = "hi"},
                               New With {.Tab = 2, .Name = "talk.srt", .Text = "1"}}
                form.TabControl1.SelectedIndex = saved.Tab
                Dim target = Path.Combine(folder, saved.Name)
                Assert.Equal("保存しました: " & target, CloseMessage(AddressOf form.btnSaveCurrentView.PerformClick))
                Assert.Equal(saved.Text, File.ReadAllText(target))
            Next
            form.txtSRTResult.Text = " "
            File.Delete(Path.Combine(folder, "talk.srt"))
            Assert.Equal("保存するテキストがありません。", CloseMessage(AddressOf form.btnSaveCurrentView.PerformClick))
            Assert.False(File.Exists(Path.Combine(folder, "talk.srt")))
        End Using
    End Sub

    <Fact>
    Public Sub Transcribe_AudioFile()
        Using form = ShowForm()
            form.CheckBox2.Checked = True
            Dim wav = Speech(NewFolder())
            Transcribe(form, wav)
            Assert.True(File.Exists(wav))
            ' Mono's NotifyIcon does not join the form's components; left to its finalizer after a
            ' balloon, it fails as the runner exits.
            form.NotifyIcon1.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub Transcribe_VideoFile_DeletesTheExtractedAudio()
        Using form = ShowForm()
            Dim folder = NewFolder()
            Dim video = Path.Combine(folder, "clip.mp4")
            Run("ffmpeg", $"-f lavfi -i color=c=black:s=64x64 -i ""{Speech(folder)}"" -shortest -c:v mpeg4 ""{video}""")
            Transcribe(form, video)
            Assert.False(File.Exists(Path.Combine(Application.StartupPath, "clip.mp3")))
        End Using
    End Sub

    <Fact>
    Public Sub Transcribe_WithNoiseRemoval()
        Using form = ShowForm()
            form.CheckBox3.Checked = True
            Transcribe(form, Speech(NewFolder()))
        End Using
    End Sub

    ' No file chosen, or a missing model answered with Cancel: nothing runs.
    <Fact>
    Public Sub Transcribe_StopsBeforeRunning()
        Using form = ShowForm()
            Assert.Equal("ファイルを先に選択してください。", CloseMessage(AddressOf form.btnStartTranscribe.PerformClick))
            Drop(form, Path.Combine(NewFolder(), "talk.wav"))
            form.cmbModel.SelectedItem = "tiny"
            Assert.Equal("tiny モデルが見つかりません。ダウンロードしますか？", CloseMessage(AddressOf form.btnStartTranscribe.PerformClick))
            Assert.StartsWith("【ファイル選択完了】", form.lblStatus.Text)
            Assert.False(form.Timer1.Enabled)
        End Using
    End Sub

    ' SRT numbers count only the lines that parse, times take the hour field and a comma, and the
    ' plain view puts a blank line after each line.
    <Fact>
    Public Sub Views_FollowTheirRules()
        Using form = ShowForm()
            form.txtResult.Text = String.Join(vbCrLf, "[00:01.000 --> 00:02.500] hello", "no stamp", "[01:00:03.000 --> 01:00:04.000] world")
            GetType(Form1).GetMethod("GenerateSRT", Flags).Invoke(form, Nothing)
            GetType(Form1).GetMethod("GeneratePlainText", Flags).Invoke(form, Nothing)
            Assert.Equal({"", "1", "00:00:01,000 --> 00:00:02,500", "hello", "", "2", "01:00:03,000 --> 01:00:04,000", "world"}, form.txtSRTResult.Text.Replace(vbCr, "").Split(CChar(vbLf)))
            Assert.Equal("hello" & vbLf & vbLf & "world" & vbLf, form.txtPlainResult.Text.Replace(vbCr, ""))
        End Using
    End Sub

End Class
