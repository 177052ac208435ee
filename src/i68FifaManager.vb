' Locates an installed copy of the game, loads its .big archives into FifaBigFiles, and sorts
' loose files into archived game files, mod assets, database tables or command scripts.
' GameVersion and GamePath must be set first, by GetGamePath or SearchGamePath, and
' InitializeFifaEnvironment must fill FifaBigFiles before the archive lookups and DetectFifaFile
' can find anything. The main and local databases are edited as copies in WorksPath: the Open
' methods copy them there and raise FifaDatabasesOpened, ImportTableFile changes them, and
' SaveDatabases writes them back and raises FifaDatabasesUpdated. LaunchFifa edits the index
' entries for the main database files before it starts the game.
Imports System.Data
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports FifaLibrary
Imports System

Public Module i68FifaManager

#Region "Variables"
    Public FifaEnvironment As FifaEnvironment
    Public FifaFat As FifaFat
    Public HasJenkeysLoader As Boolean
    Public JenkeysPath As String
    Public HasRevolutionMod As Boolean

    ''' <summary>
    ''' One log serves the whole module. It is written to the i68FifaTools folder under the user's
    ''' Documents folder and named after the application's product name. The detection and launch
    ''' methods write to it in Italian or English, checking i68FifaForm.CurrentLanguage again for
    ''' each message.
    ''' </summary>
    Private Logger As New i68LOGManager(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\i68FifaTools\" & Application.ProductName & ".log")

    Public InstallationMode As InstallationModes
    Public MergingMode As MergingModes
    Public PatchingMode As PatchingModes
    ''' <summary>
    ''' In LaunchFifa a parameter of the same name hides this field, so that method acts on its
    ''' argument and never on this value.
    ''' </summary>
    Public PlayMode As PlayModes
    Public RegenerationMode As RegenerationModes
    Public ScriptingMode As ScriptingModes

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by OpenDatabases, OpenMainDatabase and OpenLocalDatabase, only after their
    ''' copy-and-open steps have finished without an exception. A module has no instances, so
    ''' handlers attach with AddHandler to the module's event.
    ''' </summary>
    Public Event FifaDatabasesOpened()
    ''' <summary>
    ''' Raised only by SaveDatabases, and only after both the main and the local working copies have
    ''' been saved and copied back over the originals.
    ''' </summary>
    Public Event FifaDatabasesUpdated()

#End Region

#Region "Enums"

    ''' <summary>
    ''' The installation modes.
    ''' </summary>
    Public Enum InstallationModes
        ''' <summary>
        ''' All files mode.
        ''' </summary>
        AllFiles
        ''' <summary>
        ''' Only EA files mode.
        ''' </summary>
        OnlyEAFiles
    End Enum

    ''' <summary>
    ''' The merging modes.
    ''' </summary>
    Public Enum MergingModes
        ''' <summary>
        ''' Add and overwrite mode.
        ''' </summary>
        AddOverwrite
        ''' <summary>
        ''' Add mode.
        ''' </summary>
        Add
        ''' <summary>
        ''' Overwrite mode.
        ''' </summary>
        Overwrite
    End Enum

    ''' <summary>
    ''' The patching modes.
    ''' </summary>
    Public Enum PatchingModes
        ''' <summary>
        ''' EA files and main/local database full edit mode.
        ''' </summary>
        FullEdit
        ''' <summary>
        ''' EA files only edit mode.
        ''' </summary>
        NoDBEdit
        ''' <summary>
        ''' EA files and BH Files only edit mode.
        ''' </summary>
        EAEditOnly
    End Enum

    ''' <summary>
    ''' The play modes.
    ''' </summary>
    Public Enum PlayModes
        ''' <summary>
        ''' The online play mode.
        ''' </summary>
        Online
        ''' <summary>
        ''' The offline play mode.
        ''' </summary>
        Offline
    End Enum

    ''' <summary>
    ''' The regeneration modes.
    ''' </summary>
    Public Enum RegenerationModes
        ''' <summary>
        ''' Regeneration without ignoring external files.
        ''' </summary>
        TakeCareOfExternalFiles
        ''' <summary>
        ''' Regeneration ignoring external files.
        ''' </summary>
        IgnoreExternalFiles
    End Enum

    ''' <summary>
    ''' The scripting modes.
    ''' </summary>
    Public Enum ScriptingModes
        ''' <summary>
        ''' Create the new script from template.
        ''' </summary>
        FromTemplate
        ''' <summary>
        ''' Create the new script as a copy of an existing one.
        ''' </summary>
        FromExisting
        ''' <summary>
        ''' Create the new script from scratch.
        ''' </summary>
        FromScratch
    End Enum

#End Region

#Region "Properties"

    ''' <summary>
    ''' GameVersion and GamePath are set as side effects by GetGamePath and SearchGamePath. The
    ''' paths built in ExtractAllLocalDBFiles, ExtractLocalFile, InitializeFifaEnvironment and
    ''' LaunchFifa depend on both: Fifa15 and Fifa16 use a flat layout under GamePath, and every
    ''' other version uses a Game subfolder.
    ''' </summary>
    Public Property GameVersion As GameVersions
    ''' <summary>
    ''' Set to True only by GetGamePath when it falls back to a demo registry key. It selects the
    ''' _demo executable in LaunchFifa, and in ExtractAllLocalDBFiles it makes the Fifa16 demo skip
    ''' three localizations.
    ''' </summary>
    Public Property IsDemoVersion As Boolean
    ''' <summary>
    ''' Kept without a trailing backslash, which GetGamePath trims. Every use appends a segment that
    ''' starts with a backslash, such as \Game or \data\loc\locale.big.
    ''' </summary>
    Public Property GamePath As String
    Public Property BackupPath As String
    Public Property DownloadsPath As String
    ''' <summary>
    ''' Folder that holds the working copies maindatabase.db, maindatabase.xml, localdatabase.db and
    ''' localdatabase.xml. The Open methods overwrite them from the originals and SaveDatabases
    ''' copies them back, so edits made between those calls exist only here.
    ''' </summary>
    Public Property WorksPath As String
    Public Property ResourcesPath As String
    Public Property ServicePath As String

    ''' <summary>
    ''' DbFile opened on the working copy in WorksPath, not on the game's own file. It is set by
    ''' OpenDatabases or OpenMainDatabase and used by ImportTableFile and SaveDatabases.
    ''' </summary>
    Public Property MainDatabase As DbFile
    ''' <summary>
    ''' Path of the main database as it sits in the game folder. It is copied to and from WorksPath,
    ''' and LaunchFifa also passes it through GetFifaName, which needs a data folder in the path to
    ''' build an archive name.
    ''' </summary>
    Public Property MainDatabaseFileName As String
    Public Property MainDatabaseXmlFileName As String
    ''' <summary>
    ''' IsMainDBOpened is set once a DbFile has been created on the working copy. IsMainDBChanged is
    ''' set when ImportTableFile alters that copy and is cleared by SaveDatabases after the
    ''' write-back.
    ''' </summary>
    Public IsMainDBOpened As Boolean = False
    Public IsMainDBChanged As Boolean = False

    ''' <summary>
    ''' Local counterpart of MainDatabase with the same copy-to-WorksPath lifecycle. ImportTableFile
    ''' writes into it for files flagged IsLocalDBTableFile.
    ''' </summary>
    Public Property LocalDatabase As DbFile
    Public Property LocalDatabaseFileName As String
    Public Property LocalDatabaseXmlFileName As String
    Public IsLocalDBOpened As Boolean = False
    Public IsLocalDBChanged As Boolean = False

#End Region

#Region "Files"

    ''' <summary>
    ''' Archives of the installed game, in the order InitializeFifaEnvironment found them. The
    ''' lookup methods scan this list from first to last and stop at the first archive that holds a
    ''' name, so the order decides which archive wins when a name appears in more than one. Each
    ''' initialization empties and refills the list.
    ''' </summary>
    Public FifaBigFiles As New List(Of FifaBigFile)
    ''' <summary>
    ''' Extra i68FifaFile entries created by DetectFifaFile when one file on disk matches several
    ''' same-named archived files of similar size. The first match is written into the file passed
    ''' in, and each further match is appended here instead.
    ''' </summary>
    Public PatchFiles As New List(Of i68FifaFile)

#End Region

#Region "Enumerators"

    ''' <summary>
    ''' Fifa08 is pinned to 8 and each later member adds one, so every value equals its version
    ''' number; Fifa17 is 17. The code relies on this: the number is concatenated into registry
    ''' keys, folder filters, log lines and executable names, and GetGamePath counts down by it to
    ''' Fifa12.
    ''' </summary>
    Public Enum GameVersions
        Fifa08 = 8
        Fifa09
        Fifa10
        Fifa11
        Fifa12
        Fifa13
        Fifa14
        Fifa15
        Fifa16
        Fifa17
    End Enum

    ''' <summary>
    ''' Declaration order gives the values 0 to 20, and ExtractAllLocalDBFiles walks them with an
    ''' integer loop. The member names are used verbatim as the stems of the localized file names,
    ''' so renaming, reordering or adding a member changes which archive entries are extracted.
    ''' </summary>
    Public Enum Localizations
        eng_us
        ara_sa
        cze_cz
        dan_dk
        dut_nl
        fre_fr
        ger_de
        hun_hu
        ita_it
        jpn_jp
        kor_kr
        nor_no
        pol_pl
        por_br
        por_pt
        rus_ru
        spa_es
        spa_mx
        swe_se
        chi_hk
        tur_tr
    End Enum

#End Region

#Region "Functions"

    ''' <summary>
    ''' Checks if the specified string contains the name of a database table file.
    ''' </summary>
    ''' <param name="myFile">The file represented by the i68FifaFile object containing the name of the file.</param>
    ''' <returns>True if the file has been detected as a compliant file, False otherwise.</returns>
    Public Function DetectFifaFile(ByRef myFile As i68FifaFile) As Boolean

        ' Matches a file on disk to an entry in the loaded archives in two passes: first by its
        ' path below a known game folder, then by bare file name, using file size to choose among
        ' several entries with that name. On success it fills BigFile, RelativeFifaName and
        ' IsEAFile and clears IsUnknownFile on the object passed in. With FifaBigFiles empty,
        ' neither pass finds anything and the result is False.
        Dim myFilename As String = myFile.FileInfo.FullName 'Nome del file sorgente
        Dim myIndex As Integer = InStr(myFile.FileInfo.FullName, "data" & Path.DirectorySeparatorChar, CompareMethod.Binary)

        If myIndex > 0 Then
            myFilename = Mid(myFile.FileInfo.FullName, myIndex)
        Else
            myIndex = InStr(myFile.FileInfo.FullName, "dlc" & Path.DirectorySeparatorChar, CompareMethod.Binary)
            If myIndex > 0 Then
                myFilename = Mid(myFile.FileInfo.FullName, myIndex)
            Else
                myIndex = InStr(myFile.FileInfo.FullName, "fifasetup" & Path.DirectorySeparatorChar, CompareMethod.Binary)
                If myIndex > 0 Then
                    myFilename = Mid(myFile.FileInfo.FullName, myIndex)
                End If
            End If

        End If

        ' Unknown until an archive claims the file; the later steps only ever flip this to False.
        myFile.IsUnknownFile = True

        ' Each archive is asked for the cut-down path. The first archive that holds it wins and
        ' the method returns at once, so the name-based second pass never runs for such a file.
        For Each myBigFile As FifaBigFile In FifaBigFiles
            Dim myFifaFile As FifaFile = myBigFile.GetArchivedFile(myFilename, True)
            If Not IsNothing(myFifaFile) Then
                myFile.IsUnknownFile = False
                myFile.IsEAFile = True
                myFile.BigFile = myBigFile
                ' RelativeFifaName is kept in backslash form. RestoreFileReference converts it
                ' back to slashes when it looks the reference up by name.
                myFile.RelativeFifaName = ReplaceSlashesWithBackSlashes(myFifaFile.Name)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    Logger.WriteLine("riconosciuto file appartenente al gioco.")
                Else
                    Logger.WriteLine("recognized file of the game.")
                End If
                Return True
            Else
                myFile.IsUnknownFile = True
            End If
        Next

        ' Second pass, by file name alone. Every archive is asked for all entries with that name,
        ' and unlike the first pass this loop never returns early, so every archive is examined. A
        ' single hit claims the file even when an earlier archive already did, which leaves the
        ' last such archive in BigFile.
        For Each myBigFile As FifaBigFile In FifaBigFiles
            Dim myArchivedFiles() As FifaFile = myBigFile.GetArchivedFiles(myFile.FileInfo.Name, False)
            If myArchivedFiles.Count = 1 Then
                myFile.IsUnknownFile = False
                myFile.IsEAFile = True
                myFile.BigFile = myBigFile
                myFile.RelativeFifaName = ReplaceSlashesWithBackSlashes(myArchivedFiles(0).Name)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    Logger.WriteLine("riconosciuto file appartenente al gioco.")
                Else
                    Logger.WriteLine("recognized file of the game.")
                End If
            ElseIf myArchivedFiles.Count > 1 Then
                Dim added As Boolean = False

                For Each myArchivedFile As FifaFile In myArchivedFiles
                    ' When several entries share the name, an entry counts as this file if its
                    ' uncompressed size is within 150 bytes of the size on disk. A disk file of
                    ' 10,000 bytes matches an entry of 10,120 bytes (difference 120) but not one
                    ' of 10,150 bytes, since the difference must be strictly below 150.
                    If (myArchivedFile.UncompressedSize = myFile.FileInfo.Length) Or (myArchivedFile.UncompressedSize > myFile.FileInfo.Length And myArchivedFile.UncompressedSize - myFile.FileInfo.Length < 150) Or (myArchivedFile.UncompressedSize < myFile.FileInfo.Length And myFile.FileInfo.Length - myArchivedFile.UncompressedSize < 150) Then

                        ' The first matching entry fills the file itself, because RelativeFifaName
                        ' is still empty only while no earlier hit in either pass has set it.
                        If myFile.RelativeFifaName = "" Then
                            myFile.IsUnknownFile = False
                            myFile.IsEAFile = True
                            myFile.BigFile = myBigFile
                            myFile.RelativeFifaName = ReplaceSlashesWithBackSlashes(myArchivedFile.Name)
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("riconosciuto file appartenente al gioco.")
                            Else
                                Logger.WriteLine("recognized file of the game.")
                            End If

                        Else
                            ' Each further matching entry gets its own i68FifaFile. It shares the
                            ' FileInfo and source path of the disk file but points at its own
                            ' archive and archive name, and it is appended to PatchFiles rather
                            ' than returned, so callers have to read that list.
                            Dim myPatchFile As New i68FifaFile()
                            myPatchFile.FileInfo = myFile.FileInfo
                            myPatchFile.SourceFullName = myFile.SourceFullName
                            myPatchFile.IsUnknownFile = False
                            myPatchFile.IsEAFile = True
                            myPatchFile.BigFile = myBigFile
                            myPatchFile.RelativeFifaName = ReplaceSlashesWithBackSlashes(myArchivedFile.Name)
                            PatchFiles.Add(myPatchFile)
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("E' stata individuata un'altra istanza dello stesso file:")
                                Logger.WriteLine("verrà elaborata.")
                            Else
                                Logger.WriteLine("A new instance of the same file has been detected:")
                                Logger.WriteLine("it will be elaborated.")
                            End If
                        End If
                    End If

                Next
            End If
        Next

        ' The result only reports whether either pass claimed the file. On False, nothing but
        ' IsUnknownFile has been written.
        If Not myFile.IsUnknownFile Then
            Return True
        Else
            Dim myFileExtension As String = myFile.FileInfo.Extension
            myFile.IsUnknownFile = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Checks if the specified string contains the name of a supported file.
    ''' </summary>
    ''' <param name="myFile">The file represented by the i68FifaFile object containing the name of the file.</param>
    ''' <returns>True if the file has been detected as a compliant file, False otherwise.</returns>
    Public Function DetectCompliantFile(ByRef myFile As i68FifaFile) As Boolean

        ' Recognizes loose mod assets by extension and by the first letters of the file name, then
        ' lets the matching i68FifaAsset predicate make the final call. Each successful branch
        ' copies the asset's RelativeFifaName onto the file, logs the kind found, clears
        ' IsUnknownFile and returns True. A failing predicate falls out of the Select, and the
        ' method returns False with the file untouched.
        Dim myAsset As New i68FifaAsset
        myAsset.File = myFile.FileInfo

        Select Case myFile.FileInfo.Extension
            Case ".big"

                ' .big names starting with adb, ref, sta or st_ go to the adboard, referee or
                ' stadium check. The first three letters are lowercased, so ADB_ and adb_ are
                ' treated alike.
                Select Case Left(myFile.FileInfo.Name, 3).ToLower()
                    Case "adb"
                        If myAsset.IsAdboardFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato cartellone pubblicitario elettronico compatibile.")
                            Else
                                Logger.WriteLine("compliant electronic adboard identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case "ref"
                        If myAsset.IsRefereeFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata minifaccia arbitro compatibile.")
                            Else
                                Logger.WriteLine("compliant referee miniface identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case "sta", "st_"
                        If myAsset.IsStadiumFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata immagine stadio per i menu compatibile.")
                            Else
                                Logger.WriteLine("compliant stadium menu texture identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case Else
                        ' Any other .big file can only qualify as a country flag, and only when
                        ' its name starts with f_ in any letter case.
                        If Left(myFile.FileInfo.Name, 2).ToLower() = "f_" Then
                            If myAsset.IsCountryFlagFile() Then
                                myFile.RelativeFifaName = myAsset.RelativeFifaName
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata bandiera nazionale per i menu compatibile.")
                                Else
                                    Logger.WriteLine("compliant national menu flag identified.")
                                End If
                                myFile.IsUnknownFile = False
                                Return True
                            End If
                        End If
                End Select

            Case ".dat"
                ' .dat files are only checked as crowd files, and only when the name starts with
                ' crow.
                Select Case Left(myFile.FileInfo.Name, 4).ToLower()
                    Case "crow"
                        If myAsset.IsCrowdFile() Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato file per il piazzamento del pubblico compatibile.")
                            Else
                                Logger.WriteLine("compliant crowd placement file identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                End Select

            Case ".dds"
                ' .dds names are routed by their first three letters. Anything not listed falls
                ' through to the logo, miniface and minikit checks, tried in that order, and the
                ' first check that succeeds wins.
                Select Case Left(myFile.FileInfo.Name, 3).ToLower()
                    Case "ads"
                        If myAsset.IsAdboardFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato cartellone pubblicitario elettronico compatibile.")
                            Else
                                Logger.WriteLine("compliant electronic adboard identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case "cms"
                        If myAsset.IsCMSponsorFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato sponsor per la modalità carriera compatibile.")
                            Else
                                Logger.WriteLine("compliant career mode sponsor identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case "fan"
                        If myAsset.IsFancardFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato coreografia 'fancards' compatibile.")
                            Else
                                Logger.WriteLine("compliant 'fancards' choreography identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case "nw_"
                        If myAsset.IsCMNewsFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata foto-notizia per la modalità carriera compatibile.")
                            Else
                                Logger.WriteLine("compliant career mode photo-news identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                    Case Else
                        ' myLogoType is read after IsLogoFile and only picks the log line, testing
                        ' for team, league and trophy in that order. A logo whose type text
                        ' contains none of the three is still accepted, and no line is logged for
                        ' it.
                        Dim myLogoType As String = ""
                        If myAsset.IsLogoFile(myLogoType) Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If InStr(myLogoType, "team") Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato logo squadra compatibile.")
                                Else
                                    Logger.WriteLine("compliant team crest identified.")
                                End If
                            ElseIf InStr(myLogoType, "league") Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato logo lega compatibile.")
                                Else
                                    Logger.WriteLine("compliant league logo identified.")
                                End If
                            ElseIf InStr(myLogoType, "trophy") Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato logo trofeo compatibile.")
                                Else
                                    Logger.WriteLine("compliant trophy logo identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        ElseIf myAsset.IsMinifaceFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata minifaccia compatibile.")
                            Else
                                Logger.WriteLine("compliant miniface identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        ElseIf myAsset.IsMinikitFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato minikit compatibile.")
                            Else
                                Logger.WriteLine("compliant minikit identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                End Select


            Case ".lnx"
                Select Case Left(myFile.FileInfo.Name, 4).ToLower()
                    Case "glar"
                        If myAsset.IsGlaresFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato file per l'illuminazione dello stadio compatibile.")
                            Else
                                Logger.WriteLine("compliant stadium glares setting file identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If
                End Select


            Case ".lua"

                ' Every .lua file is offered to IsRevModFile without any name filter. myLuaType,
                ' read after the call, only picks the log text; a type other than team or player
                ' is accepted without a log line.
                Dim myLuaType As String = ""
                If myAsset.IsRevModFile(myLuaType) Then
                    myFile.RelativeFifaName = myAsset.RelativeFifaName
                    If myLuaType = "team" Then
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            Logger.WriteLine("identificato file di assegnazioni 'squadra' rev.mod.")
                        Else
                            Logger.WriteLine("identified rev.mod team assignments file.")
                        End If
                    ElseIf myLuaType = "player" Then
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            Logger.WriteLine("identificato file di assegnazioni 'calciatore' rev.mod.")
                        Else
                            Logger.WriteLine("identified rev.mod player assignments file.")
                        End If
                    End If
                    myFile.IsUnknownFile = False
                    Return True
                End If

            Case ".rx3"
                ' .rx3 names lose a leading generic, then player, then specific, each checked
                ' without regard to case and in that fixed order, before the first four letters
                ' pick the asset check. For playerhair_5.rx3 the stem becomes hair_5 and goes to
                ' the hair check; genericplayerball_1 becomes ball_1 and goes to the ball check.
                Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(myFile.FileInfo.Name)

                If Left(FileName, 7).ToLower = "generic" Then
                    FileName = Right(FileName, Len(FileName) - 7)
                End If

                If Left(FileName, 6).ToLower = "player" Then
                    FileName = Right(FileName, Len(FileName) - 6)
                End If

                If Left(FileName, 8).ToLower = "specific" Then
                    FileName = Right(FileName, Len(FileName) - 8)
                End If

                ' In the branches that tell textures from models, IsTextureFile only chooses the
                ' log line. For crow, glar, pitc and skin, a match that is not a texture is
                ' accepted without any log line.
                Select Case Left(FileName, 4).ToLower

                    Case "acce"
                        If myAsset.IsAccessoryFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture accessorio giocatore compatibile.")
                                Else
                                    Logger.WriteLine("compliant player accessory texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello accessorio giocatore compatibile.")
                                Else
                                    Logger.WriteLine("compliant player accessory model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "adbo"
                        If myAsset.IsAdboardFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di cartelloni pubblicitari compatibile.")
                            Else
                                Logger.WriteLine("compliant adboards set identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "ball"
                        If myAsset.IsBallFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture pallone compatibile.")
                                Else
                                    Logger.WriteLine("compliant ball texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello pallone compatibile.")
                                Else
                                    Logger.WriteLine("compliant ball model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "bann"
                        If myAsset.IsBannerFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di striscioni compatibile.")
                            Else
                                Logger.WriteLine("compliant banners set identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "benc"
                        If myAsset.IsBenchPlayerFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato texture panchinaro compatibile.")
                                Else
                                    Logger.WriteLine("compliant benchplayer texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello panchinaro compatibile.")
                                Else
                                    Logger.WriteLine("compliant benchplayer model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If


                    ' bib_ names and trac names both go to IsWarmUpFile; only the log line tells a
                    ' bib from a tracksuit.
                    Case "bib_"
                        If myAsset.IsWarmUpFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata pettorina compatibile.")
                            Else
                                Logger.WriteLine("compliant bib texture identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "crow"
                        If myAsset.IsCrowdFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture pubblico compatibile.")
                                Else
                                    Logger.WriteLine("compliant crowd texture identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    ' Eye textures are checked with the head predicate. Unlike the head branch
                    ' below, no bump-map flag is read back afterwards.
                    Case "eyes"
                        If myAsset.IsHeadFile(False) Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata texture occhi compatibile.")
                            Else
                                Logger.WriteLine("compliant eyes texture identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "face"
                        If myAsset.IsFaceFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato volto compatibile.")
                            Else
                                Logger.WriteLine("compliant face texture identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "flag"
                        If myAsset.IsFlagFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di bandiere compatibili.")
                            Else
                                Logger.WriteLine("compliant flags identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "gkgl"
                        If myAsset.IsGkGloveFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato set di guanti per portiere compatibile.")
                                Else
                                    Logger.WriteLine("compliant goalkeeper gloves set identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello guanti per portiere compatibile.")
                                Else
                                    Logger.WriteLine("compliant goalkeeper gloves model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "glar"
                        If myAsset.IsGlaresFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture per l'illuminazione dello stadio compatibile.")
                                Else
                                    Logger.WriteLine("compliant stadium glares texture file identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "hair"
                        ' IsHairsFile sets myIsHairLod for the distant hair model. The flag only
                        ' changes the log line, and only when the file is not a texture.
                        Dim myIsHairLod As Boolean = False
                        If myAsset.IsHairsFile(myIsHairLod) Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture capelli compatibile.")
                                Else
                                    Logger.WriteLine("compliant hair texture identified.")
                                End If
                            Else
                                If myIsHairLod Then
                                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                        Logger.WriteLine("identificato modello capelli (da lontano) compatibile.")
                                    Else
                                        Logger.WriteLine("compliant hairlod model identified.")
                                    End If
                                Else
                                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                        Logger.WriteLine("identificato modello capelli compatibile.")
                                    Else
                                        Logger.WriteLine("compliant hair model identified.")
                                    End If
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "head"
                        Dim myIsHeadBump As Boolean = False
                        If myAsset.IsHeadFile(myIsHeadBump) Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            ' A head file flagged as a bump map is logged as one, not as a model.
                            If myIsHeadBump Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata bumpmap testa compatibile.")
                                Else
                                    Logger.WriteLine("compliant head bump map identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello testa compatibile.")
                                Else
                                    Logger.WriteLine("compliant head model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    ' kit_ and kitn are told apart by their fourth letter: kit_ names go to the
                    ' kit check and kitn names to the kit numbers check.
                    Case "kit_"
                        If myAsset.IsKitFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato kit di gioco compatibile.")
                            Else
                                Logger.WriteLine("compliant game kit identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "kitn"
                        If myAsset.IsKitNumbersFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di numeri maglia compatibile.")
                            Else
                                Logger.WriteLine("compliant kit numbers set identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "mana"
                        If myAsset.IsCoachFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture allenatore compatibile.")
                                Else
                                    Logger.WriteLine("compliant manager texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello allenatore compatibile.")
                                Else
                                    Logger.WriteLine("compliant manager model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "pitc"
                        If myAsset.IsPitchFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture per il campo di gioco.")
                                Else
                                    Logger.WriteLine("compliant pitch texture file identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "poli"
                        If myAsset.IsPoliceOfficerFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture poliziotto compatibile.")
                                Else
                                    Logger.WriteLine("compliant police office texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata modello poliziotto compatibile.")
                                Else
                                    Logger.WriteLine("compliant police office model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "scar"
                        If myAsset.IsScarfFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di sciarpe compatibili.")
                            Else
                                Logger.WriteLine("compliant scarves set identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "shoe"
                        If myAsset.IsShoeFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato set di scarpini compatibile.")
                                Else
                                    Logger.WriteLine("compliant boots set identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello scarpini compatibile.")
                                Else
                                    Logger.WriteLine("compliant boots model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "skin"
                        If myAsset.IsBodyFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture tatuaggi compatibile.")
                                Else
                                    Logger.WriteLine("compliant tattoos texture identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "stad"
                        If myAsset.IsStadiumFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture stadio compatibile.")
                                Else
                                    Logger.WriteLine("compliant stadium texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello stadio compatibile.")
                                Else
                                    Logger.WriteLine("compliant stadium model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If


                    Case "trac"
                        If myAsset.IsWarmUpFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificata tuta compatibile.")
                            Else
                                Logger.WriteLine("compliant warmup tracksuit identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "tour"
                        If myAsset.IsTournamentFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato set di textures torneo compatibili.")
                            Else
                                Logger.WriteLine("compliant tournament dress textures set identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "trop"
                        If myAsset.IsTrophyFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If myAsset.IsTextureFile Then
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificata texture trofeo compatibile.")
                                Else
                                    Logger.WriteLine("compliant trophy texture identified.")
                                End If
                            Else
                                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                    Logger.WriteLine("identificato modello trofeo compatibile.")
                                Else
                                    Logger.WriteLine("compliant trophy model identified.")
                                End If
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                    Case "wipe"
                        If myAsset.IsWipe3DFile Then
                            myFile.RelativeFifaName = myAsset.RelativeFifaName
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("identificato contenitore wipe3D compatibile.")
                            Else
                                Logger.WriteLine("compliant wipe3D container identified.")
                            End If
                            myFile.IsUnknownFile = False
                            Return True
                        End If

                End Select


            ' .ttf files are checked as fonts without any name filter.
            Case ".ttf"
                If myAsset.IsFontFile Then
                    myFile.RelativeFifaName = myAsset.RelativeFifaName
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        Logger.WriteLine("identificato font compatibile.")
                    Else
                        Logger.WriteLine("compliant font identified.")
                    End If
                    myFile.IsUnknownFile = False
                    Return True
                End If

        End Select

        ' Reached for an unlisted extension, an unlisted prefix or a failed predicate alike;
        ' IsUnknownFile is not changed here.
        Return False

    End Function

    ''' <summary>
    ''' Checks if the specified string contains the name of a supported data file.
    ''' </summary>
    ''' <param name="myFile">The file represented by the i68FifaFile object containing the name of the file.</param>
    ''' <returns>True if the file has been detected as a compliant data file, False otherwise.</returns>
    Public Function DetectDataFile(ByRef myFile As i68FifaFile) As Boolean

        ' Classifies a file as a game database (.db) or as a table export of the main or local
        ' database (.txt, .dbt). A database identified as Xbox360 still makes the method return
        ' True, but it keeps IsUnknownFile set, so callers can tell it apart by that flag.
        Select Case myFile.FileInfo.Extension
            Case ".db"
                Dim myPlat As FifaPlatform
                ' The file is opened from SourceFullName, not through FileInfo, and is scanned as
                ' raw bytes.
                Dim stream As New System.IO.FileStream(myFile.SourceFullName, FileMode.Open, FileAccess.Read)
                Dim reader As New DbReader(stream, FifaPlatform.PC)
                ' Sliding search for the four-byte marker: after each miss the stream goes back
                ' three of the four bytes just read, so the next read starts one byte further on.
                ' The loop bound keeps at least four unread bytes, so a file shorter than four
                ' bytes never enters the loop.
                Do While reader.BaseStream.Position <= reader.BaseStream.Length - 4
                    If reader.ReadUInt32() <> &H8004244UI Then
                        reader.BaseStream.Position -= 3
                        Continue Do
                    End If
                    ' On a hit the stream goes back to the marker's first byte and eight
                    ' characters are read from there. Positions 0, 1 and 3 must hold D, B and the
                    ' character with code 8; otherwise the scan stops for good instead of
                    ' searching further.
                    reader.BaseStream.Position -= 4
                    Dim position As Long = reader.BaseStream.Position
                    Dim chars As Char() = reader.ReadChars(8)
                    If Not (chars(0) = "D"c AndAlso chars(1) = "B"c AndAlso chars(3) = ChrW(8)) Then
                        Exit Do
                    End If
                    ' The character at position 4 decides the platform: code 1 gives Xbox360, and
                    ' any other value gives PC.
                    If chars(4) = ChrW(1) Then
                        myPlat = FifaPlatform.Xbox360
                    Else
                        myPlat = FifaPlatform.PC
                    End If
                    myFile.IsDBFile = True
                    Exit Do
                Loop
                ' Reader and stream are closed before any logging, on both the found and the
                ' not-found paths.
                reader.Close()
                stream.Close()
                If myFile.IsDBFile Then
                    ' A PC database is accepted outright. An Xbox360 one is logged as unusable and
                    ' keeps IsUnknownFile, yet the method still returns True for it.
                    If myPlat = FifaPlatform.PC Then
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            Logger.WriteLine("identificato database di fifa compatibile.")
                        Else
                            Logger.WriteLine("fifa database file identified.")
                        End If
                        myFile.IsUnknownFile = False
                    Else
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            Logger.WriteLine("identificato database XBOX di fifa:")
                            Logger.WriteLine("il file non può essere utilizzato.")
                        Else
                            Logger.WriteLine("fifa XBOX database identified:")
                            Logger.WriteLine("this file can't be used.")
                        End If
                    End If
                    Return True
                End If
            Case ".txt", ".dbt"
                ' Table files are judged by i68FifaTable, and the main database check runs first,
                ' so a file that both checks accept is flagged only as a main table.
                ' ImportTableFile later reads the flag set here to choose the database it writes
                ' into.
                Dim myTable As New i68FifaTable
                myTable.TableFile = myFile.FileInfo

                If myTable.IsMainDBTableFile Then
                    myFile.IsMainDBTableFile = True
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        Logger.WriteLine("identificata tabella del database principale.")
                    Else
                        Logger.WriteLine("main database table identified.")
                    End If
                    myFile.IsUnknownFile = False
                    Return True
                ElseIf myTable.IsLocalDBTableFile Then
                    myFile.IsLocalDBTableFile = True
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        Logger.WriteLine("identificata tabella del database locale.")
                    Else
                        Logger.WriteLine("local database table identified.")
                    End If
                    myFile.IsUnknownFile = False
                    Return True
                End If
        End Select

        Return False

    End Function

    ''' <summary>
    ''' Checks if the specified string contains the name of a supported script file.
    ''' </summary>
    ''' <param name="myFile">The file represented by the i68FifaFile object containing the name of the file.</param>
    ''' <returns>True if the file has been detected as a compliant script file, False otherwise.</returns>
    Public Function DetectScriptFile(ByRef myFile As i68FifaFile) As Boolean

        ' Only .txt files are candidates, and i68FifaScript reads the source path to decide.
        ' DetectDataFile also accepts .txt files; that method sets a table flag, while this one
        ' sets IsScriptFile.
        Select Case myFile.FileInfo.Extension
            Case ".txt"
                Dim myScript As New i68FifaScript
                myScript.File = myFile.FileInfo
                If myScript.IsScriptFile(myFile.SourceFullName) Then
                    myFile.IsScriptFile = True
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        Logger.WriteLine("identificato script di comandi.")
                    Else
                        Logger.WriteLine("commands script file identified.")
                    End If
                    myFile.IsUnknownFile = False
                    Return True
                End If
        End Select

        Return False

    End Function

    ''' <summary>
    ''' Calls the execution of the i68FifaScripts class.
    ''' </summary>
    ''' <param name="myFile">The file to be executed.</param>
    ''' <returns>True if the file has been correctly executed, False otherwise.</returns>
    Public Function ExecuteScriptFile(ByRef myFile As i68FifaFile) As Boolean

        ' The script is loaded from the file's source path and then run; False when either step
        ' reports failure. Exceptions from Load or Run are not caught here and reach the caller.
        Dim myScript As New i68FifaScript()

        If myScript.Load(myFile.SourceFullName) Then
            If myScript.Run() Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Moves every localized database and its metadata out of locale.big, and out of the patch
    ''' archive when there is one, into loose files under the game folder, deleting each entry from
    ''' its archive after a successful export. The first exception returns False, but archives saved
    ''' before it stay changed.
    ''' </summary>
    Public Function ExtractAllLocalDBFiles() As Boolean

        Dim myPatchBigPath As String = ""
        Dim myLocPath As String = ""
        Dim myExportPath As String = ""

        ' Fifa15 and Fifa16 keep both archives directly in GamePath. Other versions keep them
        ' under GamePath\Game, which is also the folder the files are exported to.
        Select Case GameVersion
            Case GameVersions.Fifa15, GameVersions.Fifa16
                myPatchBigPath = GamePath & "\data_patch.big"
                myLocPath = GamePath & "\data\loc\locale.big"
                myExportPath = GamePath
            Case Else
                myPatchBigPath = GamePath & "\Game\patch.big"
                myLocPath = GamePath & "\Game\data\loc\locale.big"
                myExportPath = GamePath & "\Game"
        End Select

        ' A .bak copy is made only when none exists yet, so the backup keeps the archive as it was
        ' before the first run and later runs never overwrite it.
        Dim myLocaleBigBackup As String = System.IO.Path.ChangeExtension(myLocPath, ".bak")
        If System.IO.File.Exists(myLocPath) And Not System.IO.File.Exists(myLocaleBigBackup) Then
            System.IO.File.Copy(myLocPath, System.IO.Path.ChangeExtension(myLocPath, ".bak"), True)
        End If

        Dim myPatchBigBackup As String = System.IO.Path.ChangeExtension(myPatchBigPath, ".bak")
        ' The patch archive gets the same one-time backup, but only when the archive itself
        ' exists.
        If System.IO.File.Exists(myPatchBigPath) And Not System.IO.File.Exists(myPatchBigBackup) Then
            System.IO.File.Copy(myPatchBigPath, System.IO.Path.ChangeExtension(myPatchBigPath, ".bak"), True)
        End If

        ' locale.big is opened without an existence check. The patch archive stays Nothing when
        ' its file is missing and is then skipped inside the loop.
        Dim locale_bigfile As New FifaBigFile(myLocPath)
        Dim patch_bigfile As FifaBigFile = Nothing
        If System.IO.File.Exists(myPatchBigPath) Then
            patch_bigfile = New FifaBigFile(myPatchBigPath)
        End If

        Dim localizedRootdir As String = "data/loc/"
        Dim DBfilename, XMLfilename As String
        Dim updDBfilename, updXMLfilename As String
        Dim DBfile, XMLfile, updDBfile, updXMLfile As FifaFile
        Dim needToSaveTable As Boolean
        Dim locIndex As Integer
        Dim myLocalization As Localizations

        Try

            ' Walks the Localizations values 0 to 20. The Fifa16 demo skips hun_hu, jpn_jp and
            ' kor_kr, and versions before Fifa16 skip tur_tr.
            For locIndex = 0 To 20

                If IsDemoVersion And GameVersion = GameVersions.Fifa16 Then
                    If locIndex = Localizations.hun_hu Or locIndex = Localizations.jpn_jp Or locIndex = Localizations.kor_kr Then
                        Continue For
                    End If
                End If

                If GameVersion < GameVersions.Fifa16 Then
                    If locIndex = Localizations.tur_tr Then
                        Continue For
                    End If
                End If

                myLocalization = CType(locIndex, Localizations)

                ' Archive names are built with forward slashes from the enum name. For ita_it they
                ' are data/loc/ita_it.db, data/loc/ita_it-meta.xml, data/loc/ita_it_upd.db and
                ' data/loc/ita_it_upd-meta.xml.
                DBfilename = localizedRootdir & myLocalization.ToString & ".db"
                XMLfilename = localizedRootdir & myLocalization.ToString & "-meta.xml"
                updDBfilename = localizedRootdir & myLocalization.ToString & "_upd.db"
                updXMLfilename = localizedRootdir & myLocalization.ToString & "_upd-meta.xml"

                ' A name that an archive does not hold gives Nothing and is simply skipped, with
                ' no effect on the result.
                DBfile = locale_bigfile.GetArchivedFile(DBfilename, True)

                If Not IsNothing(DBfile) Then
                    ' Export, then Delete, then Save: an entry is removed only after it has been
                    ' written out, and the archive is saved after each single deletion rather than
                    ' once at the end.
                    If DBfile.Export(myExportPath) Then
                        If locale_bigfile.Delete(DBfilename) Then
                            locale_bigfile.Save()
                        End If
                    End If
                End If

                XMLfile = locale_bigfile.GetArchivedFile(XMLfilename, True)

                If Not IsNothing(XMLfile) Then
                    If XMLfile.Export(myExportPath) Then
                        If locale_bigfile.Delete(XMLfilename) Then
                            locale_bigfile.Save()
                        End If
                    End If
                End If

                If Not IsNothing(patch_bigfile) Then
                    ' The same export and delete steps then run for the same names in the patch
                    ' archive, after locale.big. When both archives hold a name, the patch entry
                    ' is exported second.
                    DBfile = patch_bigfile.GetArchivedFile(DBfilename, True)
                    If Not IsNothing(DBfile) Then
                        If DBfile.Export(myExportPath) Then
                            If patch_bigfile.Delete(DBfilename) Then
                                patch_bigfile.Save()
                                ' Only removals from the patch archive set needToSaveTable, and
                                ' that flag later triggers a rebuild of the patch archive's index;
                                ' removals from locale.big never do.
                                needToSaveTable = True
                            End If
                        End If
                    End If

                    XMLfile = patch_bigfile.GetArchivedFile(XMLfilename, True)
                    If Not IsNothing(XMLfile) Then
                        If XMLfile.Export(myExportPath) Then
                            If patch_bigfile.Delete(XMLfilename) Then
                                patch_bigfile.Save()
                                needToSaveTable = True
                            End If
                        End If
                    End If
                End If

                ' The _upd database and its metadata are taken only for Fifa15, and only from
                ' locale.big.
                If GameVersion = GameVersions.Fifa15 Then

                    updDBfile = locale_bigfile.GetArchivedFile(updDBfilename, True)

                    If Not IsNothing(updDBfile) Then
                        If updDBfile.Export(myExportPath) Then
                            If locale_bigfile.Delete(updDBfilename) Then
                                locale_bigfile.Save()
                            End If
                        End If
                    End If

                    updXMLfile = locale_bigfile.GetArchivedFile(updXMLfilename, True)

                    If Not IsNothing(updXMLfile) Then
                        If updXMLfile.Export(myExportPath) Then
                            If locale_bigfile.Delete(updXMLfilename) Then
                                locale_bigfile.Save()
                            End If
                        End If
                    End If
                End If

            Next

            ' A single index rebuild after the whole loop covers every deletion made in the patch
            ' archive during the run.
            If needToSaveTable Then
                RegenerateIndexFile(patch_bigfile, RegenerationModes.TakeCareOfExternalFiles)
            End If

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Gets the archived file in the installed instance of FIFA filelist.
    ''' </summary>
    ''' <param name="filename">The filename of the archived file.</param>
    ''' <returns>The archived file in the installed instance of FIFA filelist.</returns>
    Public Function GetFifaFile(ByVal filename As String) As FifaFile

        ' Returns the first entry with the given archive name, scanning FifaBigFiles in order. The
        ' result is Nothing when no archive holds the name or when a lookup throws. The name must
        ' already be in archive form, such as the form GetFifaName produces.
        Dim myFifaFile As FifaFile

        Try
            For Each myBigFile As FifaBigFile In FifaBigFiles
                myFifaFile = myBigFile.GetArchivedFile(filename, True)
                If Not IsNothing(myFifaFile) Then
                    Return myFifaFile
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Gets the archived files in the installed instance of FIFA filelist.
    ''' </summary>
    ''' <param name="filename">The filename of the archived files.</param>
    ''' <returns>The archived files in the installed instance of FIFA filelist.</returns>
    Public Function GetFifaFiles(ByVal filename As String, ByVal myfifafilelist As List(Of i68FifaFile)) As List(Of i68FifaFile)

        ' Turns a path on disk into its archive name with GetFifaName, then appends one
        ' i68FifaFile for each archive that holds that name, so a name present in two archives
        ' yields two entries. The list passed in is the one that is filled and returned, which
        ' lets LaunchFifa chain two calls. On an exception the result is Nothing instead of the
        ' partly filled list.
        Dim myFifaFile As FifaFile

        Try

            Dim myRelativeFifaName As String = GetFifaName(filename)

            For Each myBigFile As FifaBigFile In FifaBigFiles
                myFifaFile = myBigFile.GetArchivedFile(myRelativeFifaName, True)
                If Not IsNothing(myFifaFile) Then
                    Dim myfifafile0 As New i68FifaFile()
                    ' Each entry keeps the disk path as SourceFullName, and LaunchFifa checks that
                    ' path for existence before it touches the index.
                    myfifafile0.SourceFullName = filename
                    myfifafile0.BigFile = myBigFile
                    myfifafile0.RelativeFifaName = myRelativeFifaName
                    myfifafilelist.Add(myfifafile0)
                    myFifaFile = Nothing
                End If
            Next

            Return myfifafilelist

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Gets the name of the archived file with the specified full filename.
    ''' </summary>
    ''' <param name="fullfilename">The full filename.</param>
    ''' <returns>The archived filename of the corresponding file.</returns>
    Public Function GetFifaName(ByVal fullfilename As String) As String

        ' Converts a path on disk to archive form: from the data folder on, with forward slashes.
        ' For Fifa15 and Fifa16 it cuts at the first occurrence of data, so D:\G\data\db\x.db
        ' gives data/db/x.db. Other versions cut at Game\data and skip the five characters of
        ' Game\, so D:\G\Game\data\db\x.db gives the same data/db/x.db. When data is absent in the
        ' first case, InStr gives 0, Mid rejects that start, and the catch returns Nothing.
        Try
            Dim myIndex As Integer
            Dim myFileName As String

            Select Case GameVersion
                Case GameVersions.Fifa15, GameVersions.Fifa16

                    myIndex = InStr(fullfilename, "data", CompareMethod.Binary)
                    myFileName = ReplaceBackSlashesWithSlashes(Mid(fullfilename, myIndex))
                Case Else
                    myIndex = InStr(fullfilename, "Game\data", CompareMethod.Binary)
                    myFileName = ReplaceBackSlashesWithSlashes(Mid(fullfilename, myIndex + 5))

            End Select

            Return myFileName
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Gets the game path.
    ''' </summary>
    ''' <param name="GameVersionFor">The game version to search.</param>
    ''' <param name="IsGameVersionFree">True if the search of the game is unchained form the game version, False if the search is constained to the game version.</param>
    ''' <param name="FindAlsoDemoPath">True if the search of the game includes the demo version of the game.</param>
    ''' <returns>True if the search has been successful or False otherwise.</returns>
    Public Function GetGamePath(ByVal GameVersionFor As GameVersions, ByVal IsGameVersionFree As Boolean, ByVal FindAlsoDemoPath As Boolean) As Integer

        ' Looks for an install from GameVersionFor down to Fifa12, one version at a time; when
        ' IsGameVersionFree is False, every version other than the requested one is skipped. For
        ' each version it tries the registry install folder, then the folder list in
        ' SearchGamePath, then the demo key if FindAlsoDemoPath is set. A free search from Fifa16
        ' tries 16, 15, 14, 13 and 12; a version below Fifa12 runs no iteration and gives False.
        Dim GameRegistryKeyName As String = Nothing

        For i As Integer = CType(GameVersionFor, Integer) To GameVersions.Fifa12 Step -1
            If (IsGameVersionFree = False) And (i <> CType(GameVersionFor, Integer)) Then
                Continue For
            End If

            ' The registry key is built from the version number and read under the value name
            ' Install Dir; only a value that is not Nothing is used.
            GameRegistryKeyName = "SOFTWARE\EA SPORTS\FIFA " & i.ToString

            If Not ReadRegistryKeyValue(GameRegistryKeyName, "Install Dir") Is Nothing Then
                ' GameVersion and GamePath are written as soon as a value is read, and stay
                ' written even when the search goes on past this step.
                GameVersion = CType(i, GameVersions)
                GamePath = ReadRegistryKeyValue(GameRegistryKeyName, "Install Dir")
                ' A trailing backslash is removed so that appended segments do not double it; the
                ' demo branch trims the same way.
                If GamePath.EndsWith("\") Then
                    GamePath = GamePath.Substring(0, GamePath.Length - 1)
                End If

                ' An install folder whose path contains demo is not accepted here. The loop goes
                ' on to the folder search and, if allowed, to the demo key, with GamePath still
                ' holding that folder.
                If InStr(GamePath, "demo") = 0 Then
                    Return True
                End If
            End If

            ' The folder search runs for this version whether or not a registry value was found.
            If (SearchGamePath(CType(i, GameVersions), IsGameVersionFree)) Then
                Return True
            End If

            If FindAlsoDemoPath Then
                ' The demo key is the version key followed by a space and demo; a hit there also
                ' sets IsDemoVersion.
                GameRegistryKeyName = "SOFTWARE\EA SPORTS\FIFA " & i.ToString & " demo"
                If Not ReadRegistryKeyValue(GameRegistryKeyName, "Install Dir") Is Nothing Then
                    GameVersion = CType(i, GameVersions)
                    IsDemoVersion = True
                    GamePath = ReadRegistryKeyValue(GameRegistryKeyName, "Install Dir")
                    If GamePath.EndsWith("\") Then
                        GamePath = GamePath.Substring(0, GamePath.Length - 1)
                    End If

                    Return True
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Reads a table file on disk into the matching table of the open main or local working copy,
    ''' chosen by the flag that DetectDataFile set. The table name is the file name without its
    ''' extension, so players.txt goes into the table players. The matching database must be open
    ''' first, and the steps before the Try pass any exception on to the caller.
    ''' </summary>
    Public Function ImportTableFile(ByVal myFile As i68FifaFile) As Boolean

        Dim currentTable As New Table
        Dim currentTableIndex As Integer

        If myFile.IsMainDBTableFile Then

            currentTable = MainDatabase.GetTable(System.IO.Path.GetFileNameWithoutExtension(myFile.SourceFullName))
            currentTableIndex = MainDatabase.GetTableIndex(System.IO.Path.GetFileNameWithoutExtension(myFile.SourceFullName))

        ElseIf myFile.IsLocalDBTableFile Then

            currentTable = LocalDatabase.GetTable(System.IO.Path.GetFileNameWithoutExtension(myFile.SourceFullName))
            currentTableIndex = LocalDatabase.GetTableIndex(System.IO.Path.GetFileNameWithoutExtension(myFile.SourceFullName))

        Else
            Return False
        End If

        Dim myFifaTable As New i68FifaTable
        ' The table is turned into a DataTable, Import fills it from the file, and the result is
        ' converted back into the table at the same index. Only the working copy in WorksPath
        ' changes until SaveDatabases runs.
        myFifaTable.DataTable = currentTable.ConvertToDataTable

        Try

            ' A False from Import leaves the database as it was, since the converted DataTable is
            ' then discarded.
            If myFifaTable.Import(myFile.SourceFullName) Then

                If myFile.IsMainDBTableFile Then
                    MainDatabase.Table(currentTableIndex).ConvertFromDataTable(myFifaTable.DataTable)
                    IsMainDBChanged = True
                Else
                    LocalDatabase.Table(currentTableIndex).ConvertFromDataTable(myFifaTable.DataTable)
                    IsLocalDBChanged = True
                End If

            Else
                Return False
            End If

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Initializes the imported fifa *.big files.
    ''' </summary>
    ''' <returns>True if fifa files has been succesfully initialized, False otherwise.</returns>
    Public Function InitializeFifaEnvironment() As Boolean

        Dim myFiles() As IO.FileInfo

        Try

            Select Case GameVersion
                Case GameVersions.Fifa15
                    myFiles = SearchFiles(GamePath, "*.big", IO.SearchOption.TopDirectoryOnly)
                    myFiles = myFiles.Union(SearchFiles(GamePath & "\data\ui\imgAssets\heads", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
                    myFiles = myFiles.Union(SearchFiles(GamePath & "\data\ui\imgAssets\heads_patch", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
                    myFiles = myFiles.Union(SearchFiles(GamePath & "\data\ui\imgAssets\youthheads", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
                Case GameVersions.Fifa16
                    myFiles = SearchFiles(GamePath, "*.big", IO.SearchOption.TopDirectoryOnly)
                    myFiles = myFiles.Union(SearchFiles(GamePath & "\data\ui\imgAssets\heads", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
                    If Directory.Exists(GamePath & "\data\ui\imgAssets\heads_patch") Then
                        myFiles = myFiles.Union(SearchFiles(GamePath & "\data\ui\imgAssets\heads_patch", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
                    End If

                Case Else
                    myFiles = SearchFiles(GamePath & "\Game", "*.big", IO.SearchOption.TopDirectoryOnly)
                    myFiles = myFiles.Union(SearchFiles(GamePath & "\Game\data\ui\imgAssets\heads", "*.big", _
                                                        IO.SearchOption.TopDirectoryOnly)).ToArray()
            End Select


            ' The list is cleared before it is refilled, so an exception while opening an archive
            ' leaves it holding only the archives opened so far, and the method returns False.
            FifaBigFiles.Clear()

            For Each myfile As IO.FileInfo In myFiles

                Dim myFilename As String = myfile.FullName
                Dim myBigfile As New FifaBigFile(myFilename)

                FifaBigFiles.Add(myBigfile)

            Next

            ' An install in which no archives are found counts as a failure.
            If FifaBigFiles.Count > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Launches FIFA.
    ''' </summary>
    ''' <returns>True if FIFA has been succesfully launched, False otherwise.</returns>
    Public Function LaunchFifa(ByVal PlayMode As PlayModes)

        ' Adjusts the index entries for the main database and its metadata, then starts the game
        ' executable. The PlayMode used here is the parameter, which hides the module field of the
        ' same name. Online restores each entry's reference and offline removes it. Entries whose
        ' disk file is missing are left alone, and a failed restore or removal is only logged
        ' before the launch goes on.
        Try

            'First of all we must handle the references of the files extracted from patch_x_data and data_x_dlc

            If PlayMode = PlayModes.Online Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    ' GameVersion is concatenated as its number, so for GameVersions.Fifa16 the
                    ' log reads Fifa16.
                    Logger.WriteLine("Avvio di Fifa" & GameVersion & " in modalità online...")
                Else
                    Logger.WriteLine("Launching Fifa" & GameVersion & " in online mode...")
                End If
            Else
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    Logger.WriteLine("Avvio di Fifa" & GameVersion & " in modalità offline...")
                Else
                    Logger.WriteLine("Launching Fifa" & GameVersion & " in offline mode...")
                End If
            End If

            ' Both calls append to the same list, so each archive holding the database name or the
            ' XML name contributes one entry.
            Dim myFifaFileList As New List(Of i68FifaFile)
            myFifaFileList = GetFifaFiles(MainDatabaseFileName, myFifaFileList)
            myFifaFileList = GetFifaFiles(MainDatabaseXmlFileName, myFifaFileList)
            For Each myFifaFile As i68FifaFile In myFifaFileList

                ' Entries whose SourceFullName does not exist on disk are skipped without a log
                ' line.
                If System.IO.File.Exists(myFifaFile.SourceFullName) Then
                    If PlayMode = PlayModes.Online Then
                        If RestoreFileReference(myFifaFile) Then
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("Ripristinata referenza per " & myFifaFile.RelativeFifaName)
                            Else
                                Logger.WriteLine("Restored reference for " & myFifaFile.RelativeFifaName)
                            End If
                        Else
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("Errore nel ripristino della referenza per " & myFifaFile.RelativeFifaName)
                            Else
                                Logger.WriteLine("Error restoring reference for " & myFifaFile.RelativeFifaName)
                            End If
                        End If
                    Else
                        If RemoveFileReference(myFifaFile) Then
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("Eliminata referenza per " & myFifaFile.RelativeFifaName)
                            Else
                                Logger.WriteLine("Removed reference for " & myFifaFile.RelativeFifaName)
                            End If
                        Else
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                Logger.WriteLine("Errore nell'eliminazione della referenza per " & myFifaFile.RelativeFifaName)
                            Else
                                Logger.WriteLine("Error removing reference for " & myFifaFile.RelativeFifaName)
                            End If
                        End If
                    End If
                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            ' An exception while adjusting references ends the method with False before the game
            ' is started.
            Return False
        End Try

        Dim myFifaPath As String = ""
        ' Fifa15 and Fifa16 use GamePath\FifaNN.exe, or FifaNN_demo.exe for a demo; other versions
        ' use GamePath\Game\FifaNN.exe, where NN is the enum value. Fifa14, for example, gives
        ' GamePath\Game\Fifa14.exe.
        Select Case GameVersion
            Case GameVersions.Fifa15, GameVersions.Fifa16
                If Not IsDemoVersion Then
                    myFifaPath = GamePath & "\Fifa" & GameVersion & ".exe"
                Else
                    myFifaPath = GamePath & "\Fifa" & GameVersion & "_demo.exe"
                End If
            Case Else
                myFifaPath = GamePath & "\Game\Fifa" & GameVersion & ".exe"
        End Select

        If Not IsNothing(myFifaPath) Then
            StartWindowsProcess(myFifaPath)
            ' A separator line is written after the process is started, closing this launch's
            ' entries in the log.
            Logger.WriteSeparator()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Opens the main and local databases of FIFA.
    ''' </summary>
    ''' <returns>True if the databases are actually correctly opened, False otherwise.</returns>
    Public Function OpenDatabases() As Boolean

        ' Copies both databases and their XML descriptions into WorksPath and opens DbFile objects
        ' on the copies, so the game's own files stay untouched until SaveDatabases. Any exception
        ' returns False without raising FifaDatabasesOpened, and a main database opened before the
        ' failure stays assigned.
        Try

            ' The copies overwrite existing files, which discards any unsaved edits in an earlier
            ' working copy.
            My.Computer.FileSystem.CopyFile(MainDatabaseFileName, WorksPath + "\maindatabase.db", True)
            My.Computer.FileSystem.CopyFile(MainDatabaseXmlFileName, WorksPath + "\maindatabase.xml", True)
            My.Computer.FileSystem.CopyFile(LocalDatabaseFileName, WorksPath + "\localdatabase.db", True)
            My.Computer.FileSystem.CopyFile(LocalDatabaseXmlFileName, WorksPath + "\localdatabase.xml", True)

            ' The DbFile is built on the copies in WorksPath, never on MainDatabaseFileName
            ' itself.
            MainDatabase = New DbFile((WorksPath + "\maindatabase.db"), (WorksPath + "\maindatabase.xml"))
            If Not MainDatabase Is Nothing Then
                IsMainDBOpened = True
            End If

            LocalDatabase = New DbFile((WorksPath + "\localdatabase.db"), (WorksPath + "\localdatabase.xml"))
            If Not LocalDatabase Is Nothing Then
                IsLocalDBOpened = True
            End If

        Catch ex As Exception
            Return False
        End Try

        RaiseEvent FifaDatabasesOpened()

        Return True


    End Function

    ''' <summary>
    ''' Regenerates the index file of the select FifaBigFile.
    ''' </summary>
    ''' <param name="mybigfile">The FifaBigFile whose BH file must be regenerated.</param>
    ''' <returns>True if the BH file has been correctly generated, False otherwise.</returns>
    Public Function RegenerateIndexFile(ByVal mybigfile As FifaBigFile, ByVal regmode As RegenerationModes) As Boolean

        ' Builds an i68BHManager for the archive and asks it to regenerate in the given mode.
        ' False when Regenerate reports failure or throws.
        Try
            Dim myBHFile As New i68BHManager(mybigfile)
            If myBHFile.Regenerate(regmode) Then
                Return True ' The regeneration is successful
            End If
        Catch ex As Exception
            Return False ' The regeneration is not successful
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Removes the selected FifaFile from the reference table (BH file).
    ''' </summary>
    ''' <param name="myfile">The file to be removed from the reference table.</param>
    ''' <returns>True if the file has been correctly reset, False otherwise.</returns>
    Public Function RemoveFileReference(ByVal myfile As i68FifaFile) As Boolean

        ' Reads the archive's index file, finds the reference whose hash matches the file's
        ' archive name, hides it, and saves the index. A failure at any step returns False, and
        ' the index is written only when every earlier step succeeded. LaunchFifa calls this for
        ' offline launches and RestoreFileReference for online ones.
        Try

            Dim myBHFile As New i68BHManager(myfile.BigFile)
            If myBHFile.ReadFile() Then
                ' The hash is computed from RelativeFifaName as stored, in backslash form.
                Dim hash As ULong = myBHFile.GetHash(myfile.RelativeFifaName)
                ' GetReferenceIndex leaves the position it found in CurrentReference, and the next
                ' line reads that position.
                If myBHFile.GetReferenceIndex(hash) Then
                    myBHFile.ReferencesList.Item(myBHFile.CurrentReference).Hide()
                Else
                    Return False
                End If
            Else
                Return False
            End If

            If Not myBHFile.SaveFile() Then Return False

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    '''  Restores the reference for the selected FifaFile in the reference table (BH file).
    ''' </summary>
    ''' <param name="myfile">The file to be restored in the reference table.</param>
    ''' <returns>True if the file has been correctly restored, False otherwise.</returns>
    Public Function RestoreFileReference(ByVal myfile As i68FifaFile) As Boolean

        Try

            ' Counterpart of RemoveFileReference. The reference is found by the name in slash
            ' form, its hash is recomputed from RelativeFifaName, Restore puts the name back, and
            ' the index is saved. Any failed step returns False before the save.
            Dim myBHFile As New i68BHManager(myfile.BigFile)
            If myBHFile.ReadFile() Then
                If myBHFile.GetReferenceIndex(ReplaceBackSlashesWithSlashes(myfile.RelativeFifaName)) Then
                    myBHFile.ReferencesList.Item(myBHFile.CurrentReference).Hash = myBHFile.GetHash(myfile.RelativeFifaName)
                    myBHFile.ReferencesList.Item(myBHFile.CurrentReference).Restore(myfile.RelativeFifaName)
                Else
                    Return False
                End If
            Else
                Return False
            End If

            If Not myBHFile.SaveFile() Then Return False

        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Saves each working copy, copies it and its XML back over the original paths, and clears the
    ''' changed flag, main database first. An exception in the main part returns False before the
    ''' local database is touched. FifaDatabasesUpdated is raised only when both parts finish.
    ''' </summary>
    Public Function SaveDatabases()

        Try

            If Not MainDatabase Is Nothing Then
                ' SaveDb writes the working copy in WorksPath first; only after that is it copied
                ' over the game's main database and XML.
                MainDatabase.SaveDb()
            End If
            My.Computer.FileSystem.CopyFile(WorksPath + "\maindatabase.db", MainDatabaseFileName, True)
            My.Computer.FileSystem.CopyFile(WorksPath + "\maindatabase.xml", MainDatabaseXmlFileName, True)
            IsMainDBChanged = False

        Catch ex As Exception

            Return False

        End Try


        Try

            If Not LocalDatabase Is Nothing Then
                LocalDatabase.SaveDb()
            End If
            ' The local part uses the same save-then-copy order, so the original local files are
            ' replaced only after SaveDb has written the working copy.
            My.Computer.FileSystem.CopyFile(WorksPath + "\localdatabase.db", LocalDatabaseFileName, True)
            My.Computer.FileSystem.CopyFile(WorksPath + "\localdatabase.xml", LocalDatabaseXmlFileName, True)
            IsLocalDBChanged = False

        Catch ex As Exception

            Return False

        End Try

        RaiseEvent FifaDatabasesUpdated()

        Return True

    End Function

    ''' <summary>
    ''' Searches the game folder path.
    ''' </summary>
    ''' <param name="GameVersionFor">The game version to search.</param>
    ''' <param name="IsGameVersionFree">True if the search of the game is unchained form the game version, False if the search is constained to the game version.</param>
    ''' <returns>True if the search has been successful or False otherwise.</returns>
    Public Function SearchGamePath(ByVal GameVersionFor As GameVersions, ByVal IsGameVersionFree As Boolean)

        ' The folder filter joins fifa, a space and the version number, for example fifa 16 for
        ' GameVersions.Fifa16. Fixed roots on C: and D: (English and Italian program folder names
        ' plus plain Fifa, Games and Giochi folders), then on E: and F:, are passed to
        ' SearchFolder in a fixed order, and the first root that reports success wins. GamePath
        ' then takes GamePathFilter as it stands after that call, and GameVersion takes the
        ' requested version. An exception from any root ends the search with False.
        Dim GamePathFilter As String = "fifa " & CStr(GameVersionFor)
        Dim GamePathResult As String = ""

        Try

            If SearchFolder("C:\Program Files (x86)\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Program Files\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Program Files (x86)\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Program Files\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Program Files (x86)\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Program Files\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi (x86)\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi (x86)\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi (x86)\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Programmi\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("C:\Giochi\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files (x86)\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files (x86)\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files (x86)\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Program Files\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi (x86)\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi\Origin Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi (x86)\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi\EA Sports\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi (x86)\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Programmi\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Fifa\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Games\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("D:\Giochi\", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("E:\Fifa", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("E:\Games", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("E:\Giochi", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("F:\Fifa", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("F:\Games", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

            If SearchFolder("F:\Giochi", GamePathFilter) Then
                GamePath = GamePathFilter
                GameVersion = GameVersionFor
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Extracts the specified filename to the provided path.
    ''' </summary>
    ''' <param name="filename">The filename of the file to be extracted.</param>
    ''' <param name="path">The folder to which the file is extracted.</param>
    ''' <returns>True if the file is succesfully extracted, False otherwise.</returns>
    Public Function ExtractFile(ByVal filename As String, ByVal path As String) As Boolean
        ' Turns a disk path into its archive name, takes the entry from the first archive that
        ' holds it, and exports it into the given folder without changing the archive. When no
        ' archive holds the name, Export is called on Nothing and the catch turns that into False.
        Try
            Dim myFifaFile As FifaFile
            Dim myRelativeFifaName As String = GetFifaName(filename)

            myFifaFile = GetFifaFile(myRelativeFifaName)
            If myFifaFile.Export(path) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports one entry of locale.big into the given folder, then removes it from the archive and
    ''' saves locale.big. Returns True only when the entry exists, the export succeeds and the
    ''' deletion succeeds.
    ''' </summary>
    Public Function ExtractLocalFile(ByVal filename As String, ByVal path As String) As Boolean
        Try
            Dim myFifaFile As FifaFile
            ' GetFifaName gives the archive name, starting with "data/", for each game version.
            ' As in ExtractAllLocalDBFiles, locale.big lies under GamePath\Game except for Fifa15
            ' and Fifa16.
            Dim myFileName As String = GetFifaName(filename)

            Console.WriteLine(myFileName)
            Dim localized_bigfilename As String = GamePath & If(GameVersion = GameVersions.Fifa15 Or GameVersion = GameVersions.Fifa16, "", "\Game") & "\data\loc\locale.big"
            Dim locale_bigbackup As String = System.IO.Path.ChangeExtension(localized_bigfilename, ".bak")
            ' As in ExtractAllLocalDBFiles, the .bak copy is made once and never replaced by later
            ' calls.
            If System.IO.File.Exists(localized_bigfilename) And Not System.IO.File.Exists(locale_bigbackup) Then
                System.IO.File.Copy(localized_bigfilename, System.IO.Path.ChangeExtension(localized_bigfilename, ".bak"), True)
            End If


            Dim locale_bigfile As New FifaBigFile(localized_bigfilename)
            ' The lookup goes straight to locale.big rather than through FifaBigFiles, so it needs
            ' GamePath and GameVersion but not InitializeFifaEnvironment.
            myFifaFile = locale_bigfile.GetArchivedFile(myFileName, True)
            If Not IsNothing(myFifaFile) Then
                If myFifaFile.Export(path) Then
                    ' The entry is deleted only after a successful export, so a failed export
                    ' leaves locale.big as it was.
                    If locale_bigfile.Delete(myFileName) Then
                        locale_bigfile.Save()
                        Return True
                    End If
                End If
            End If

            Return False

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens the main database of the imported fifa instance.
    ''' </summary>
    ''' <returns>A dataset containing the included database tables.</returns>
    Public Function OpenDatabase(ByVal DatabaseFileName As String, ByVal DatabaseXmlFileName As String) As DataSet

        ' Opens the given database files in place, with no copy to WorksPath, and returns their
        ' tables as a DataSet; module state is not touched. AcceptChanges marks every row as
        ' unchanged, so a later GetChanges on the DataSet reports only edits made after opening.
        ' Returns Nothing on any failure.
        Dim MyDataSet As DataSet

        Try

            Dim myFifaDatabase As New DbFile((DatabaseFileName), (DatabaseXmlFileName))
            MyDataSet = myFifaDatabase.ConvertToDataSet

            If Not MyDataSet Is Nothing Then
                MyDataSet.AcceptChanges()
            Else
                Return Nothing
            End If

            Return MyDataSet

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens the local database of the imported fifa instance.
    ''' </summary>
    ''' <returns>True if the database is actually correctly opened, False otherwise.</returns>
    Public Function OpenLocalDatabase() As Boolean

        ' Local half of OpenDatabases: it copies the local database and its XML to WorksPath and
        ' opens the copy. FifaDatabasesOpened is raised after this step alone, so a handler may
        ' run while the main database is not open.
        Try
            My.Computer.FileSystem.CopyFile(LocalDatabaseFileName, WorksPath + "\localdatabase.db", True)
            My.Computer.FileSystem.CopyFile(LocalDatabaseXmlFileName, WorksPath + "\localdatabase.xml", True)
            LocalDatabase = New DbFile((WorksPath + "\localdatabase.db"), (WorksPath + "\localdatabase.xml"))
            If Not LocalDatabase Is Nothing Then
                IsLocalDBOpened = True
            End If

        Catch ex As Exception
            Return False
        End Try

        RaiseEvent FifaDatabasesOpened()

        Return IsLocalDBOpened

    End Function

    ''' <summary>
    ''' Opens the main database of the imported fifa instance.
    ''' </summary>
    ''' <returns>True if the database is actually correctly opened, False otherwise.</returns>
    Public Function OpenMainDatabase() As Boolean

        ' Main half of OpenDatabases, with the same copy to WorksPath, the same event and the same
        ' False on an exception.
        Try

            My.Computer.FileSystem.CopyFile(MainDatabaseFileName, WorksPath + "\maindatabase.db", True)
            My.Computer.FileSystem.CopyFile(MainDatabaseXmlFileName, WorksPath + "\maindatabase.xml", True)
            MainDatabase = New DbFile((WorksPath + "\maindatabase.db"), (WorksPath + "\maindatabase.xml"))
            If Not MainDatabase Is Nothing Then
                IsMainDBOpened = True
            End If

        Catch ex As Exception
            Return False
        End Try

        RaiseEvent FifaDatabasesOpened()

        Return IsMainDBOpened

    End Function

    ''' <summary>
    ''' Search the specified file in the installed instance of FIFA filelist.
    ''' </summary>
    ''' <param name="filename">The name of the file to be searched.</param>
    ''' <returns>The FIFA big file containing the specified file.</returns>
    Public Function SearchFifaFile(ByVal filename As String) As FifaBigFile

        ' Same scan as GetFifaFile, but it returns the archive that holds the name instead of the
        ' entry. The first archive in FifaBigFiles order wins, and Nothing means that no archive
        ' holds the name or that a lookup threw.
        Dim myFifaFile As FifaFile

        Try
            For Each myBigFile As FifaBigFile In FifaBigFiles
                myFifaFile = myBigFile.GetArchivedFile(filename, True)
                If Not IsNothing(myFifaFile) Then
                    Return myBigFile
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try

        Return Nothing

    End Function

#End Region

End Module
