Imports System.Data
Imports System.Text

''' <summary>A copy of the stand-in FIFA 14 installation (stubs\Fifa14) in a temporary folder, set up as a tool sets it up.</summary>
Friend Module Fifa14Installation

    ''' <summary>Copies the installation, makes it the game, names its databases (the local one
    ''' extracted from locale.big) and opens them; returns the game folder.</summary>
    Friend Function Prepare() As String
        Dim source As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(source, "stubs", "Fifa14"))
            source = Path.GetDirectoryName(source.TrimEnd("/"c, "\"c))
        Loop
        source = Path.Combine(source, "stubs", "Fifa14")
        Dim game As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Fifa14")
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim target As String = game & f.Substring(source.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        i68FifaManager.GameVersion = i68FifaManager.GameVersions.Fifa14
        i68FifaManager.GamePath = game
        i68FifaManager.WorksPath = Directory.CreateDirectory(game & "/../works").FullName
        i68FifaForm.Logger.FileName = game & "/../log.txt"
        i68FifaManager.MainDatabaseFileName = game & "\Game\data\db\fifa_ng_db.db"
        i68FifaManager.MainDatabaseXmlFileName = game & "\Game\data\db\fifa_ng_db-meta.xml"
        i68FifaManager.LocalDatabaseFileName = game & "\Game\data\loc\eng_us.db"
        i68FifaManager.LocalDatabaseXmlFileName = game & "\Game\data\loc\eng_us-meta.xml"
        i68FifaManager.ExtractLocalFile(i68FifaManager.LocalDatabaseFileName, game & "\Game")
        i68FifaManager.ExtractLocalFile(i68FifaManager.LocalDatabaseXmlFileName, game & "\Game")
        Assert.True(i68FifaManager.OpenDatabases())
        i68FifaManager.IsMainDBChanged = False
        i68FifaManager.IsLocalDBChanged = False
        Return game
    End Function

    ''' <summary>The rows of a main (or local) database table that match the filter.</summary>
    Friend Function Rows(table As String, filter As String, Optional local As Boolean = False) As DataRow()
        Dim db As FifaLibrary.DbFile = If(local, i68FifaManager.LocalDatabase, i68FifaManager.MainDatabase)
        Return db.GetTable(table).ConvertToDataTable().Select(filter)
    End Function

    ''' <summary>Writes text lines to a file of the folder above the game and returns it as a tool's dropped file.</summary>
    Friend Function DropFile(name As String, encoding As Encoding, ParamArray lines As String()) As i68FifaFile
        Dim fullName As String = Path.GetFullPath(i68FifaManager.GamePath & "/../" & name)
        File.WriteAllLines(fullName, lines, encoding)
        Return New i68FifaFile With {.FileInfo = New FileInfo(fullName), .SourceFullName = fullName, .IsUnknownFile = True}
    End Function

End Module

<Collection("FifaManager")>
Public Class DatabaseTests

    <Fact>
    Public Sub OpensAndSavesDatabases()
        Dim game As String = Fifa14Installation.Prepare()
        Dim opened As Integer = 0, updated As Integer = 0
        Dim onOpened As i68FifaManager.FifaDatabasesOpenedEventHandler = Sub() opened += 1
        Dim onUpdated As i68FifaManager.FifaDatabasesUpdatedEventHandler = Sub() updated += 1
        AddHandler i68FifaManager.FifaDatabasesOpened, onOpened
        AddHandler i68FifaManager.FifaDatabasesUpdated, onUpdated
        Try
            Dim script = Fifa14Installation.DropFile("edit.txt", Encoding.UTF8, "SetTeamBudget(Riva Blu, 1234567)", "SetTournamentName(Nordpokal, Nordpokal Neu)")
            Assert.True(i68FifaManager.ExecuteScriptFile(script))
            Assert.True(i68FifaManager.SaveDatabases())
            Assert.Equal(1, updated)

            Assert.True(i68FifaManager.OpenMainDatabase())
            Assert.True(i68FifaManager.OpenLocalDatabase())
            Assert.Equal(2, opened)
            Assert.Equal(1234567, Fifa14Installation.Rows("teams", "teamid=102")(0)("transferbudget"))
            Assert.Equal("Nordpokal Neu", Fifa14Installation.Rows("LanguageStrings", "stringid='TrophyName_Abbr15_41'", True)(0)("sourcetext"))

            Dim ds As DataSet = i68FifaManager.OpenDatabase(i68FifaManager.MainDatabaseFileName, i68FifaManager.MainDatabaseXmlFileName)
            Assert.Equal(1234567, ds.Tables("teams").Select("teamid=102")(0)("transferbudget"))
            Assert.Null(ds.GetChanges())
        Finally
            RemoveHandler i68FifaManager.FifaDatabasesOpened, onOpened
            RemoveHandler i68FifaManager.FifaDatabasesUpdated, onUpdated
        End Try
    End Sub

End Class
