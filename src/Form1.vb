' Turns a chosen video or audio file into a transcript by running external tools and showing the
' result in three views. A file is picked by dialog or by dropping it on the result box, which
' fills selectedFilePath. The start button then runs ffmpeg to extract and convert the audio into
' mjoks.wav in the startup folder, and starts whisper_runner.exe on that file. The runner's
' timestamped stdout lines collect in txtResult, and its stderr progress drives the status label.
' When the process exits, endofmojiokoshi builds the SRT and plain-text views from txtResult,
' deletes the temporary audio, and moves output.txt next to the source file.
Imports System.Diagnostics
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks

Public Class Form1

    ''' <summary>
    ''' Set only by the file dialog or a drop; empty means nothing is chosen yet. Its folder and
    ''' base name also decide where transcripts are moved and saved.
    ''' </summary>
    Private selectedFilePath As String = ""
    ''' <summary>
    ''' Holds either the source file itself (for mp3, wav or flac) or an MP3 extracted into the
    ''' startup folder. It is reset on each new selection, and cleanup deletes it only for video
    ''' sources.
    ''' </summary>
    Private audioFilePath As String = ""
    Private totalDuration As Double = 0 ' 秒単位で保持
    ''' <summary>
    ''' The current whisper_runner process; it is disposed and replaced on each run, and its Exited
    ''' handler reads this field.
    ''' </summary>
    Private proc As Process
    ''' <summary>
    ''' Typed out one character per Timer1 tick while whisper has not yet reported progress.
    ''' </summary>
    Private statusText As String = "文字起こし準備中.....     "
    ''' <summary>
    ''' Number of characters of statusText currently shown; it wraps to 0 once it passes the text's
    ''' length.
    ''' </summary>
    Private currentPos As Integer = 0
    ''' <summary>
    ''' Restarted when the status animation starts and stopped in endofmojiokoshi, so the final
    ''' status shows the time taken by the whisper run.
    ''' </summary>
    Private sw As New Stopwatch()


    ''' <summary>
    ''' Writes a 44.1 kHz stereo 192k MP3 with libmp3lame; -vn drops the video stream and -y
    ''' overwrites an MP3 left from an earlier run.
    ''' </summary>
    Private Async Function ExtractAudioFromVideo(videoPath As String, outputAudioPath As String) As Task
        Dim ffmpegPath As String = "ffmpeg"
        totalDuration = GetDuration(videoPath)
        lblStatus.Text = "音声抽出・準備中..."
        Dim args As String = $"-y -i ""{videoPath}"" -vn -acodec libmp3lame -ar 44100 -ac 2 -ab 192k ""{outputAudioPath}"""

        Await RunFfmpegWithProgress(ffmpegPath, args, Me.lblStatus, videoPath)
    End Function

    ''' <summary>
    ''' Produces mjoks.wav as 44.1 kHz mono 16-bit PCM. It passes through afftdn noise reduction
    ''' (nf=-20), a volume gain of 3 and a limiter at 0.9, and its progress shows through
    ''' RunFfmpegWithProgress.
    ''' </summary>
    Private Async Function AudioDenoize(videoPath As String) As Task
        Dim ffmpegPath As String = "ffmpeg"
        totalDuration = GetDuration(videoPath)
        lblStatus.Text = "音声ノイズ除去中..."
        Dim output As String = Path.Combine(Application.StartupPath, "mjoks.wav")
        Dim args As String = $"-y -i ""{videoPath}"" -vn -acodec pcm_s16le -ar 44100 -ac 1 -af ""afftdn=nf=-20, volume=3, alimiter=limit=0.9"" ""{output}"""
        Await RunFfmpegWithProgress(ffmpegPath, args, Me.lblStatus, videoPath)
    End Function

    ''' <summary>
    ''' Asks ffprobe for only the container duration as a bare number, so stdout carries a line such
    ''' as "209.520000", which parses to 209.52 seconds.
    ''' </summary>
    Private Async Function GetMediaDurationAsync(filePath As String) As Task(Of Double)
        Dim tcs As New TaskCompletionSource(Of Double)()
        Dim ffprobePath As String = "ffprobe"
        Dim args As String = $"-v error -show_entries format=duration -of default=noprint_wrappers=1:nokey=1 ""{filePath}"""

        Dim probe As New Process()
        probe.StartInfo.FileName = ffprobePath
        probe.StartInfo.Arguments = args
        probe.StartInfo.UseShellExecute = False
        probe.StartInfo.RedirectStandardOutput = True
        probe.StartInfo.CreateNoWindow = True

        ' Runs on a thread-pool thread for each stdout line; TrySetResult keeps the first number
        ' that parses and ignores later lines.
        AddHandler probe.OutputDataReceived, Sub(sender, e)
                                                 If e.Data IsNot Nothing Then
                                                     Dim line As String = e.Data.Trim()
                                                     Dim value As Double = 0
                                                     If Double.TryParse(line, value) Then tcs.TrySetResult(value)
                                                 End If
                                             End Sub

        probe.Start()
        probe.BeginOutputReadLine()
        ' WaitForExit without a timeout also waits for the redirected output to drain, so every
        ' stdout line is handled before the fallback below runs.
        Await Task.Run(Sub() probe.WaitForExit())
        probe.Dispose()
        ' 長さが取得できなかった場合は 0 を返す
        tcs.TrySetResult(0)
        Return Await tcs.Task
    End Function

    ''' <summary>
    ''' The handler returns to the UI at each Await. It finishes once whisper has only been started;
    ''' the transcript and the end steps arrive later through the process events.
    ''' </summary>
    Private Async Sub btnStartTranscribe_Click(sender As Object, e As EventArgs) Handles btnStartTranscribe.Click
        If String.IsNullOrEmpty(selectedFilePath) Then
            MessageBox.Show("ファイルを先に選択してください。")
            Return
        End If

        ' Form1_Load selects index 2, so a selection exists unless the user clears it.
        Dim modelName As String = cmbModel.SelectedItem.ToString()
        ' Goes on only when the model's .pt file is already cached or the user answers OK to the
        ' prompt.
        If Not CheckWhisperModel(modelName) Then
            Return
        End If

        Application.DoEvents()

        Dim ext As String = Path.GetExtension(selectedFilePath).ToLower()
        ' Audio formats go straight to conversion. Other files are first extracted to the startup
        ' folder under the source's base name, so "talk.mp4" becomes StartupPath\talk.mp3.
        If ext = ".mp3" OrElse ext = ".wav" OrElse ext = ".flac" Then
            audioFilePath = selectedFilePath
        Else
            Dim audioName As String = Path.GetFileNameWithoutExtension(selectedFilePath) & ".mp3"
            audioFilePath = Path.Combine(Application.StartupPath, audioName)
            Await ExtractAudioFromVideo(selectedFilePath, audioFilePath)
        End If

        txtResult.Clear()

        ' Both branches write mjoks.wav in the startup folder, which StartWhisperProcess reads.
        ' The plain path resamples to 16 kHz mono, runs without a progress display and waits on a
        ' pool thread so the UI stays responsive.
        If CheckBox3.Checked Then
            Application.DoEvents()
            Await AudioDenoize(audioFilePath)
        Else
            Dim outputPath As String = Path.Combine(Application.StartupPath, "mjoks.wav")
            Dim args As String = $"-y -i ""{audioFilePath}"" -acodec pcm_s16le -ar 16000 -ac 1 ""{outputPath}"""
            Dim convertProc As New Process()
            convertProc.StartInfo.FileName = "ffmpeg"
            convertProc.StartInfo.Arguments = args
            convertProc.StartInfo.CreateNoWindow = True
            convertProc.StartInfo.UseShellExecute = False
            convertProc.Start()
            Await Task.Run(Sub() convertProc.WaitForExit())
            convertProc.Dispose()
        End If

        ' Only starts the runner; completion is handled by the Exited handler set up in
        ' StartWhisperProcess.
        StartWhisperProcess(Path.Combine(Application.StartupPath, "mjoks.wav"))
    End Sub

    ''' <summary>
    ''' Gets the source duration from ffprobe first, then runs ffmpeg on a pool thread and reads its
    ''' stderr, where ffmpeg reports progress as "time=HH:MM:SS.xx". The label parameter shadows the
    ''' form's field of the same name.
    ''' </summary>
    Private Async Function RunFfmpegWithProgress(ffmpegPath As String, args As String, lblStatus As Label, sourcePath As String) As Task
        Dim duration As Double = Await GetMediaDurationAsync(sourcePath)

        Await Task.Run(Sub()
                           Using ffmpegProc As New Process()
                               ffmpegProc.StartInfo.FileName = ffmpegPath
                               ffmpegProc.StartInfo.Arguments = args
                               ffmpegProc.StartInfo.UseShellExecute = False
                               ffmpegProc.StartInfo.RedirectStandardError = True
                               ffmpegProc.StartInfo.CreateNoWindow = True

                               AddHandler ffmpegProc.ErrorDataReceived, Sub(sender, e)
                                                                            If e.Data IsNot Nothing Then
                                                                                ' For example, "time=00:01:30.00" against a duration
                                                                                ' of 180 gives 90 / 180 * 100 = 50%, and values over
                                                                                ' 100 are capped.
                                                                                Dim timeMatch = Regex.Match(e.Data, "time=(\d{2}:\d{2}:\d{2}\.\d+)")
                                                                                If timeMatch.Success Then
                                                                                    Dim currentSec As Double = TimeToSeconds(timeMatch.Groups(1).Value)
                                                                                    ' When ffprobe returned 0, no percentage is shown
                                                                                    ' and the label keeps its text.
                                                                                    If duration > 0 Then
                                                                                        Dim percent As Integer = CInt(currentSec / duration * 100)
                                                                                        If percent > 100 Then percent = 100
                                                                                        ' Marshals to the UI thread. The regex strips any
                                                                                        ' earlier " NN%" suffix so the percentage is
                                                                                        ' replaced, not appended: "音声抽出・準備中... 40%" becomes
                                                                                        ' "音声抽出・準備中... 50%".
                                                                                        lblStatus.Invoke(Sub()
                                                                                                             Dim baseText As String = Regex.Replace(lblStatus.Text, "\s*\d+%$", "")
                                                                                                             lblStatus.Text = $"{baseText} {percent}%"
                                                                                                         End Sub)
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End Sub

                               ffmpegProc.Start()
                               ffmpegProc.BeginErrorReadLine()
                               ' Only stderr is redirected, so ffmpeg's stdout goes nowhere and
                               ' cannot fill a pipe.
                               ffmpegProc.WaitForExit()
                           End Using
                       End Sub)
    End Function


    ''' <summary>
    ''' Picks the source file; resetting audioFilePath keeps a path from an earlier run from being
    ''' reused.
    ''' </summary>
    Private Sub btnLoadFile_Click(sender As Object, e As EventArgs) Handles btnLoadFile.Click
        Using ofd As New OpenFileDialog()
            ofd.Filter = "動画・音声ファイル|*.mp4;*.mov;*.avi;*.mkv;*.wmv;*.mp3;*.wav;*.flac"
            If ofd.ShowDialog() = DialogResult.OK Then
                selectedFilePath = ofd.FileName
                lblStatus.ForeColor = Color.Green
                lblStatus.Text = "【ファイル選択完了】文字起こし開始ボタンを押してください "
                Label2.Text = "文字起こしファイル：【" & System.IO.Path.GetFileName(selectedFilePath) & "】"
                audioFilePath = ""
            End If
        End Using
    End Sub
    Private Sub txtResult_DragEnter(sender As Object, e As DragEventArgs) Handles txtResult.DragEnter
        ' Only file drops are accepted, and they show as a copy.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txtResult_DragDrop(sender As Object, e As DragEventArgs) Handles txtResult.DragDrop
        ' Only the first of several dropped files is used.
        Dim files() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
        If files.Length > 0 Then
            selectedFilePath = files(0)
            lblStatus.ForeColor = Color.Green
            lblStatus.Text = "【ファイル選択完了】文字起こし開始ボタンを押してください "
            Label2.Text = "文字起こしファイル：【" & Path.GetFileName(selectedFilePath) & "】"
            audioFilePath = ""
        End If
        ' ========== Bring main window to front after drop ==========
        Me.TopMost = True
        Me.TopMost = False
    End Sub

    '======== 指定動画のdurationをして秒に換算する関数. ffmpegコマンドは使わない ========
    Private Function TimeToSeconds(timeStr As String) As Double
        ' TimeSpan parses the ffmpeg "time=" value, so "00:01:30.50" gives 90.5 seconds; a string
        ' that fails to parse gives 0.
        Dim ts As TimeSpan
        If TimeSpan.TryParse(timeStr, ts) Then
            Return ts.TotalSeconds
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Reads the duration through the Windows Shell COM object by late binding. It uses the detail
    ''' column of the file's folder, which is shown as text.
    ''' </summary>
    Private Function GetDuration(filePath As String) As Double
        Try
            Dim oShell = CreateObject("Shell.Application")
            Dim dirPath As String = Path.GetDirectoryName(filePath)
            Dim fileName As String = Path.GetFileName(filePath)
            Dim oFolder = oShell.NameSpace(dirPath)
            Dim oFile = oFolder.ParseName(fileName)

            ' プロパティ番号27が「長さ」（環境によって違う場合あり）
            Dim durationStr = oFolder.GetDetailsOf(oFile, 27)
            ' 例: "00:03:29"

            If String.IsNullOrEmpty(durationStr) Then Return 0

            ' "00:03:29" gives 0*3600 + 3*60 + 29 = 209 seconds and "03:29" gives the same. Any
            ' other form is read as a plain number, leaving 0 if that fails, and any exception
            ' also yields 0.
            Dim parts = durationStr.Split(":"c)
            Dim totalSeconds As Double = 0

            If parts.Length = 3 Then
                totalSeconds += Double.Parse(parts(0)) * 3600
                totalSeconds += Double.Parse(parts(1)) * 60
                totalSeconds += Double.Parse(parts(2))
            ElseIf parts.Length = 2 Then
                totalSeconds += Double.Parse(parts(0)) * 60
                totalSeconds += Double.Parse(parts(1))
            Else
                Double.TryParse(durationStr, totalSeconds)
            End If

            Return totalSeconds
        Catch ex As Exception
            Return 0
        End Try
    End Function
    '=======================================================================================

    Private Sub StartWhisperProcess(audioPath As String)
        ' Starts the typing animation, which runs until the runner's first progress line stops it.
        StartStatusAnimation()

        Dim modelName As String = cmbModel.SelectedItem.ToString()

        proc?.Dispose()
        proc = New Process()
        ' Passes the WAV path in quotes and the model name as the two arguments.
        proc.StartInfo.FileName = "whisper_runner.exe"
        proc.StartInfo.Arguments = $"""{audioPath}"" {modelName}"
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.RedirectStandardError = True
        proc.StartInfo.CreateNoWindow = True
        proc.EnableRaisingEvents = True

        ' Keeps only stdout lines containing "-->", the timestamped segments such as "[00:04.500
        ' --> 00:07.000] text". GenerateSRT and GeneratePlainText later parse these lines from
        ' txtResult.
        AddHandler proc.OutputDataReceived, Sub(sender, e)
                                                If Not String.IsNullOrEmpty(e.Data) Then
                                                    Me.Invoke(Sub()
                                                                  If e.Data.Contains("-->") Then
                                                                      txtResult.AppendText(e.Data & Environment.NewLine)
                                                                      txtResult.SelectionStart = txtResult.TextLength
                                                                      txtResult.ScrollToCaret() ' スクロールも下に
                                                                  End If
                                                              End Sub)
                                                End If
                                            End Sub


        AddHandler proc.ErrorDataReceived, Sub(sender, e)
                                               If Not String.IsNullOrEmpty(e.Data) Then

                                                   ' 例: 97%|██████████████████████▌       | 43.9M/45.2M [00:39<00:00, 1.63MiB/s]
                                                   Dim pattern As String = "^\s*(\d+)%\|.*?\|\s*(\d+)/(\d+)"

                                                   ' Matches lines of the form "NN%|bar| current/total"
                                                   ' with whole-number counts; "42%|####| 120/285"
                                                   ' shows as "文字起こし中... 42％ 120/285".
                                                   Dim progressMatch As Match = Regex.Match(e.Data, pattern)

                                                   If progressMatch.Success Then
                                                       ' The first match stops the animation so the
                                                       ' progress text is not overwritten by the next tick.
                                                       StopStatusAnimation() ' ← ステータスアニメーションを停止
                                                       Dim percent As String = progressMatch.Groups(1).Value ' "97" %
                                                       Dim current As String = progressMatch.Groups(2).Value ' "43.9M"
                                                       Dim total As String = progressMatch.Groups(3).Value   ' "45.2M"

                                                       Me.Invoke(Sub()

                                                                     lblStatus.Text = $"文字起こし中... {percent}％ {current}/{total}"
                                                                 End Sub)
                                                   Else
                                                       ' 通常のエラーログはスルー
                                                   End If

                                               End If
                                           End Sub

        ' EnableRaisingEvents above is what makes this event fire.
        AddHandler proc.Exited, Sub(sender, e)
                                    ' Exited arrives off the UI thread, so the finishing work is
                                    ' marshalled back before it touches controls. Exited can come
                                    ' before the last output lines; WaitForExit waits for them.
                                    proc.WaitForExit()
                                    Me.Invoke(Sub()
                                                  StopStatusAnimation()

                                                  lblStatus.ForeColor = Color.Black

                                                  ' Runs on the UI thread, so the finishing steps can
                                                  ' read and write the text boxes directly.
                                                  Call endofmojiokoshi()

                                              End Sub)
                                End Sub


        Try
            ' If Start throws, Exited never fires, so the animation is stopped here and no
            ' transcript files are built.
            proc.Start()
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()
        Catch ex As Exception
            MessageBox.Show("プロセス開始でエラー: " & ex.Message)
            StopStatusAnimation()
        End Try

    End Sub

    ''' <summary>
    ''' Clears the label and restarts the stopwatch, then ticks every 200 ms. currentPos is not
    ''' reset, so typing resumes where it last stopped.
    ''' </summary>
    Private Sub StartStatusAnimation() '==============================ステータスアニメーション開始

        Me.lblStatus.Text = "" ' ステータス初期表示
        Me.Timer1.Interval = 200 ' アニメーション速度（ミリ秒）

        Me.lblStatus.ForeColor = Color.Black

        sw.Restart()
        Me.Timer1.Start()
    End Sub

    ''' <summary>
    ''' Only stops the timer; the label keeps whatever text was last written.
    ''' </summary>
    Private Sub StopStatusAnimation()            '==============================ステータスアニメーション終了
        Me.Timer1.Stop()

    End Sub

    ''' <summary>
    ''' The order matters: the SRT and plain views are built from txtResult before cleanup, then
    ''' output.txt is moved. The elapsed time is formatted like "00:02:05.300".
    ''' </summary>
    Private Sub endofmojiokoshi()                '==============================終了時の処理
        sw.Stop()
        GenerateSRT()
        GeneratePlainText()

        Call CleanupTemporaryAudio()
        Call RenameTranscriptFile(selectedFilePath)

        If CheckBox2.Checked = True Then
            Call OnWhisperCompleted()
        End If

        lblStatus.Text = $"【文字起こし完了】 ({sw.Elapsed.ToString("hh\:mm\:ss\.fff")})"

    End Sub

    ''' <summary>
    ''' Deletes mjoks.wav on every run, but deletes the extracted MP3 only when the source was a
    ''' video, so the user's own audio file is kept.
    ''' </summary>
    Private Sub CleanupTemporaryAudio()          '==============================一時ファイル削除（動画の場合のみ）
        ' 無音化ファイル（mjoks.wav）は常に削除
        File.Delete(Path.Combine(Application.StartupPath, "mjoks.wav"))

        ' 入力が動画だった場合のみ、audioFilePath を削除
        Dim ext = Path.GetExtension(selectedFilePath).ToLower()
        If ext <> ".mp3" AndAlso ext <> ".wav" AndAlso ext <> ".flac" Then
            Try
                If File.Exists(audioFilePath) Then File.Delete(audioFilePath)
            Catch ex As Exception
                ' 無視でOK
            End Try
        End If
    End Sub

    Private Sub OpenFileLocation(filePath As String)

        '      新しいプロセスでフォルダを開き、
        '     エクスプローラーの下記ファイルを選択状態にする
        If IO.File.Exists(filePath) Then
            ' The /select switch opens the folder in Explorer with the file highlighted.
            Process.Start("explorer.exe", "/select,""" & filePath & """")
        Else
            MessageBox.Show("ファイルが見つかりません。")
        End If
    End Sub

    ''' <summary>
    ''' With a statusText of length n, ticks 1 to n show 1 to n characters, tick n+1 clears the
    ''' label, and the cycle repeats every 200 ms.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick       '==============================ステータスアニメーション
        currentPos += 1

        If currentPos > statusText.Length Then
            currentPos = 0
            lblStatus.Text = ""
        Else
            lblStatus.Text = statusText.Substring(0, currentPos)
        End If
    End Sub

    ''' <summary>
    ''' Moves output.txt from the startup folder next to the source as &lt;base&gt;.txt, replacing
    ''' any existing file; D:\v\talk.mp4 gives D:\v\talk.txt. Move errors are ignored, and the
    ''' folder is still opened if CheckBox1 is checked.
    ''' </summary>
    Private Sub RenameTranscriptFile(originalAudioPath As String)               '==============================生成できた文字起こしファイルリネーム
        Dim baseName = Path.GetFileNameWithoutExtension(originalAudioPath)  ' e.g. bar
        Dim dir = Path.GetDirectoryName(selectedFilePath)                   ' ファイルのあるフォルダ
        Dim oldFile = Path.Combine(Application.StartupPath, "output.txt")   ' Python 出力
        Dim newFile = Path.Combine(dir, baseName & ".txt")                  ' 新ファイル名

        If File.Exists(oldFile) Then
            Try
                ' 既存があれば上書き（削除してから移動）
                If File.Exists(newFile) Then File.Delete(newFile)
                File.Move(oldFile, newFile)
            Catch ex As Exception
            End Try
        End If
        If CheckBox1.Checked = True Then
            Call OpenFileLocation(newFile)
        End If
    End Sub

    Private Sub ShowBalloonTip(title As String, text As String, durationMS As Integer)
        ' The icon is made visible first, because a balloon tip shows only from a visible tray
        ' icon.
        NotifyIcon1.Visible = True
        NotifyIcon1.BalloonTipTitle = title
        NotifyIcon1.BalloonTipText = text
        NotifyIcon1.ShowBalloonTip(durationMS)
    End Sub
    Private Sub OnWhisperCompleted()
        ShowBalloonTip("文字起こし完了", "文字起こしが正常に完了しました。", 3000)
    End Sub

    ''' <summary>
    ''' Turns each "[start --&gt; end] text" line into a numbered block. "[00:04.500 --&gt;
    ''' 00:07.000] Hi" becomes "1", "00:00:04,500 --&gt; 00:00:07,000", "Hi". Lines that don't match
    ''' are skipped without using up a number.
    ''' </summary>
    Private Sub GenerateSRT()                          '==============================SRT生成
        Dim lines = txtResult.Lines ' テキストボックスの各行を配列に
        Dim srtBuilder = New System.Text.StringBuilder()

        ' The SRT text therefore begins with one empty line before the first block.
        srtBuilder.AppendLine() ' 空行
        Dim index As Integer = 1
        Dim srtList As New List(Of String)

        For Each line In lines
            If String.IsNullOrWhiteSpace(line) Then Continue For ' 空行スキップ

            Dim lineMatch = System.Text.RegularExpressions.Regex.Match(line, "\[(.*?)\] (.+)")
            If lineMatch.Success Then
                Dim timeRange = lineMatch.Groups(1).Value
                Dim content = lineMatch.Groups(2).Value

                ' Needs exactly one " --> " separator; any other split skips the line.
                Dim times = timeRange.Split({" --> "}, StringSplitOptions.None)
                If times.Length = 2 Then
                    Dim srtEntry = New System.Text.StringBuilder()
                    srtEntry.AppendLine(index.ToString())
                    srtEntry.AppendLine($"{FixSRTTime(times(0))} --> {FixSRTTime(times(1))}")
                    srtEntry.AppendLine(content)
                    ' Trimming the trailing newline lets the Join below decide the spacing, so
                    ' each pair of blocks is separated by exactly one blank line.
                    srtList.Add(srtEntry.ToString().TrimEnd()) ' エントリの最後の改行だけ削って追加
                    index += 1
                End If
            End If
        Next

        ' ブロック間に空行を1つ入れて連結して出力
        srtBuilder.Append(String.Join(Environment.NewLine & Environment.NewLine, srtList))

        txtSRTResult.Text = srtBuilder.ToString()

    End Sub

    Private Function FixSRTTime(input As String) As String           '==============================SRT生成用時間フォーマット整形
        ' "00:04.500" gets the hour field through ToSRTTime and becomes "00:00:04,500"; a time that
        ' already has hours only swaps the decimal point for a comma.
        If input.Trim().Split(":"c).Length = 2 Then Return ToSRTTime(input.Trim())
        Return input.Trim().Replace("."c, ","c)
    End Function

    ''' <summary>
    ''' Drops the bracketed timestamp and keeps only the text, with a blank line after each segment.
    ''' </summary>
    Private Sub GeneratePlainText()                 '==============================タイムスタンプ無のテキスト生成
        Dim lines = txtResult.Lines ' テキストボックスの各行を配列に
        Dim plainBuilder = New System.Text.StringBuilder()

        For Each line In lines
            If String.IsNullOrWhiteSpace(line) Then
                Continue For ' 空行スキップ
            End If

            Dim lineMatch = System.Text.RegularExpressions.Regex.Match(line, "\[(.*?)\] (.+)")
            If lineMatch.Success Then
                Dim content = lineMatch.Groups(2).Value ' タイムスタンプを除いた本文
                plainBuilder.AppendLine(content) ' テキストのみを改行区切りで追加
                plainBuilder.AppendLine() ' 空行追加
            End If
        Next
        ' TrimEnd removes the last blank line, so the text ends with a single CRLF; with no
        ' segments the view holds only that CRLF.
        Dim plainText As String = plainBuilder.ToString().TrimEnd() & vbCrLf
        txtPlainResult.Text = plainText
    End Sub

    ''' <summary>
    ''' Accepts only "m:s.f" input, padding minutes and seconds on the left and milliseconds on the
    ''' right: "4:5.5" becomes "00:04:05,500". Any other shape becomes "00:00:00,000".
    ''' </summary>
    Private Function ToSRTTime(input As String) As String           '==============================SRT生成用タイムスタンプフォーマット整形
        Dim parts = input.Split(":"c)
        If parts.Length = 2 Then
            Dim min = parts(0).PadLeft(2, "0"c)
            Dim sec = parts(1).Split("."c)
            If sec.Length = 2 Then
                Dim ss = sec(0).PadLeft(2, "0"c)
                Dim ms = sec(1).PadRight(3, "0"c)
                Return $"00:{min}:{ss},{ms}"
            End If
        End If
        Return "00:00:00,000"
    End Function

    Private Function CheckWhisperModel(modelName As String) As Boolean
        ' Looks in the per-user Whisper cache; the model "small" is checked at
        ' %USERPROFILE%\.cache\whisper\small.pt.
        Dim modelPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".cache\whisper", modelName & ".pt")

        If File.Exists(modelPath) Then
            Return True ' モデル存在している
        Else
            Dim result = MessageBox.Show($"{modelName} モデルが見つかりません。ダウンロードしますか？", "Whisper モデル確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            Return result = DialogResult.OK
        End If
    End Function

    ''' <summary>
    ''' Saves the visible tab beside the source file. Tab 0 goes to &lt;base&gt;.txt, the same name
    ''' RenameTranscriptFile moves output.txt to, so that file gets overwritten. Tab 1 goes to
    ''' &lt;base&gt;_plain.txt and tab 2 to &lt;base&gt;.srt.
    ''' </summary>
    Private Sub btnSaveCurrentView_Click(sender As Object, e As EventArgs) Handles btnSaveCurrentView.Click                  '==============================選択中のタブ形式で保存
        If String.IsNullOrEmpty(selectedFilePath) Then
            MessageBox.Show("保存する元ファイルが選択されていません。")
            Return
        End If

        ' 表示中のタブから内容とファイル拡張子を取得
        Dim contentToSave As String = ""
        Dim extension As String = ""

        ' Any other tab index leaves the content empty and falls into the nothing-to-save message.
        Select Case TabControl1.SelectedIndex
            Case 0 ' txtResult: タイムスタンプ付き
                contentToSave = txtResult.Text
                extension = ".txt"
            Case 2 ' txtSRTResult: SRT形式
                contentToSave = txtSRTResult.Text
                extension = ".srt"
            Case 1 ' txtPlainResult: テキストだけ
                contentToSave = txtPlainResult.Text
                extension = "_plain.txt"
        End Select

        If String.IsNullOrWhiteSpace(contentToSave) Then
            MessageBox.Show("保存するテキストがありません。")
            Return
        End If

        Try
            Dim dir = Path.GetDirectoryName(selectedFilePath)
            Dim baseName = Path.GetFileNameWithoutExtension(selectedFilePath)
            Dim savePath = Path.Combine(dir, baseName & extension)

            ' Encoding.UTF8 writes a byte-order mark at the start of the file.
            File.WriteAllText(savePath, contentToSave, System.Text.Encoding.UTF8)
            If CheckBox1.Checked = True Then
                Call OpenFileLocation(savePath)
            End If

            MessageBox.Show($"保存しました: {savePath}")
        Catch ex As Exception
            MessageBox.Show("保存に失敗しました: " & ex.Message)
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Gives cmbModel a default selection, which the start button and StartWhisperProcess read
        ' through SelectedItem.
        cmbModel.SelectedIndex = 2

    End Sub
    ''' <summary>
    ''' Runs only when the TabControl is owner-drawn. It paints the selected tab pink and the others
    ''' blue, then draws each tab's title.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControl1.DrawItem         '==============================選択タブ切り替え時の色変化
        Dim tc = CType(sender, TabControl)
        Dim g = e.Graphics
        Dim tabBounds = tc.GetTabRect(e.Index)

        ' 背景色変更（選択中は明るい色、非選択は通常色）
        If e.Index = tc.SelectedIndex Then
            ' 選択中タブの背景色を変更
            g.FillRectangle(Brushes.LightPink, tabBounds) ' 明るい赤
        Else
            ' 非選択タブの背景色を変更
            g.FillRectangle(Brushes.LightBlue, tabBounds)
        End If

        ' タイトル描画
        Dim tabText As String = tc.TabPages(e.Index).Text
        ' Centers the title both ways within the tab's rectangle.
        Dim sf As New StringFormat() With {
            .Alignment = StringAlignment.Center,
            .LineAlignment = StringAlignment.Center
        }
        g.DrawString(tabText, tc.Font, Brushes.Black, tabBounds, sf)
    End Sub

End Class
