' Stand-in for Windows Explorer, a host program that is not here. Form1.OpenFileLocation starts
' it as explorer.exe "/select,<path>"; it prints the path it was asked to select and exits.
Module Explorer
    Sub Main(args As String())
        Console.WriteLine(String.Join(" ", args).Replace("/select,", ""))
    End Sub
End Module
