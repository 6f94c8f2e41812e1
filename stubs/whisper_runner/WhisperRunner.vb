' Stand-in for the outside Whisper runner, which is not here. Form1.StartWhisperProcess starts it
' as whisper_runner.exe "<wav>" <model>. It hands recognition to Debian's pocketsphinx
' (pocketsphinx_continuous with the pocketsphinx-en-us model, whatever model is named) and gives
' what Form1 reads: a "[mm:ss.fff --> mm:ss.fff] text" line an utterance on stdout (hours lead
' only from an hour on), "NN%|bar| frames/total" progress on stderr, and output.txt beside the
' audio, each line of the transcript followed by a blank line.
Module WhisperRunner

    Function Main(args As String()) As Integer
        Dim audioPath As String = Path.GetFullPath(args(0))
        ' pocketsphinx wants 16 kHz 16-bit mono; raw PCM makes 320 bytes a 10 ms frame.
        Dim rawPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".raw")
        Dim convert = Process.Start(New ProcessStartInfo("ffmpeg", $"-v error -y -i ""{audioPath}"" -f s16le -ar 16000 -ac 1 ""{rawPath}""") With {.UseShellExecute = False})
        convert.WaitForExit()
        If convert.ExitCode <> 0 Then
            Console.Error.WriteLine("音声を読み込めません: " & audioPath)
            File.Delete(rawPath)
            Return 1
        End If
        Dim totalFrames As Long = New FileInfo(rawPath).Length \ 320

        ' With -time yes each utterance comes as "<s>", then "word start end confidence" lines, then
        ' "</s>"; times are seconds from the start of the audio.
        Dim sphinx = Process.Start(New ProcessStartInfo("pocketsphinx_continuous", $"-infile ""{rawPath}"" -time yes -logfn /dev/null") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim transcript As New StringBuilder()
        Dim words As New List(Of String)
        Dim startSec, endSec As Double
        Do
            Dim line As String = sphinx.StandardOutput.ReadLine()
            If line Is Nothing Then Exit Do
            Dim fields = line.Split(" "c)
            Dim wordStart, wordEnd As Double
            If fields.Length <> 4 OrElse Not Double.TryParse(fields(1), NumberStyles.Float, CultureInfo.InvariantCulture, wordStart) OrElse
               Not Double.TryParse(fields(2), NumberStyles.Float, CultureInfo.InvariantCulture, wordEnd) Then Continue Do
            If fields(0) = "</s>" Then
                If words.Count > 0 Then
                    Dim text As String = String.Join(" ", words)
                    Console.WriteLine($"[{Stamp(startSec)} --> {Stamp(endSec)}] {text}")
                    transcript.AppendLine(text).AppendLine()
                    words.Clear()
                End If
                ShowProgress(Math.Min(CLng(wordEnd * 100), totalFrames), totalFrames)
            ElseIf Not fields(0).StartsWith("<") AndAlso Not fields(0).StartsWith("[") Then
                ' Skips <s>, <sil> and [NOISE]; "the(2)" is the second pronunciation of "the".
                If words.Count = 0 Then startSec = wordStart
                words.Add(Regex.Replace(fields(0), "\(\d+\)$", ""))
                endSec = wordEnd
            End If
        Loop
        sphinx.WaitForExit()
        File.Delete(rawPath)
        ShowProgress(totalFrames, totalFrames)
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(audioPath), "output.txt"), transcript.ToString())
        Return sphinx.ExitCode
    End Function

    Private Function Stamp(seconds As Double) As String
        Return TimeSpan.FromSeconds(seconds).ToString(If(seconds < 3600, "mm\:ss\.fff", "hh\:mm\:ss\.fff"))
    End Function

    Private Sub ShowProgress(frames As Long, totalFrames As Long)
        Dim percent As Integer = If(totalFrames = 0, 100, CInt(frames * 100 \ totalFrames))
        Console.Error.WriteLine($"{percent,3}%|{New String("█"c, percent \ 10),-10}| {frames}/{totalFrames}")
    End Sub

End Module
