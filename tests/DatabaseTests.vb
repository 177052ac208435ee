Imports System.Data
Imports System.Text

''' <summary>A copy of the stand-in FIFA 14 installation (stubs\Fifa14) in a temporary folder, set up as a tool sets it up.</summary>
Friend Module Fifa14Installation

    ''' <summary>Copies the installation, makes it the game, names its databases (the local one
    ''' extracted from locale.big) and opens them; returns the game folder.</summary>
    Friend Function Prepare() As String
        ' Climbs one parent folder per pass, starting from the test binaries, until it reaches a
        ' folder that holds stubs\Fifa14. BaseDirectory ends with a separator, and
        ' GetDirectoryName of "a\b\" returns "a\b", not "a", so without TrimEnd the first pass
        ' would not climb.
        Dim source As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(source, "stubs", "Fifa14"))
            source = Path.GetDirectoryName(source.TrimEnd("/"c, "\"c))
        Loop
        source = Path.Combine(source, "stubs", "Fifa14")
        ' The random folder name keeps each call separate from other runs. The game sits one level
        ' below it, so the works folder and the log built with "/../" land beside the game inside
        ' that same random folder.
        Dim game As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Fifa14")
        For Each f As String In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            ' Swaps the source prefix for the game folder so the relative layout is kept. For
            ' example, source\Game\data\db\fifa_ng_db.db is copied to
            ' game\Game\data\db\fifa_ng_db.db.
            Dim target As String = game & f.Substring(source.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        ' Everything below sets shared state on i68FifaManager, which every test reads. The
        ' version and all file names must be set before extraction and opening, which use them.
        i68FifaManager.GameVersion = i68FifaManager.GameVersions.Fifa14
        i68FifaManager.GamePath = game
        ' CreateDirectory returns the created folder, and FullName gives it with the "/../"
        ' already resolved.
        i68FifaManager.WorksPath = Directory.CreateDirectory(game & "/../works").FullName
        i68FifaForm.Logger.FileName = game & "/../log.txt"
        i68FifaManager.MainDatabaseFileName = game & "\Game\data\db\fifa_ng_db.db"
        i68FifaManager.MainDatabaseXmlFileName = game & "\Game\data\db\fifa_ng_db-meta.xml"
        i68FifaManager.LocalDatabaseFileName = game & "\Game\data\loc\eng_us.db"
        i68FifaManager.LocalDatabaseXmlFileName = game & "\Game\data\loc\eng_us-meta.xml"
        ' The local database is extracted before OpenDatabases, which opens both databases.
        Assert.True(i68FifaManager.ExtractAllLocalDBFiles())
        Assert.True(i68FifaManager.OpenDatabases())
        ' Clears the change flags that opening may leave set, so a test that checks
        ' IsMainDBChanged or IsLocalDBChanged sees only its own edits.
        i68FifaManager.IsMainDBChanged = False
        i68FifaManager.IsLocalDBChanged = False
        Return game
    End Function

    ''' <summary>The rows of a main (or local) database table that match the filter.</summary>
    Friend Function Rows(table As String, filter As String, Optional local As Boolean = False) As DataRow()
        ' Picks from the databases that Prepare opened, so Prepare must run first in the test.
        Dim db As FifaLibrary.DbFile = If(local, i68FifaManager.LocalDatabase, i68FifaManager.MainDatabase)
        ' The filter is a DataTable.Select expression, such as "teamid=102". An empty filter
        ' returns every row of the table.
        Return db.GetTable(table).ConvertToDataTable().Select(filter)
    End Function

    ''' <summary>Writes text lines to a file of the folder above the game and returns it as a tool's dropped file.</summary>
    Friend Function DropFile(name As String, encoding As Encoding, ParamArray lines As String()) As i68FifaFile
        ' GetFullPath collapses "/../", so the dropped file sits beside the game folder rather
        ' than inside the copied installation.
        Dim fullName As String = Path.GetFullPath(i68FifaManager.GamePath & "/../" & name)
        File.WriteAllLines(fullName, lines, encoding)
        ' IsUnknownFile starts as True; DetectDataFile is then expected to classify the file and
        ' clear the flag.
        Return New i68FifaFile With {.FileInfo = New FileInfo(fullName), .SourceFullName = fullName, .IsUnknownFile = True}
    End Function

End Module

''' <summary>
''' Every test here changes the static state of i68FifaManager, so the tests are grouped in one
''' xUnit collection, which runs them one at a time.
''' </summary>
<Collection("FifaManager")>
Public Class DatabaseTests

    <Fact>
    Public Sub OpensAndSavesDatabases()
        Dim game As String = Fifa14Installation.Prepare()
        Dim opened As Integer = 0, updated As Integer = 0
        ' The handlers are kept in typed variables so that the same delegate instances can be
        ' removed in the Finally block.
        Dim onOpened As i68FifaManager.FifaDatabasesOpenedEventHandler = Sub() opened += 1
        Dim onUpdated As i68FifaManager.FifaDatabasesUpdatedEventHandler = Sub() updated += 1
        AddHandler i68FifaManager.FifaDatabasesOpened, onOpened
        AddHandler i68FifaManager.FifaDatabasesUpdated, onUpdated
        Try
            ' The script changes the budget of team 102 (Riva Blu) and the name of tournament 41,
            ' which the checks below read back.
            Dim script = Fifa14Installation.DropFile("edit.txt", Encoding.UTF8, "SetTeamBudget(Riva Blu, 1234567)", "SetTournamentName(Nordpokal, Nordpokal Neu)")
            Assert.True(i68FifaManager.ExecuteScriptFile(script))
            Assert.True(i68FifaManager.SaveDatabases())
            ' One SaveDatabases call covers both databases and raises FifaDatabasesUpdated once.
            Assert.Equal(1, updated)

            ' Each of the two opens raises FifaDatabasesOpened, giving 2. Because the databases
            ' are reread from disk, the values checked below show that the save wrote them to the
            ' files.
            Assert.True(i68FifaManager.OpenMainDatabase())
            Assert.True(i68FifaManager.OpenLocalDatabase())
            Assert.Equal(2, opened)
            Assert.Equal(1234567, Fifa14Installation.Rows("teams", "teamid=102")(0)("transferbudget"))
            Assert.Equal("Nordpokal Neu", Fifa14Installation.Rows("LanguageStrings", "stringid='TrophyName_Abbr15_41'", True)(0)("sourcetext"))

            ' OpenDatabase reads the file into a separate DataSet. GetChanges returning Nothing
            ' shows that the loaded rows carry no pending changes.
            Dim ds As DataSet = i68FifaManager.OpenDatabase(i68FifaManager.MainDatabaseFileName, i68FifaManager.MainDatabaseXmlFileName)
            Assert.Equal(1234567, ds.Tables("teams").Select("teamid=102")(0)("transferbudget"))
            Assert.Null(ds.GetChanges())
        Finally
            ' Without removal, these handlers would stay attached to the shared events for the
            ' later tests.
            RemoveHandler i68FifaManager.FifaDatabasesOpened, onOpened
            RemoveHandler i68FifaManager.FifaDatabasesUpdated, onUpdated
        End Try
    End Sub
    <Fact>
    Public Sub ImportsTableFile()
        Dim game As String = Fifa14Installation.Prepare()
        ' The header is taken from the table's own columns so that the dropped file matches the
        ' players layout.
        Dim columns = i68FifaManager.MainDatabase.GetTable("players").ConvertToDataTable().Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)
        ' Split() with no arguments splits on whitespace. Each row is rejoined with tabs into ten
        ' values in header order, and the file is written as UTF-16.
        Dim players = Fifa14Installation.DropFile("players.txt", Encoding.Unicode, String.Join(vbTab, columns),
            String.Join(vbTab, "301 1 4 0 4 25 0 0 0 66".Split()), String.Join(vbTab, "302 3 2 0 2 3 7 0 0 61".Split()))
        Assert.True(i68FifaManager.DetectDataFile(players))
        Assert.True(players.IsMainDBTableFile)
        Assert.False(players.IsUnknownFile)
        Assert.True(i68FifaManager.ImportTableFile(players))
        Assert.True(i68FifaManager.IsMainDBChanged)
        ' Only 301 and 302 remain, so the import replaced the table's rows instead of adding to
        ' the players that the stub holds (such as 202 and 203).
        Assert.Equal({301, 302}, Fifa14Installation.Rows("players", "").Select(Function(r) CInt(r("playerid"))))
        ' 7 is the seventh value of the row for player 302.
        Assert.Equal(7, Fifa14Installation.Rows("players", "playerid=302")(0)("preferredposition2"))

        ' A row with too few fields: nothing is imported, the failure is reported and the rows stay.
        players = Fifa14Installation.DropFile("players.txt", Encoding.Unicode, String.Join(vbTab, columns), "303" & vbTab & "1")
        ' Detection still succeeds on the short row; only the import fails.
        Assert.True(i68FifaManager.DetectDataFile(players))
        Assert.False(i68FifaManager.ImportTableFile(players))
        ' Importing the same file straight into a table built from the current players data also
        ' fails. The rows are still 301 and 302, which shows that the failed import left the
        ' database unchanged.
        Dim table As New i68FifaTable With {.DataTable = i68FifaManager.MainDatabase.GetTable("players").ConvertToDataTable()}
        Assert.False(table.Import(players.SourceFullName))
        Assert.Equal({301, 302}, table.DataTable.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("playerid"))))

        ' With only the hashid, stringid and sourcetext header and no rows, the file is still
        ' classified as a local database table file.
        Dim strings = Fifa14Installation.DropFile("LanguageStrings.txt", Encoding.Unicode, "hashid" & vbTab & "stringid" & vbTab & "sourcetext")
        Assert.True(i68FifaManager.DetectDataFile(strings))
        Assert.True(strings.IsLocalDBTableFile)
    End Sub

    <Fact>
    Public Sub MergesTableFiles()
        Fifa14Installation.Prepare()
        Dim managers = Fifa14Installation.DropFile("manager.txt", Encoding.Unicode, "teamid" & vbTab & "firstname" & vbTab & "surname",
            "101" & vbTab & "Karl" & vbTab & "Brandt", "104" & vbTab & "Luca" & vbTab & "Neri")
        ' The table is tied to the dropped manager.txt. The IsMergeable check on
        ' career_firstnames.txt below uses a file that is never written, so that check goes only
        ' by the file name.
        Dim table As New i68FifaTable With {.TableFile = managers.FileInfo}
        Assert.True(table.Load(managers.SourceFullName))
        ' highRisk is passed by reference and set by IsMergeable.
        Dim highRisk As Boolean = False
        Assert.True(table.IsMergeable(highRisk))
        Assert.False(highRisk)
        Dim names As New i68FifaTable With {.TableFile = New FileInfo("career_firstnames.txt")}
        Assert.True(names.IsMergeable(highRisk))
        Assert.True(highRisk)
        ' With AddOverwrite, team 101 gets the new surname Brandt and team 104 is present
        ' afterwards. Both checks below read the merged main database.
        Assert.True(table.Merge(i68FifaManager.MergingModes.AddOverwrite))
        Assert.True(i68FifaManager.IsMainDBChanged)
        Assert.Equal("Brandt", Fifa14Installation.Rows("manager", "teamid=101")(0)("surname"))
        Assert.Equal("Neri", Fifa14Installation.Rows("manager", "teamid=104")(0)("surname"))
        Assert.Equal(4, Fifa14Installation.Rows("manager", "").Length)

        Dim strings = Fifa14Installation.DropFile("LanguageStrings.txt", Encoding.Unicode, "hashid" & vbTab & "stringid" & vbTab & "sourcetext",
            "0" & vbTab & "TeamName_104" & vbTab & "Borgo Nuova", "0" & vbTab & "TeamName_105" & vbTab & "Riva Nuova")
        ' The row count before the merges is the baseline for the growth check at the end.
        Dim count As Integer = Fifa14Installation.Rows("LanguageStrings", "", True).Length
        ' The same file is merged twice. The final count grows by exactly one, and TeamName_105
        ' occurs once (Single). So one of the two strings was new and was added only once, while
        ' the repeated merge overwrote instead of duplicating.
        For merges = 1 To 2
            Dim local As New i68FifaTable With {.TableFile = strings.FileInfo}
            Assert.True(local.Load(strings.SourceFullName))
            Assert.True(local.Merge(i68FifaManager.MergingModes.AddOverwrite))
        Next
        Assert.True(i68FifaManager.IsLocalDBChanged)
        Assert.Equal("Borgo Nuova", Fifa14Installation.Rows("LanguageStrings", "stringid='TeamName_104'", True)(0)("sourcetext"))
        Assert.Equal("Riva Nuova", Fifa14Installation.Rows("LanguageStrings", "stringid='TeamName_105'", True).Single()("sourcetext"))
        Assert.Equal(count + 1, Fifa14Installation.Rows("LanguageStrings", "", True).Length)
    End Sub

    <Fact>
    Public Sub DetectsDatabasePlatform()
        Dim game As String = Fifa14Installation.Prepare()
        ' The real PC database of the copy is expected to be detected as a database and no longer
        ' unknown.
        Dim pc As New i68FifaFile With {.FileInfo = New FileInfo(game & "/Game/data/db/fifa_ng_db.db"), .SourceFullName = game & "/Game/data/db/fifa_ng_db.db", .IsUnknownFile = True}
        Assert.True(i68FifaManager.DetectDataFile(pc))
        Assert.True(pc.IsDBFile)
        Assert.False(pc.IsUnknownFile)

        ' An Xbox 360 database: the header (here after three other bytes) has 1 as its fifth byte.
        Dim bytes As Byte() = New Byte() {7, 7, 7}.Concat(File.ReadAllBytes(pc.SourceFullName)).ToArray()
        ' The header starts after the three added bytes, so its fifth byte is at index 3 + 4 = 7.
        ' The test expects this file to count as a database that is still flagged unknown.
        bytes(3 + 4) = 1
        File.WriteAllBytes(game & "/xbox.db", bytes)
        Dim xbox As New i68FifaFile With {.FileInfo = New FileInfo(game & "/xbox.db"), .SourceFullName = game & "/xbox.db", .IsUnknownFile = True}
        Assert.True(i68FifaManager.DetectDataFile(xbox))
        Assert.True(xbox.IsDBFile)
        Assert.True(xbox.IsUnknownFile)
    End Sub

    <Fact>
    Public Sub FindsEntities()
        Fifa14Installation.Prepare()
        Dim team As New i68FifaTeam
        ' Search accepts an ID written in digits or a name. "Borgo" and "Real Sur" are expected to
        ' resolve to teams 104 and 103 from part of a name.
        Assert.True(team.Search("102")) : Assert.Equal(102, team.ID)
        Assert.True(team.Search("FC Adler Nordstadt")) : Assert.Equal(101, team.ID)
        Assert.True(team.Search("Borgo")) : Assert.Equal(104, team.ID)
        Assert.True(team.Search("Real Sur")) : Assert.Equal(103, team.ID)
        Assert.False(New i68FifaTeam().Search("Atlantis"))
        Dim player As New i68FifaPlayer
        Assert.True(player.Search("203")) : Assert.Equal(203, player.ID)
        ' The dotted form "Keller.Jonas" finds player 202. GetData then fills FullName and
        ' OverallRating, which are checked next.
        Assert.True(player.Search("Keller.Jonas")) : Assert.Equal(202, player.ID)
        Assert.True(player.GetData())
        Assert.Equal({"Keller Jonas", "74"}, {player.FullName, player.OverallRating.ToString()})
        Dim name As New i68FifaName
        Assert.True(name.Search("Ortega")) : Assert.Equal(6, name.ID)
        ' A numeric string is taken as an ID, and Name holds the name stored for that ID.
        Assert.True(name.Search("7")) : Assert.Equal("Tom", name.Name)
        Dim position As New i68FifaPlayerPosition
        ' The lower-case "cdm" resolves to position 10, so acronym lookup ignores case here.
        Assert.True(position.Search("cdm")) : Assert.Equal(10, position.ID)
        Assert.True(position.Search("12")) : Assert.Equal(12, position.ID)
        For id As Integer = 0 To 29 ' each code GetData shows reads back to its ID
            ' GetData loads the acronym for each ID. Searching for that acronym must give back the
            ' same ID, so no two of IDs 0 to 29 share a code.
            position.ID = id : position.GetData()
            Assert.True(position.Search(position.Acronym)) : Assert.Equal(id, position.ID)
        Next
        ' These other codes also resolve. -2 stands for a failed search, so that a failure shows
        ' up in the compared list.
        Assert.Equal({0, 4, 6, 9, 11}, {"POR", "CD", "CS", "MD", "MS"}.Select(Function(c) If(position.Search(c), position.ID, -2)))
        position.ID = 19 : position.GetData() ' mirrors ID 17's 18, 13, 23, 20
        Assert.Equal({18, 15, 27, 22}, {position.NearestPosition1, position.NearestPosition2, position.NearestPosition3, position.NearestPosition4})
        Dim kit As New i68FifaKit
        Assert.True(kit.Search("3")) : Assert.Equal(3, kit.ID)
        ' The three-argument form looks up team 104 with two zero values and is expected to find
        ' kit 6.
        Assert.True(kit.Search("104", "0", "0")) : Assert.Equal(6, kit.ID)
        Dim stadium As New i68FifaStadium
        Assert.True(stadium.Search("303")) : Assert.Equal(303, stadium.ID)
        Assert.True(stadium.Search("Borgo Park")) : Assert.Equal(304, stadium.ID)
        Assert.True(stadium.Search("Riva")) : Assert.Equal(301, stadium.ID)
        Dim league As New i68FifaLeague
        ' LocalDBName is the name read from the local database for the league found.
        Assert.True(league.Search("31")) : Assert.Equal("Lega Azzurra", league.LocalDBName)
        Assert.True(league.Search("Nord")) : Assert.Equal(13, league.ID)
        Dim tournament As New i68FifaTournament
        Assert.True(tournament.Search("41")) : Assert.Equal("Nordpokal", tournament.LocalDBName)
        Assert.True(tournament.Search("Coppa")) : Assert.Equal(40, tournament.ID)
        ' A name that starts with a number, or with entry 0 present, is still looked up as a name.
        Dim teams As FifaLibrary.Table = i68FifaManager.MainDatabase.GetTable("teams"), dt As DataTable = teams.ConvertToDataTable()
        ' Rows added to the DataTable are written back with ConvertFromDataTable before searching.
        ' Team 1 and the name "1. FC Borgo" both start with 1, so the search must treat the text
        ' as a name, not as ID 1.
        dt.Rows.Add(1, "Sportfreunde Riva", 0, 0, 0) : dt.Rows.Add(105, "1. FC Borgo", 0, 0, 0) : teams.ConvertFromDataTable(dt)
        Dim strings As FifaLibrary.Table = i68FifaManager.LocalDatabase.GetTable("LanguageStrings") : dt = strings.ConvertToDataTable()
        ' These are entries numbered 0 for leagues and trophies. The searches below must still
        ' find 31 and 41 by name.
        dt.Rows.Add(0, "LeagueName_Abbr15_0", "Free") : dt.Rows.Add(0, "TrophyName_Abbr15_0", "Friendly") : strings.ConvertFromDataTable(dt)
        Assert.True(team.Search("1. FC Borgo")) : Assert.Equal(105, team.ID)
        Assert.True(league.Search("Azzurra")) : Assert.Equal(31, league.ID)
        Assert.True(tournament.Search("Nordpokal")) : Assert.Equal(41, tournament.ID)
    End Sub

    <Fact>
    Public Sub LaunchesGame()
        Dim game As String = Fifa14Installation.Prepare()
        ' The environment is initialized here, before SearchFifaFile looks up the archive that
        ' holds the main database.
        Assert.True(i68FifaManager.InitializeFifaEnvironment())
        Dim data0 As FifaLibrary.FifaBigFile = i68FifaManager.SearchFifaFile("data/db/fifa_ng_db.db")
        ' Each call reads the archive header again and gives one Boolean per file: whether the
        ' main database and its meta XML are referenced. The test expects True before launching,
        ' False after an offline launch and True after an online one.
        Dim indexed = Function()
                          Dim bh As New i68BHManager(data0)
                          Assert.True(bh.ReadFile())
                          Return {"data/db/fifa_ng_db.db", "data/db/fifa_ng_db-meta.xml"}.Select(Function(n) bh.GetReferenceIndex(bh.GetHash(n))).ToArray()
                      End Function
        Dim launches As String = game & "/Game/launches.log"
        ' Polls every 100 ms, for up to 20 seconds, until the launch log has at least count lines.
        ' On timeout it still returns the lines, so the assertion shows what was logged.
        Dim started = Function(count As Integer)
                          Dim deadline As Date = Date.Now.AddSeconds(20)
                          ' AndAlso binds tighter than OrElse, so the loop ends when (the file
                          ' exists and has enough lines) or the deadline has passed. File.Exists
                          ' is checked first, so ReadAllLines is never called on a missing file.
                          Do Until File.Exists(launches) AndAlso File.ReadAllLines(launches).Length >= count OrElse Date.Now > deadline
                              Threading.Thread.Sleep(100)
                          Loop
                          Return File.ReadAllLines(launches)
                      End Function
        Assert.Equal({True, True}, indexed())
        Assert.True(i68FifaManager.LaunchFifa(i68FifaManager.PlayModes.Offline))
        Assert.Equal({False, False}, indexed())
        Assert.Equal({"started: "}, started(1))
        Assert.True(i68FifaManager.LaunchFifa(i68FifaManager.PlayModes.Online))
        Assert.Equal({True, True}, indexed())
        Assert.Equal({"started: ", "started: "}, started(2))
    End Sub

End Class
