' Stand-in for the main application "ICE - Ideal Clipboard Expander.exe" and for its full setup
' "ICE - Ideal Clipboard Expander_Setup.exe", which are not part of this project. Copied under
' either name, it only tells that it was started: it prints its own path and arguments and
' appends them to the file "<its own path>.started.txt" beside itself.
Module ProgramStandIn
    Sub Main(args As String())
        Dim self As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim line As String = """" & self & """ " & String.Join(" ", args)
        Console.WriteLine(line)
        File.AppendAllText(self & ".started.txt", line & Environment.NewLine)
    End Sub
End Module
