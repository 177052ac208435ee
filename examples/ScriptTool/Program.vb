''' <summary>
''' Starts the tool: ScriptTool.exe GAMEFOLDER SCRIPTFILE [--exit-when-done]. The last switch
''' presses EXIT for the user once the work is done, so the tool can run unattended.
''' </summary>
Module Program

    <STAThread>
    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ScriptTool.exe GAMEFOLDER SCRIPTFILE [--exit-when-done]")
            Environment.Exit(2)
        End If
        Application.EnableVisualStyles()
        Dim window As New ScriptToolWindow(args(0), args(1), args.Contains("--exit-when-done"))
        Application.Run(window)
        Environment.Exit(If(window.Succeeded, 0, 1))
    End Sub

End Module
