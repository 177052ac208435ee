Imports System.Data
Imports System.Text
Imports FifaLibrary

<Collection("FifaManager")>
Public Class ScriptTests

    ''' <summary>
    ''' Returns the one row that the table and filter select; Single throws when the filter matches
    ''' no rows or more than one, so each lookup also checks that the row is unique.
    ''' </summary>
    Private Shared Function Row(table As String, filter As String, Optional local As Boolean = False) As DataRow
        Return Fifa14Installation.Rows(table, filter, local).Single()
    End Function

    Private Shared Function Text(stringid As String) As String
        ' The stringid is quoted inside the filter and read with the local flag set, as the hashid
        ' checks later do; an id that matches no row fails through Single.
        Return Row("LanguageStrings", "stringid='" & stringid & "'", True)("sourcetext")
    End Function

    <Fact>
    Public Sub RunsEveryCommand()
        Dim game As String = Fifa14Installation.Prepare()
        Dim script = Fifa14Installation.DropFile("script.txt", Encoding.UTF8,
            "// every command of a script",
            "CloneTeamKit(Adler Nordstadt, 0, 2, 0)",
            "CloneKitFromOtherTeam(Riva Blu, 1, Borgo United)",
            "SetKitCollar(Real Sur, 0, 0, 7)",
            "SetKitCollar(Real Sur, 1, 0, 99)",
            "SetKitColors(Real Sur, 1, 0, 102030, FF8000, 405060)",
            "SetTeamKitColors(Borgo United, 0, 0, 112233, 445566, 778899)",
            "SetJerseyNameColor(Adler Nordstadt, 0, 0, 0A0B0C)",
            "SetNumbersColors(Borgo United, 0, 0, 5, 6)",
            "AdjustPlayerOR(Bianchi.Marco, 85)",
            "SetPlayerPreferredPositions(202, CB, RB, LB, CDM)",
            "SetTeamBudget(Adler Nordstadt, 25000000)",
            "SetTeamBudget(Borgo United)",
            "SetTeamManager(Borgo United, Luca, Neri)",
            "SetManagerNames(Riva Blu, Marta, Gallo)",
            "SetTeamPrestige(Borgo United, 5, 4)",
            "SetTeamStadiumName(Borgo United, Campo Borgo)",
            "SetStadiumName(Adler Nordstadt, Adler Stadion)",
            "AssignTeamStadium(Borgo United, Borgo Park)",
            "SetLeagueName(Nordliga, Nordliga Premium)",
            "SetTeamNames(Borgo United, Borgo United Calcio, Borgo Utd, BGU)",
            "SetTournamentName(Coppa, Coppa Riva Blu)",
            "SwapLeagueAssignments(Adler Nordstadt, Riva Blu)")
        ' Detection runs before the IsScriptFile check, and both must pass before
        ' ExecuteScriptFile is called.
        Assert.True(i68FifaManager.DetectScriptFile(script))
        Assert.True(script.IsScriptFile)
        Assert.True(i68FifaManager.ExecuteScriptFile(script))

        ' The clone commands must each add exactly one kit: type 2 for team 101 and type 1 for
        ' team 104.
        Assert.Equal(1, Fifa14Installation.Rows("teamkits", "teamtechid=101 and teamkittypetechid=2").Length)
        Assert.Equal(1, Fifa14Installation.Rows("teamkits", "teamtechid=104 and teamkittypetechid=1").Length)
        Assert.Equal(7, Row("teamkits", "teamkitid=4")("jerseycollargeometrytype"))
        ' Kit 5 stays at collar 1 because the command asking for collar 99 is rejected (see the
        ' log check below).
        Assert.Equal(1, Row("teamkits", "teamkitid=5")("jerseycollargeometrytype"))
        Dim kit As DataRow = Row("teamkits", "teamkitid=5")
        ' Each six-digit hex colour is split into its red, green and blue bytes; for example
        ' 102030 gives 0x10, 0x20, 0x30, which is 16, 32, 48, and FF8000 gives 255, 128, 0.
        Assert.Equal({16, 32, 48, 255, 128, 0, 64, 80, 96}, {kit("teamcolorprimr"), kit("teamcolorprimg"), kit("teamcolorprimb"), kit("teamcolorsecr"), kit("teamcolorsecg"), kit("teamcolorsecb"), kit("teamcolortertr"), kit("teamcolortertg"), kit("teamcolortertb")})
        kit = Row("teamkits", "teamkitid=6")
        Assert.Equal({&H11, &H22, &H33, &H44, &H55, &H66, &H77, &H88, &H99}, {kit("teamcolorprimr"), kit("teamcolorprimg"), kit("teamcolorprimb"), kit("teamcolorsecr"), kit("teamcolorsecg"), kit("teamcolorsecb"), kit("teamcolortertr"), kit("teamcolortertg"), kit("teamcolortertb")})
        Assert.Equal({5, 6}, {kit("numbercolor"), kit("shortsnumbercolor")})
        kit = Row("teamkits", "teamkitid=0")
        ' 0A0B0C splits into the bytes 10, 11, 12.
        Assert.Equal({10, 11, 12}, {kit("jerseynamecolorr"), kit("jerseynamecolorg"), kit("jerseynamecolorb")})
        Assert.Equal(85, Row("players", "playerid=201")("overallrating"))
        Dim player As DataRow = Row("players", "playerid=202")
        ' The position names CB, RB, LB and CDM are expected to be stored as 5, 3, 7 and 10, in
        ' the order given.
        Assert.Equal({5, 3, 7, 10}, {player("preferredposition1"), player("preferredposition2"), player("preferredposition3"), player("preferredposition4")})
        Assert.Equal(25000000, Row("teams", "teamid=101")("transferbudget"))
        Assert.Equal(5000000, Row("teams", "teamid=104")("transferbudget"))
        Assert.Equal({"Luca", "Neri"}, {Row("manager", "teamid=104")("firstname"), Row("manager", "teamid=104")("surname")})
        Assert.Equal({"Marta", "Gallo"}, {Row("manager", "teamid=102")("firstname"), Row("manager", "teamid=102")("surname")})
        Assert.Equal({5, 4}, {Row("teams", "teamid=104")("domesticprestige"), Row("teams", "teamid=104")("internationalprestige")})
        Assert.Equal("Campo Borgo", Row("stadiumassignments", "teamid=104")("stadiumcustomname"))
        Assert.Equal("Adler Stadion", Row("stadiumassignments", "teamid=101")("stadiumcustomname"))
        Assert.Equal(304, Row("teamstadiumlinks", "teamid=104")("stadiumid"))
        Assert.Equal("Nordliga Premium", Text("LeagueName_Abbr15_13"))
        ' SetTeamNames takes three names, and the test expects the middle one in both the
        ' 15-character and the 10-character abbreviation.
        Assert.Equal({"Borgo United Calcio", "Borgo Utd", "Borgo Utd", "BGU"}, {Text("TeamName_104"), Text("TeamName_Abbr15_104"), Text("TeamName_Abbr10_104"), Text("TeamName_Abbr3_104")})
        Assert.Equal("Coppa Riva Blu", Text("TrophyName_Abbr15_40"))
        ' The swap exchanges leagueid and prevleagueid between teams 101 and 102, so 31/13 becomes
        ' 13/31 and the reverse.
        Assert.Equal({31, 13}, {Row("leagueteamlinks", "teamid=101")("leagueid"), Row("leagueteamlinks", "teamid=101")("prevleagueid")})
        Assert.Equal({13, 31}, {Row("leagueteamlinks", "teamid=102")("leagueid"), Row("leagueteamlinks", "teamid=102")("prevleagueid")})

        ' RepairTeamKits keeps the kits whose graphic is found (one archived, the others loose
        ' under Game\data\sceneassets\kit), unlocks them and renumbers them.
        Dim kits As DataView = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable().DefaultView
        ' The first kit's graphic is put only into kits.big. Every other kit gets an empty loose
        ' file, except the type-0 kit of team 102, which is left with no graphic at all.
        Dim archived As String = New i68FifaKit(kits(0)).FileName
        GameArchiveTests.WriteBig(game & "/Game/kits.big", "data/sceneassets/kit/" & archived)
        ' Clearing the list first leaves the new kits.big as the only archive that is searched.
        i68FifaManager.FifaBigFiles.Clear()
        i68FifaManager.FifaBigFiles.Add(New FifaBigFile(game & "/Game/kits.big"))
        Directory.CreateDirectory(game & "/Game/data/sceneassets/kit")
        For Each k As DataRowView In kits.Cast(Of DataRowView).Skip(1)
            If k("teamtechid") <> 102 OrElse k("teamkittypetechid") <> 0 Then File.WriteAllText(game & "/Game/data/sceneassets/kit/" & New i68FifaKit(k).FileName, "")
        Next
        Dim repairs = Fifa14Installation.DropFile("repairs.txt", Encoding.UTF8, "RepairStadiumAssignments()", "RepairTeamKits(true)")
        Assert.True(i68FifaManager.ExecuteScriptFile(repairs))
        ' Team 103's stadium name is only required to be 1 to 26 characters long after the repair.
        Assert.InRange(CStr(Row("stadiumassignments", "teamid=103")("stadiumcustomname")).Length, 1, 26)
        Dim repaired As DataRow() = Fifa14Installation.Rows("teamkits", "")
        ' Exactly one kit is removed, the one with no graphic.
        Assert.Equal(kits.Count - 1, repaired.Length)
        Assert.Empty(Fifa14Installation.Rows("teamkits", "teamtechid=102 and teamkittypetechid=0"))
        Assert.Empty(Fifa14Installation.Rows("teamkits", "islocked<>0"))
        ' The remaining kits must be numbered 0, 1, 2 and so on in row order, with no gaps.
        Assert.Equal(Enumerable.Range(0, repaired.Length), repaired.Select(Function(r) CInt(r("teamkitid"))))

        ' The adboard type is a FIFA 15/16 field.
        i68FifaManager.GameVersion = i68FifaManager.GameVersions.Fifa15
        Dim adboard = Fifa14Installation.DropFile("adboard.txt", Encoding.UTF8, "SetStadiumAdboardType(Stadio della Riva, 2)")
        Assert.True(i68FifaManager.ExecuteScriptFile(adboard))
        Assert.Equal(2, Row("stadiums", "stadiumid=301")("adboardtype"))

        Dim log As String = File.ReadAllText(game & "/../log.txt")
        ' 25 commands ran in total. 23 are logged as succeeding and one, the collar 99 line, as
        ' failing. The one-argument SetTeamBudget line does not appear in the log at all.
        Assert.Equal(23, CountOf(log, "command executed succesfully."))
        Assert.Equal(1, CountOf(log, "command not executed."))
        Assert.Contains("SetKitCollar(Real Sur, 1, 0, 99)" & Environment.NewLine & "invalid value for collar type" & Environment.NewLine & "command not executed.", log)
        Assert.DoesNotContain("SetTeamBudget(Borgo United)", log)

        ' Strings imported without their hash ids get them back from CalculateAllLanguageHashes.
        Dim strings As DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable()
        ' Writes a header, then one tab-separated line per string with hashid 0, so the import
        ' clears every hash.
        Dim lines = {"hashid" & vbTab & "stringid" & vbTab & "sourcetext"}.Concat(strings.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(vbTab, "0", r("stringid"), r("sourcetext"))))
        ' The file is written as UTF-16 through Encoding.Unicode.
        Dim import = Fifa14Installation.DropFile("LanguageStrings.txt", Encoding.Unicode, lines.ToArray())
        Assert.True(i68FifaManager.DetectDataFile(import) AndAlso i68FifaManager.ImportTableFile(import))
        ' Confirms that every hash is zero before the recalculation, so the loop below shows that
        ' the hashes were really recomputed.
        Assert.Empty(Fifa14Installation.Rows("LanguageStrings", "hashid<>0", True))
        Assert.True(New i68FifaScript().CalculateAllLanguageHashes())
        For Each s As DataRow In Fifa14Installation.Rows("LanguageStrings", "", True)
            Assert.Equal(FifaUtil.ComputeLanguageHash(s("stringid")), s("hashid"))
        Next
    End Sub

    Private Shared Function CountOf(text As String, part As String) As Integer
        ' Counts non-overlapping occurrences from how much the text shrinks when they are removed.
        ' For example, "abab" with the part "ab" gives (4 − 0) \ 2 = 2. The part must not be
        ' empty, or the division fails.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

End Class
