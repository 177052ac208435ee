' Stand-in for the game itself (FIFA 14's Game\Fifa14.exe): it records that it was started, and with
' which arguments, as one line of launches.log beside the exe, then ends.
Module Program
    Sub Main(args As String())
        Dim folder As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        IO.File.AppendAllText(IO.Path.Combine(folder, "launches.log"), "started: " & String.Join(" ", args) & Environment.NewLine)
    End Sub
End Module
