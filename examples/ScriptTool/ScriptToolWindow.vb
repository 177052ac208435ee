''' <summary>
''' A tool window as the library's callers write one: it inherits i68FifaForm, loads the game's
''' archives, opens its databases, runs one command script and saves the databases, while the
''' status label follows AppStatus and WorkStatus. LOG shows the log, EXIT leaves.
''' </summary>
Public Class ScriptToolWindow
    Inherits i68FifaForm

    Private ReadOnly ScriptFile As i68FifaFile
    Private ReadOnly ExitWhenDone As Boolean
    Public Property Succeeded As Boolean

    Public Sub New(gameFolder As String, scriptPath As String, exitWhenDone As Boolean)
        MyBase.New()
        Me.ExitWhenDone = exitWhenDone
        LanguageReader.FileName = "eng.ini"
        Dim works As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ScriptTool")).FullName
        Logger.FileName = Path.Combine(works, "ScriptTool.log")
        Logger.CreateFile("ScriptTool: " & scriptPath)

        GamePath = Path.GetFullPath(gameFolder)
        GameVersion = GameVersions.Fifa14
        WorksPath = works
        MainDatabaseFileName = GamePath & "\Game\data\db\fifa_ng_db.db"
        MainDatabaseXmlFileName = GamePath & "\Game\data\db\fifa_ng_db-meta.xml"
        LocalDatabaseFileName = GamePath & "\Game\data\loc\eng_us.db"
        LocalDatabaseXmlFileName = GamePath & "\Game\data\loc\eng_us-meta.xml"

        Dim script As New FileInfo(scriptPath)
        ScriptFile = New i68FifaFile With {.FileInfo = script, .SourceFullName = script.FullName}
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)

        CurrentWorkName = WorkNames.SystemInitializing
        AppStatus = AppStates.Initializing
        Dim ok As Boolean = InitializeFifaEnvironment()
        ' The localized database lives in locale.big until a tool moves it out.
        If ok AndAlso Not File.Exists(LocalDatabaseFileName) Then
            ok = ExtractLocalFile(LocalDatabaseFileName, GamePath & "\Game") AndAlso
                 ExtractLocalFile(LocalDatabaseXmlFileName, GamePath & "\Game")
        End If
        Report(ok)

        If ok Then
            CurrentWorkName = WorkNames.DatabaseLoading
            AppStatus = AppStates.Loading
            ok = OpenDatabases()
            Report(ok)
        End If

        If ok Then
            CurrentWorkName = WorkNames.ScriptExecution
            AppStatus = AppStates.Working
            ok = DetectScriptFile(ScriptFile) AndAlso ExecuteScriptFile(ScriptFile)
            Report(ok)
        End If

        If ok Then
            CurrentWorkName = WorkNames.DatabaseSaving
            AppStatus = AppStates.Writing
            ok = SaveDatabases()
            Report(ok)
        End If

        Succeeded = ok
        Console.WriteLine(If(ok, "script run and databases saved; log: ", "the work failed; log: ") & Logger.FileName)
        If ExitWhenDone Then btnExit_Click(btnExit, EventArgs.Empty)
    End Sub

    ''' <summary>Shows the result of a step in the status label.</summary>
    Private Sub Report(ok As Boolean)
        WorkStatus = If(ok, WorkStates.Completed, WorkStates.Failed)
    End Sub

    Private Sub btnLog_Click(sender As Object, e As EventArgs) Handles btnLog.Click
        Dim log As New FileInfo(Logger.FileName)
        Using box As New i68FifaShowviewBox("Log", New i68FifaFile With {.FileInfo = log, .SourceFullName = log.FullName})
            box.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' The button's click flash pumps messages, and Mono's DoEvents would swallow the quit that
        ' closing the main window posts, so the window closes once the loop is idle again.
        If CanExitApp Then AddHandler Application.Idle, AddressOf CloseWhenIdle
    End Sub

    Private Sub CloseWhenIdle(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf CloseWhenIdle
        Close()
    End Sub

End Class
