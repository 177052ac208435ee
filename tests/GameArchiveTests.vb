Imports FifaLibrary

' Jobs E1–E6, E14, E15: finding the game and working on its .big archives and .bh indexes.
<Collection("FifaManager")>
Public Class GameArchiveTests

    ' A FIFA 14 installation in a new temporary folder: GamePath\Game holds the archives.
    Private Shared Function NewGame() As String
        ' Each call makes a fresh, randomly named root, so archives written by one test never
        ' reach another; the Game folder and its nested heads folder exist from the start, before
        ' any archive is written.
        Dim root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Directory.CreateDirectory(root & "\Game\data\ui\imgAssets\heads")
        ' GameVersion, GamePath and FifaBigFiles are shared library state read by the calls below.
        ' Resetting all three here is why each test begins with NewGame, and why the class sits in
        ' one xUnit collection, which keeps its tests from running in parallel.
        GameVersion = GameVersions.Fifa14
        GamePath = root
        ' Archives loaded by an earlier test would otherwise stay in the list and be searched
        ' alongside this test's archives.
        FifaBigFiles.Clear()
        Return root
    End Function

    ' Writes an uncompressed EA BIG archive; each entry's content is its own name.
    Friend Shared Sub WriteBig(file As String, ParamArray names As String())
        ' be swaps an Integer into network (big-endian) byte order, used for the entry count, the
        ' header length and each entry's offset and size.
        Dim be = Function(v As Integer) Net.IPAddress.HostToNetworkOrder(v)
        ' The header is 16 bytes (the BIGF tag and three integers) plus, per entry, a 4-byte
        ' offset, a 4-byte size, the name and its NUL, so name length + 9. For the single name
        ' data/a.rx3 (10 characters) that gives 16 + 19 = 35.
        Dim headerLength = 16 + names.Sum(Function(n) n.Length + 9)
        ' Creates the target folder first, since archives are written into nested folders such as
        ' data\loc.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write("BIGF".ToCharArray())
            ' Total length of the file, header plus contents, each content being as long as its
            ' name: 35 + 10 = 45 in the example above.
            w.Write(headerLength + names.Sum(Function(n) n.Length))
            w.Write(be(names.Length))
            w.Write(be(headerLength))
            ' Contents start right after the header, so the first entry's offset is headerLength
            ' (35 in the example).
            Dim offset = headerLength
            For Each n In names
                w.Write(be(offset))
                w.Write(be(n.Length))
                ' Name bytes followed by a NUL, the ninth byte counted per entry in headerLength.
                w.Write(Text.Encoding.ASCII.GetBytes(n & ChrW(0)))
                ' Each content is the name itself, so the next offset moves on by the name's
                ' length.
                offset += n.Length
            Next
            ' Contents are written in the same order as the header entries, which is what makes
            ' each recorded offset land on its own name.
            For Each n In names
                w.Write(Text.Encoding.ASCII.GetBytes(n))
            Next
        End Using
    End Sub

    ' The names whose .bh entry is visible (its hash is the hash of the name).
    Private Shared Function VisibleNames(big As FifaBigFile) As String()
        ' Builds the index manager over the archive; ReadFile must succeed, or the test fails here
        ' rather than on an empty list.
        Dim bh As New i68BHManager(big)
        Assert.True(bh.ReadFile())
        ' Where with an index pairs each name with the reference at the same position, so
        ' NamesList and ReferencesList are taken to be in step; an entry whose stored hash no
        ' longer matches its name's hash is left out.
        Return bh.NamesList.Where(Function(n, i) bh.ReferencesList(i).Hash = bh.GetHash(n)).ToArray()
    End Function

    ''' <summary>
    ''' Puts a one-byte file at the given path, creating its folders, and wraps it as a file whose
    ''' FileInfo and SourceFullName both point at it.
    ''' </summary>
    Private Shared Function Dropped(file As String) As i68FifaFile
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, "x")
        Return New i68FifaFile With {.FileInfo = New FileInfo(file), .SourceFullName = file}
    End Function

    <Fact>
    Public Sub E1_GetGamePathReadsTheRegistry()
        Dim root = NewGame()
        ' NewGame set up FIFA 14 in GamePath; switching to FIFA 16 with no path makes GetGamePath
        ' find both the version and the folder itself.
        GameVersion = GameVersions.Fifa16
        GamePath = Nothing
        Const key = "SOFTWARE\EA SPORTS\FIFA 14"
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(key)
            ' The value ends in a backslash, yet GamePath is expected without it, so the search
            ' strips it.
            k.SetValue("Install Dir", root & "\")
        End Using
        Try
            ' A version-free search from 16 down probes 16 and 15 (registry, then folders) first.
            Assert.True(CBool(GetGamePath(GameVersions.Fifa16, True, False)))
            Assert.Equal(GameVersions.Fifa14, GameVersion)
            Assert.Equal(root, GamePath)
        Finally
            ' The key is removed even when an assertion fails, so no later run finds a leftover
            ' FIFA 14 install.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(key)
        End Try
    End Sub

    <Fact>
    Public Sub E1_SearchFolderGivesTheFullPathOfANestedFolder()
        Dim root = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Directory.CreateDirectory(Path.Combine(root, "origin", "ea", "FIFA 14"))
        Dim dirname = "fifa 14"
        ' dirname is passed by reference: the case-insensitive match on fifa 14, two levels down,
        ' replaces it with the full path of the folder found.
        Assert.True(SearchFolder(root, dirname))
        Assert.Equal(Path.Combine(root, "origin", "ea", "FIFA 14"), dirname)
    End Sub

    <Fact>
    Public Sub E2_InitializeFifaEnvironmentLoadsEveryArchive()
        Dim root = NewGame()
        ' Three archives in all, two directly in Game and one in the nested heads folder, holding
        ' 1 + 2 + 1 = 4 entries; readme.txt is not a .big and must be skipped.
        WriteBig(root & "\Game\data.big", "data/a.rx3")
        WriteBig(root & "\Game\patch.big", "data/b.rx3", "data/c.rx3")
        WriteBig(root & "\Game\data\ui\imgAssets\heads\heads.big", "data/ui/imgAssets/heads/p1.dds")
        IO.File.WriteAllText(root & "\Game\readme.txt", "not an archive")
        Assert.True(InitializeFifaEnvironment())
        ' Names are sorted before comparing, so only which archives load is checked, not the order
        ' they load in.
        Assert.Equal({"data.big", "heads.big", "patch.big"}, FifaBigFiles.Select(Function(b) Path.GetFileName(b.PhysicalName)).OrderBy(Function(n) n))
        Assert.Equal(4, FifaBigFiles.Sum(Function(b) b.NFiles))

        ' FIFA 16 keeps its folders in GamePath; a heads_patch folder holds patched heads.
        GameVersion = GameVersions.Fifa16
        WriteBig(root & "\data\ui\imgAssets\heads\heads.big", "data/ui/imgAssets/heads/p1.dds")
        WriteBig(root & "\data\ui\imgAssets\heads_patch\heads_patch.big", "data/ui/imgAssets/heads/p2.dds")
        ' Only the presence of heads_patch.big is checked; the rest of the list is not pinned down
        ' for this version.
        Assert.True(InitializeFifaEnvironment())
        Assert.Contains("heads_patch.big", FifaBigFiles.Select(Function(b) Path.GetFileName(b.PhysicalName)))
    End Sub

    <Fact>
    Public Sub E3_LooksUpAndExtractsArchivedFiles()
        Dim root = NewGame()
        ' The kit is in both archives and the ball only in patch.big, so one lookup must choose
        ' between archives and the other must search past the first.
        WriteBig(root & "\Game\data.big", "data/sceneassets/kit/kit_1_0_0.rx3")
        WriteBig(root & "\Game\patch.big", "data/sceneassets/kit/kit_1_0_0.rx3", "data/sceneassets/ball/ball_5.rx3")
        Assert.True(InitializeFifaEnvironment())
        Dim kit = root & "\Game\data\sceneassets\kit\kit_1_0_0.rx3"
        Dim ball = root & "\Game\data\sceneassets\ball\ball_5.rx3"

        ' GetFifaName turns a full path under GamePath\Game into the archive's relative name with
        ' forward slashes.
        Assert.Equal("data/sceneassets/kit/kit_1_0_0.rx3", GetFifaName(kit))
        Assert.Equal("data/sceneassets/kit/kit_1_0_0.rx3", GetFifaFile(GetFifaName(kit)).Name)
        ' With the kit in both archives, SearchFifaFile returns the first one in FifaBigFiles that
        ' holds it, as the same object.
        Assert.Same(FifaBigFiles(0), SearchFifaFile(GetFifaName(kit)))
        Assert.EndsWith("patch.big", SearchFifaFile(GetFifaName(ball)).PhysicalName)
        Assert.Null(GetFifaFile("data/none.rx3"))
        Dim found = GetFifaFiles(kit, New List(Of i68FifaFile))
        ' GetFifaFiles yields one entry per archive holding the name, in FifaBigFiles order: here
        ' both archives, each keeping the forward-slash relative name.
        Assert.Equal(FifaBigFiles, found.Select(Function(f) f.BigFile))
        Assert.Equal("data/sceneassets/kit/kit_1_0_0.rx3", found(0).RelativeFifaName)

        Dim out = root & "\out"
        ' Extraction recreates the relative folders under out; the content written equals the
        ' name, as WriteBig stores it.
        Assert.True(ExtractFile(ball, out))
        Assert.Equal("data/sceneassets/ball/ball_5.rx3", IO.File.ReadAllText(out & "\data\sceneassets\ball\ball_5.rx3"))
        ' A name that no archive holds makes ExtractFile return False.
        Assert.False(ExtractFile(root & "\Game\data\none.rx3", out))
    End Sub

    <Fact>
    Public Sub E4_MovesTheLocalizedDatabasesOutOfTheArchives()
        Dim root = NewGame()
        Dim locale = root & "\Game\data\loc\locale.big"
        Dim patch = root & "\Game\patch.big"
        ' locale.big holds two databases, a -meta.xml and a readme; patch.big holds one localized
        ' database and one from data/db, to show which entries count as local.
        WriteBig(locale, "data/loc/eng_us.db", "data/loc/eng_us-meta.xml", "data/loc/fre_fr.db", "data/loc/readme.txt")
        WriteBig(patch, "data/loc/ita_it.db", "data/db/fifa_ng_db.db")

        Assert.True(ExtractAllLocalDBFiles())
        ' Every .db and -meta.xml under data/loc, from either archive, lands as a loose file in
        ' Game\data\loc with its archived content.
        For Each name In {"eng_us.db", "eng_us-meta.xml", "fre_fr.db", "ita_it.db"}
            Assert.Equal("data/loc/" & name, IO.File.ReadAllText(root & "\Game\data\loc\" & name))
        Next
        ' Each archive is rewritten to keep only what was not moved: the readme, and the database
        ' outside data/loc.
        Assert.Equal({"data/loc/readme.txt"}, New FifaBigFile(locale).Headers.Select(Function(h) h.Name))
        Assert.Equal({"data/db/fifa_ng_db.db"}, New FifaBigFile(patch).Headers.Select(Function(h) h.Name))
        ' Rewriting patch.big leaves a new patch.bh beside it and keeps the original two-entry
        ' archive as patch.bak.
        Assert.True(IO.File.Exists(root & "\Game\patch.bh"))
        Assert.Equal(2, New FifaBigFile(root & "\Game\patch.bak").NFiles)

        ' The entry left in the rewritten locale.big still reads back; the .bak is not redone.
        Assert.True(ExtractLocalFile(root & "\Game\data\loc\readme.txt", root & "\Game"))
        Assert.Equal("data/loc/readme.txt", IO.File.ReadAllText(root & "\Game\data\loc\readme.txt"))
        ' Extracting a single entry also removes it from locale.big, which is now empty, while
        ' locale.bak still holds the original four entries.
        Assert.Equal(0, New FifaBigFile(locale).NFiles)
        Assert.Equal(4, New FifaBigFile(root & "\Game\data\loc\locale.bak").NFiles)
        ' Once removed, the entry can't be found again, so a second extraction returns False.
        Assert.False(ExtractLocalFile(root & "\Game\data\loc\readme.txt", root & "\Game"))

        ' FIFA 15 keeps locale.big in GamePath\data\loc.
        GameVersion = GameVersions.Fifa15
        WriteBig(root & "\data\loc\locale.big", "data/loc/ita_it.db")
        ' The second argument follows the version's layout: GamePath itself here, GamePath\Game
        ' for FIFA 14 above.
        Assert.True(ExtractLocalFile(root & "\data\loc\ita_it.db", root))
        Assert.Equal("data/loc/ita_it.db", IO.File.ReadAllText(root & "\data\loc\ita_it.db"))
    End Sub

    <Fact>
    Public Sub E5_RegenerateIndexFileHidesLooseFilesOnlyWhenAsked()
        Dim root = NewGame()
        ' The archive is opened directly, without InitializeFifaEnvironment, since
        ' RegenerateIndexFile takes it as an argument.
        WriteBig(root & "\Game\data.big", "data/sceneassets/kit/kit_1_0_0.rx3", "data/sceneassets/ball/ball_5.rx3")
        Dim big As New FifaBigFile(root & "\Game\data.big")
        ' A loose copy of the ball where the game's data folder would hold it; only
        ' TakeCareOfExternalFiles reacts to it.
        Dropped(root & "\Game\data\sceneassets\ball\ball_5.rx3")

        Assert.True(RegenerateIndexFile(big, RegenerationModes.IgnoreExternalFiles))
        ' With external files ignored, every entry's hash matches its name, so all headers stay
        ' visible.
        Assert.Equal(big.Headers.Select(Function(h) h.Name), VisibleNames(big))
        Assert.True(RegenerateIndexFile(big, RegenerationModes.TakeCareOfExternalFiles))
        ' Taking care of external files changes the ball's hash, hiding its archive entry so the
        ' loose file is used instead.
        Assert.Equal({"data/sceneassets/kit/kit_1_0_0.rx3"}, VisibleNames(big))
    End Sub

    <Fact>
    Public Sub E6_RemovesThenRestoresOneFileReference()
        Dim root = NewGame()
        WriteBig(root & "\Game\data.big", "data/sceneassets/kit/kit_1_0_0.rx3", "data/sceneassets/ball/ball_5.rx3")
        Assert.True(InitializeFifaEnvironment())
        ' A fresh index with every entry visible gives a known starting point for the byte
        ' comparison below.
        Assert.True(RegenerateIndexFile(FifaBigFiles(0), RegenerationModes.IgnoreExternalFiles))
        ' The file sits outside the game tree, so DetectFifaFile must match it by name and attach
        ' the archive it belongs to.
        Dim ball = Dropped(root & "\drop\ball_5.rx3")
        Assert.True(DetectFifaFile(ball))
        ' Snapshot of the index before the remove and restore round trip.
        Dim bh = IO.File.ReadAllBytes(root & "\Game\data.bh")

        Assert.True(RemoveFileReference(ball))
        Assert.Equal({"data/sceneassets/kit/kit_1_0_0.rx3"}, VisibleNames(ball.BigFile))
        Assert.True(RestoreFileReference(ball))
        ' Restoring gives back the index byte for byte, so removal and restore touch only the
        ' ball's reference.
        Assert.Equal(bh, IO.File.ReadAllBytes(root & "\Game\data.bh"))

        ' A manager built from the index name reads it too; an index that can't be read fails.
        Dim named As New i68BHManager(root & "/Game/data.bh")
        Assert.True(named.ReadFile())
        ' The names read from the index come in the archive's header order.
        Assert.Equal(ball.BigFile.Headers.Select(Function(h) h.Name), named.NamesList)
        IO.File.Delete(root & "\Game\data.bh")
        Assert.False(RemoveFileReference(ball))
        Assert.False(RestoreFileReference(ball))
    End Sub

    <Fact>
    Public Sub E14_DetectFifaFileMatchesPathThenName()
        Dim root = NewGame()
        WriteBig(root & "\Game\a.big", "data/sceneassets/kit/kit_1_0_0.rx3", "data/sceneassets/ball/ball_5.rx3")
        WriteBig(root & "\Game\b.big", "data/kits/old/kit_1_0_0.rx3", "data/sceneassets/fx/glares_1_2.lnx", "data/fx/night/glares_1_2.lnx")
        ' Archives go straight into the shared list in this order, so a.big is searched before
        ' b.big.
        FifaBigFiles.Add(New FifaBigFile(root & "\Game\a.big"))
        FifaBigFiles.Add(New FifaBigFile(root & "\Game\b.big"))
        ' PatchFiles is shared too, and DetectFifaFile adds to it, so it is emptied before the
        ' checks.
        PatchFiles.Clear()

        ' The exact relative path wins over a same-named entry in a later archive.
        Dim kit = Dropped(root & "\mods\data\sceneassets\kit\kit_1_0_0.rx3")
        Assert.True(DetectFifaFile(kit))
        Assert.Same(FifaBigFiles(0), kit.BigFile)
        ' RelativeFifaName uses backslashes, unlike the forward-slash names in the archive
        ' headers.
        Assert.Equal("data\sceneassets\kit\kit_1_0_0.rx3", kit.RelativeFifaName)

        Dim ball = Dropped(root & "\drop\ball_5.rx3")
        ' The ball lies outside any data folder, so only its file name can match; it exists once,
        ' in a.big.
        Assert.True(DetectFifaFile(ball))
        Assert.Equal("data\sceneassets\ball\ball_5.rx3", ball.RelativeFifaName)

        Dim glares = Dropped(root & "\drop\glares_1_2.lnx")
        ' glares_1_2.lnx appears twice in b.big: the sceneassets entry becomes the file's own
        ' name, and the other same-named entry is recorded as a PatchFiles item tied to b.big.
        Assert.True(DetectFifaFile(glares))
        Assert.Equal("data\sceneassets\fx\glares_1_2.lnx", glares.RelativeFifaName)
        Assert.Equal({"data\fx\night\glares_1_2.lnx"}, PatchFiles.Select(Function(f) f.RelativeFifaName))
        Assert.Same(FifaBigFiles(1), PatchFiles(0).BigFile)

        Dim unknown = Dropped(root & "\drop\notes.txt")
        ' No archive entry matches notes.txt, so detection fails and the file is flagged unknown.
        Assert.False(DetectFifaFile(unknown))
        Assert.True(unknown.IsUnknownFile)
    End Sub

    <Fact>
    Public Sub E15_DetectCompliantFileGivesTheInGamePath()
        NewGame()
        ' Switched off before detection; the expected mapping below holds for that setting.
        i68FifaForm.IsRMWorkingEnabled = False
        Dim expected As New Dictionary(Of String, String) From {
            {"kit_1_0_0.rx3", "data\sceneassets\kit\"},
            {"adboard_3.rx3", "data\sceneassets\adboard\"},
            {"crowd_1_2.dat", "data\sceneassets\crowdplacement\"},
            {"f_12.big", "data\ui\artassets\countryflags\"},
            {"glares_1_2.lnx", "data\sceneassets\fx\"},
            {"j1_2_3.dds", "data\ui\imgassets\kits\"},
            {"font_3.ttf", "data\sceneassets\jerseyfonts\"},
            {"policeofficer_1_2_3_4.rx3", "data\sceneassets\policeofficer\"},
            {"st_1_2.big", "ui\artassets\stadiumbig\"},
            {"kit_1_0.rx3", Nothing}}
        For Each pair In expected
            ' The files do not exist and no archive is loaded, so the folder has to come from the
            ' file name's pattern alone.
            Dim f As New i68FifaFile With {.FileInfo = New FileInfo(Path.Combine(Path.GetTempPath(), pair.Key))}
            Assert.Equal(pair.Value IsNot Nothing, DetectCompliantFile(f))
            ' On failure RelativeFifaName stays Nothing: kit_1_0.rx3 has one number fewer than
            ' kit_1_0_0.rx3 and is not recognised. st_1_2.big is the one mapping without a leading
            ' data folder.
            Assert.Equal(If(pair.Value Is Nothing, Nothing, pair.Value & pair.Key), f.RelativeFifaName)
        Next

        ' A 512x128 league logo in neither a dark nor a light folder.
        Dim logo = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "league512", "l13.dds")
        Directory.CreateDirectory(Path.GetDirectoryName(logo))
        ' New Byte(349311) is 349312 zero bytes; the test gives detection nothing but this size,
        ' the league512 folder and the name.
        IO.File.WriteAllBytes(logo, New Byte(349311) {})
        Dim league As New i68FifaFile With {.FileInfo = New FileInfo(logo)}
        Assert.True(DetectCompliantFile(league))
        Assert.Equal("data\ui\imgassets\league\l13.dds", league.RelativeFifaName)
    End Sub

    <Fact>
    Public Sub KitCheckGraphicFindsALooseKit()
        Dim root = NewGame()
        ' TeamID 1 with type and year 0; GetFileName builds the name that CheckGraphic looks for.
        Dim kit As New i68FifaKit With {.TeamID = 1, .TypeID = 0, .Year = 0}
        kit.FileName = kit.GetFileName()
        ' No archive is loaded and no loose file exists yet, so the check fails.
        Assert.False(kit.CheckGraphic())
        Dropped(root & "\Game\data\sceneassets\kit\" & kit.FileName)
        ' A loose file under Game\data\sceneassets\kit is enough for the check to pass.
        Assert.True(kit.CheckGraphic())
    End Sub

End Class
