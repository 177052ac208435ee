' Decides which kind of game asset one file on disk is, using its name prefix, how many numbers
' its name holds, its extension and, for UI images, its size in bytes. When a test matches, it
' records the file's path inside the game's data tree. Every Is...File test starts by calling
' GetCommonNameInfos, so File must be set before any test runs. The tests also read shared global
' state: the game version from i68FifaManager, and the RM switch on i68FifaForm, which unlocks
' extra "specific..." and "player..." name forms. Tests only ever set IsTextureFile to True, so
' once it is set it stays set for later tests on the same instance.
Imports System
Imports System.IO
Imports FifaLibrary

Public Class i68FifaAsset

    ''' <summary>
    ''' The file being classified. Every test reads File.Name, and some read File.FullName or
    ''' File.Length, so a test called while this is Nothing throws.
    ''' </summary>
    Public Property File As FileInfo
    ''' <summary>
    ''' Written only on a successful match. It is the target folder joined to the unchanged
    ''' File.Name. Most targets start with "data\", but the referee and the two stadium .big targets
    ''' start with "ui\".
    ''' </summary>
    Public Property RelativeFifaName As String
    ''' <summary>
    ''' Replaced on every GetCommonNameInfos call with the list from i68Utilities.FindNumbers. Its
    ''' Count is the main way tests with the same prefix tell asset kinds apart.
    ''' </summary>
    Public NameNumbers As New List(Of Integer)
    ''' <summary>
    ''' File name without extension, refreshed by GetCommonNameInfos. Suffix checks such as
    ''' "textures" and "bump" use it.
    ''' </summary>
    Public NameWithoutExt As String
    ''' <summary>
    ''' Set to True by a name ending in "textures", or unconditionally by the texture-type tests,
    ''' even when their match fails. Nothing in this class sets it back to False.
    ''' </summary>
    Public Property IsTextureFile As Boolean


    ''' <summary>
    ''' Refreshes the name-derived fields from the current File. Every test depends on this so that
    ''' NameNumbers matches the file under test rather than an earlier one.
    ''' </summary>
    Private Sub GetCommonNameInfos()
        NameWithoutExt = Path.GetFileNameWithoutExtension(File.Name)
        NameNumbers.Clear()
        NameNumbers = i68Utilities.FindNumbers(NameWithoutExt)
        ' Strings.Right returns the whole string when it is shorter than 8 characters, so short
        ' names compare unequal instead of throwing. The ToLower makes the suffix match
        ' case-insensitive, so "Stadium_1_Textures" counts.
        If Strings.Right(NameWithoutExt, 8).ToLower = "textures" Then
            Me.IsTextureFile = True
        End If
    End Sub


    ''' <summary>
    ''' Matches "accessory" names with exactly two numbers. When the RM switch is on, it also
    ''' matches "genericaccessory" names with three numbers. Both kinds go to the same accessory
    ''' folder.
    ''' </summary>
    Public Function IsAccessoryFile() As Boolean
        GetCommonNameInfos()
        ' Strings.Left, like Right, returns the whole name when it is shorter than the prefix
        ' length, so a name shorter than the prefix simply fails. VB's And evaluates both
        ' operands, so the count check runs even when the prefix differs.
        If Strings.Left(File.Name, 9).ToLower = "accessory" And NameNumbers.Count = 2 Then
            RelativeFifaName = "data\sceneassets\accessory\" & File.Name
            Return True
        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 16).ToLower = "genericaccessory" And NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\accessory\" & File.Name
                Return True
            End If
        End If
        Return False

    End Function


    ''' <summary>
    ''' IsTextureFile is set before any check, so even a False result leaves the instance marked as
    ''' a texture. The .rx3 scene adboards are checked for every version. The UI .big and .dds forms
    ''' are considered only after the version gate below.
    ''' </summary>
    Public Function IsAdboardFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        ' The extension comparison uses the exact text from Path.GetExtension against lowercase
        ' ".rx3".
        If Strings.Left(File.Name, 7).ToLower = "adboard" And NameNumbers.Count = 1 And Path.GetExtension(File.Name) = ".rx3" Then
            RelativeFifaName = "data\sceneassets\adboard\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 15).ToLower = "specificadboard" And NameNumbers.Count = 4 And Path.GetExtension(File.Name) = ".rx3" Then
                RelativeFifaName = "data\sceneassets\adboard\" & File.Name
                Return True
            End If
        End If


        ' Relies on GameVersions being ordered. Versions before Fifa15 cannot reach the .big or
        ' .dds branches.
        If i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa15 Then Return False

        ' Unlike the .rx3 case, this branch does not check NameNumbers, so any .big name starting
        ' with "adboard" is accepted.
        If Strings.Left(File.Name, 7).ToLower = "adboard" And Path.GetExtension(File.Name) = ".big" Then
            RelativeFifaName = "data\ui\game\adboards\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 16).ToLower = "adsponsors512x64" And Path.GetExtension(File.Name) = ".dds" Then
            RelativeFifaName = "data\ui\imgAssets\adsponsors512x64\" & File.Name
            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' Matches "ball" with one number, or "specificball" with three numbers when RM is on. Both go
    ''' to the ball folder.
    ''' </summary>
    Public Function IsBallFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "ball" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\ball\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 12).ToLower = "specificball" And NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\ball\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Always marks the instance as a texture. When RM is on, "specificbanner" names need five
    ''' numbers.
    ''' </summary>
    Public Function IsBannerFile() As Boolean
        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 6).ToLower = "banner" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\banner\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 14).ToLower = "specificbanner" And NameNumbers.Count = 5 Then
                RelativeFifaName = "data\sceneassets\banner\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Returns before GetCommonNameInfos for versions after Fifa14, so NameNumbers and
    ''' NameWithoutExt keep the values from the last test. Plain "benchplayer" names accept three or
    ''' four numbers.
    ''' </summary>
    Public Function IsBenchPlayerFile() As Boolean

        If i68FifaManager.GameVersion > i68FifaManager.GameVersions.Fifa14 Then Return False

        GetCommonNameInfos()

        ' A "benchplayer" name with another count returns False here. It never reaches the RM
        ' branch, because that is an ElseIf of the prefix test.
        If Strings.Left(File.Name, 11).ToLower = "benchplayer" Then
            If NameNumbers.Count = 3 Or NameNumbers.Count = 4 Then
                RelativeFifaName = "data\sceneassets\benchplayer\" & File.Name
                Return True
            End If

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 19).ToLower = "specificbenchplayer" And NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\benchplayer\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' "playerskin" does not start with "skin", so it falls through to the RM branch. Both forms
    ''' need exactly one number.
    ''' </summary>
    Public Function IsBodyFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "skin" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\body\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 10).ToLower = "playerskin" And NameNumbers.Count = 1 Then
                RelativeFifaName = "data\sceneassets\body\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' The Select Case range is inclusive, so Fifa15, Fifa17 and every enum value between them
    ''' choose the "slc" folder. All other versions use "manager".
    ''' </summary>
    Public Function IsCoachFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 7).ToLower = "manager" And NameNumbers.Count = 2 Then
            Select Case i68FifaManager.GameVersion
                Case i68FifaManager.GameVersions.Fifa15 To i68FifaManager.GameVersions.Fifa17
                    RelativeFifaName = "data\sceneassets\slc\" & File.Name
                Case Else
                    RelativeFifaName = "data\sceneassets\manager\" & File.Name
            End Select
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            ' The "specificmanager" form picks its folder by the same version rule as plain
            ' "manager" names.
            If Strings.Left(File.Name, 15).ToLower = "specificmanager" And NameNumbers.Count = 3 Then
                Select Case i68FifaManager.GameVersion
                    Case i68FifaManager.GameVersions.Fifa15 To i68FifaManager.GameVersions.Fifa17
                        RelativeFifaName = "data\sceneassets\slc\" & File.Name
                    Case Else
                        RelativeFifaName = "data\sceneassets\manager\" & File.Name
                End Select
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Accepted only from Fifa14 on. It needs an "f_" prefix and a single number.
    ''' </summary>
    Public Function IsCountryFlagFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Not i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa14 Then
            If Strings.Left(File.Name, 2).ToLower = "f_" And NameNumbers.Count = 1 Then
                RelativeFifaName = "data\ui\artassets\countryflags\" & File.Name
                Return True
            End If
        End If

        Return False


    End Function


    ''' <summary>
    ''' The "nw" prefix is only two letters, so the three-number count is what separates these from
    ''' other "n..." names. It is available only from Fifa14.
    ''' </summary>
    Public Function IsCMNewsFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Not i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa14 Then
            If Strings.Left(File.Name, 2).ToLower = "nw" And NameNumbers.Count = 3 Then
                RelativeFifaName = "data\ui\imgAssets\cmnews\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Only Fifa15 and later. Needs one number after the "cmsponsors" prefix.
    ''' </summary>
    Public Function IsCMSponsorFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Not i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa15 Then
            If Strings.Left(File.Name, 10).ToLower = "cmsponsors" And NameNumbers.Count = 1 Then
                RelativeFifaName = "data\ui\imgAssets\cmsponsors\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Both branches need the "crowd" prefix and two numbers. The extension then picks the folder:
    ''' ".dat" goes to crowdplacement and ".rx3" to crowd. Any other extension returns False.
    ''' </summary>
    Public Function IsCrowdFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 5).ToLower = "crowd" And _
            NameNumbers.Count = 2 And Path.GetExtension(File.Name) = ".dat" Then
            RelativeFifaName = "data\sceneassets\crowdplacement\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 5).ToLower = "crowd" And _
            NameNumbers.Count = 2 And Path.GetExtension(File.Name) = ".rx3" Then
            RelativeFifaName = "data\sceneassets\crowd\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Only face names with exactly nine numbers match.
    ''' </summary>
    Public Function IsFaceFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "face" And NameNumbers.Count = 9 Then
            RelativeFifaName = "data\sceneassets\faces\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Recognised only while the RM switch is on. It needs four numbers and is placed under the
    ''' crest fancards folder.
    ''' </summary>
    Public Function IsFancardFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 7).ToLower = "fancard" And NameNumbers.Count = 4 Then
                RelativeFifaName = "data\ui\imgAssets\crest\fancards\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Targets the same sceneassets flag folder as IsScarfFile.
    ''' </summary>
    Public Function IsFlagFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 4).ToLower = "flag" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\flag\" & File.Name
            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' A "font" prefix with one number, or a "specificfont" prefix with four numbers under RM, both
    ''' go to jerseyfonts.
    ''' </summary>
    Public Function IsFontFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "font" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\jerseyfonts\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 12).ToLower = "specificfont" And NameNumbers.Count = 4 Then
                RelativeFifaName = "data\sceneassets\jerseyfonts\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Plain "gkglove" names need one number. Under RM, "playergkglove" names go to a separate
    ''' playergkglove folder.
    ''' </summary>
    Public Function IsGkGloveFile() As Boolean
        GetCommonNameInfos()

        If Strings.Left(File.Name, 7).ToLower = "gkglove" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\gkglove\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 13).ToLower = "playergkglove" Then
                ' And binds tighter than Or, so this reads as (two numbers and Fifa14 or earlier)
                ' or (four numbers and later than Fifa14). For example, a name with four numbers
                ' under Fifa14 fails.
                If NameNumbers.Count = 2 And i68FifaManager.GameVersion <= i68FifaManager.GameVersions.Fifa14 Or _
                NameNumbers.Count = 4 And i68FifaManager.GameVersion > i68FifaManager.GameVersions.Fifa14 Then
                    RelativeFifaName = "data\sceneassets\playergkglove\" & File.Name
                    Return True
                End If
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Glare files with two numbers are placed in the shared fx folder.
    ''' </summary>
    Public Function IsGlaresFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 6).ToLower = "glares" Then
            If NameNumbers.Count = 2 Then
                RelativeFifaName = "data\sceneassets\fx\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' IsLodFile is only ever set to True, never cleared, so the caller must pass it in as False.
    ''' </summary>
    Public Function IsHairsFile(ByRef IsLodFile As Boolean) As Boolean

        GetCommonNameInfos()

        ' Checked before the plain "hair" test because "hairlod" names also start with "hair".
        ' Reversing the order would send three-number LOD files to the hair folder with IsLodFile
        ' left False.
        If Strings.Left(File.Name, 7).ToLower = "hairlod" Then
            If NameNumbers.Count = 3 Then
                IsLodFile = True
                RelativeFifaName = "data\sceneassets\hairlod\" & File.Name
                Return True
            End If
        End If

        If Strings.Left(File.Name, 4).ToLower = "hair" Then
            If NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\hair\" & File.Name
                Return True
            ElseIf NameNumbers.Count = 2 And Me.IsTextureFile = True Then
                RelativeFifaName = "data\sceneassets\hair\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' IsBumpFile is only set to True on the bump branch, so the caller must initialise it.
    ''' </summary>
    Public Function IsHeadFile(ByRef IsBumpFile As Boolean) As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "eyes" And NameNumbers.Count = 2 Then
            RelativeFifaName = "data\sceneassets\heads\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 4).ToLower = "head" And NameNumbers.Count = 2 Then
            RelativeFifaName = "data\sceneassets\heads\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 4).ToLower = "head" And Strings.Right(NameWithoutExt, 4).ToLower = "bump" And NameNumbers.Count = 1 Then
            IsBumpFile = True
            RelativeFifaName = "data\sceneassets\heads\" & File.Name
            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' The "kit" prefix also matches "kitnumbers" names. Here the three-number count, against two
    ''' or four for kit numbers, is what keeps them apart.
    ''' </summary>
    Public Function IsKitFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 3).ToLower = "kit" Then
            If NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\kit\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Plain kit numbers need two numbers, while the RM "specifickitnumbers" form needs four. Both
    ''' go to the kitnumbers folder.
    ''' </summary>
    Public Function IsKitNumbersFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 10).ToLower = "kitnumbers" And NameNumbers.Count = 2 Then
            RelativeFifaName = "data\sceneassets\kitnumbers\" & File.Name
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 18).ToLower = "specifickitnumbers" And NameNumbers.Count = 4 Then
                RelativeFifaName = "data\sceneassets\kitnumbers\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Names starting with "l" are league and crest images; names starting with "t" are trophy
    ''' images. The folder is chosen by substrings anywhere in File.FullName, including directory
    ''' names, and confirmed by byte-length windows. LogoType receives a readable label on a match.
    ''' </summary>
    Public Function IsLogoFile(ByRef LogoType As String) As Boolean
        Dim FileLength As Long

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 1).ToLower = "l" And NameNumbers.Count = 1 Then

            ' InStr returns the 1-based position or 0, so "> 0" and "<> 0" both mean "present".
            ' The "_sm" and "_tiny" blocks come before the generic "league" and "crest" blocks, so
            ' their own folders win.
            If InStr(File.FullName, "_sm") > 0 Then
                FileLength = File.Length
                If (FileLength >= 65664 And FileLength <= 65672) _
                OrElse (FileLength >= 87424 And FileLength <= 87536) Then
                    ' "dark" is tested before "light", so a path containing both is filed as dark.
                    ' A path with neither goes to the base folder.
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_sm\dark\" & File.Name
                        LogoType = "league logo SM dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_sm\light\" & File.Name
                        LogoType = "league logo SM light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_sm\" & File.Name
                        LogoType = "league logo 'sm'"
                    End If
                    Return True
                End If
            End If

            If InStr(File.FullName, "_tiny") > 0 Then
                FileLength = File.Length
                If (FileLength >= 22024 And FileLength <= 22032) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_tiny\dark\" & File.Name
                        LogoType = "league logo 'tiny' dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_tiny\light\" & File.Name
                        LogoType = "league logo 'tiny' light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\leaguelogos_tiny\" & File.Name
                        LogoType = "league logo 'tiny'"
                    End If
                    Return True
                End If
            End If

            ' Every path with "league512" also contains "league", so this block runs first for
            ' those too. A league512 file of 65664–65672 bytes is filed here as "league logo".
            ' Only the 349312–349320 window reaches the league512 block.
            If InStr(File.FullName, "league") > 0 Then
                FileLength = File.Length
                If (FileLength >= 65664 And FileLength <= 65672) _
                OrElse (FileLength >= 87424 And FileLength <= 87536) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\league\dark\" & File.Name
                        LogoType = "league logo dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\league\light\" & File.Name
                        LogoType = "league logo light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\league\" & File.Name
                        LogoType = "league logo"
                    End If
                    Return True
                End If
            End If

            If InStr(File.FullName, "league512") > 0 Then
                FileLength = File.Length
                If (FileLength >= 65664 And FileLength <= 65672) OrElse (FileLength >= 349312 And FileLength <= 349320) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\league\dark\" & File.Name
                        LogoType = "league logo 512x128 dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\league\light\" & File.Name
                        LogoType = "league logo 512x128 light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\league\" & File.Name
                        LogoType = "league logo 512x128"
                    End If
                    Return True
                End If
            End If

            ' The sized crest blocks are tried before the plain "crest" block below. A crest50x50
            ' path whose length falls outside both of its windows can still match the generic
            ' crest block, for example at 65668 bytes, and be labelled "team logo".
            If InStr(File.FullName, "crest50x50") > 0 Then
                FileLength = File.Length
                If (FileLength >= 4224 And FileLength <= 4232) OrElse (FileLength >= 5616 And FileLength <= 5624) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest50x50\dark\" & File.Name
                        LogoType = "team logo 50x50 dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest50x50\light\" & File.Name
                        LogoType = "team logo 50x50 light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\crest50x50\" & File.Name
                        LogoType = "team logo 50x50"
                    End If
                    Return True
                End If
            End If

            If InStr(File.FullName, "crest32x32") > 0 Then
                FileLength = File.Length
                ' Lengths of 4224–4232 bytes are accepted by both the 50x50 and 32x32 blocks.
                ' Which folder applies depends only on which size text appears in the path.
                If (FileLength >= 1152 And FileLength <= 1520) OrElse (FileLength >= 4224 And FileLength <= 4232) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest32x32\dark\" & File.Name
                        LogoType = "team logo 32x32 dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest32x32\light\" & File.Name
                        LogoType = "team logo 32x32 light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\crest32x32\" & File.Name
                        LogoType = "team logo 32x32"
                    End If
                    Return True
                End If
            End If

            If InStr(File.FullName, "crest16x16") > 0 Then
                FileLength = File.Length
                If (FileLength >= 384 And FileLength <= 496) OrElse (FileLength >= 1152 And FileLength <= 1520) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest16x16\dark\" & File.Name
                        LogoType = "team logo 16x16 dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest16x16\light\" & File.Name
                        LogoType = "team logo 16x16 light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\crest16x16\" & File.Name
                        LogoType = "team logo 16x16"
                    End If
                    Return True
                End If
            End If

            If InStr(File.FullName, "crest") > 0 Then
                FileLength = File.Length
                If (FileLength >= 65664 And FileLength <= 65672) _
                OrElse (FileLength >= 87424 And FileLength <= 87536) Then
                    If InStr(File.FullName, "dark") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest\dark\" & File.Name
                        LogoType = "team logo dark"
                    ElseIf InStr(File.FullName, "light") <> 0 Then
                        RelativeFifaName = "data\ui\imgassets\crest\light\" & File.Name
                        LogoType = "team logo light"
                    Else
                        RelativeFifaName = "data\ui\imgassets\crest\" & File.Name
                        LogoType = "team logo"
                    End If
                    Return True
                End If
            End If


        ElseIf Strings.Left(File.Name, 1).ToLower = "t" And NameNumbers.Count = 1 Then

            ' Every trophy path also contains "trophy", so the sized blocks must come first.
            ' "trophy256x256" and plain "trophy" use the same length window, so for 256 paths the
            ' earlier block decides the folder.
            If InStr(File.FullName, "trophy128x128") > 0 Then
                FileLength = File.Length
                If FileLength >= 16512 And FileLength <= 16520 Then
                    RelativeFifaName = "data\ui\imgassets\trophy128x128\" & File.Name
                    LogoType = "trophy logo 128x128"
                    Return True
                End If
            End If

            If InStr(File.FullName, "trophy256x256") > 0 Then
                FileLength = File.Length
                If FileLength >= 65664 And FileLength <= 65672 Then
                    RelativeFifaName = "data\ui\imgassets\trophy256x256\" & File.Name
                    LogoType = "trophy logo 256x256"
                    Return True
                End If
            End If

            If InStr(File.FullName, "trophy") > 0 Then
                FileLength = File.Length
                If FileLength >= 65664 And FileLength <= 65672 Then
                    RelativeFifaName = "data\ui\imgassets\trophy\" & File.Name
                    LogoType = "trophy logo"
                    Return True
                End If
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Mini face images are "p" names with one number. Only files in one of the two byte-length
    ''' windows are accepted; other lengths return False.
    ''' </summary>
    Public Function IsMinifaceFile() As Boolean

        Dim FileLength As Long

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 1).ToLower = "p" And NameNumbers.Count = 1 Then
            FileLength = File.Length
            If (FileLength >= 16512 And FileLength <= 16520) _
            OrElse (FileLength >= 65664 And FileLength <= 65672) Then
                RelativeFifaName = "data\ui\imgassets\heads\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' A "j" prefix with three numbers is enough to place the file in the UI kits folder. No size
    ''' check is made.
    ''' </summary>
    Public Function IsMinikitFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 1).ToLower = "j" And NameNumbers.Count = 3 Then
            RelativeFifaName = "data\ui\imgassets\kits\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Only the ".rx3" form is marked as a texture. Other extensions are still accepted and placed
    ''' in the pitch folder.
    ''' </summary>
    Public Function IsPitchFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 10).ToLower = "pitchcolor" And NameNumbers.Count = 1 Then
            If Path.GetExtension(File.Name) = ".rx3" Then Me.IsTextureFile = True
            RelativeFifaName = "data\sceneassets\pitch\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 11).ToLower = "pitchcovmap" And NameNumbers.Count = 2 Then
            If Path.GetExtension(File.Name) = ".rx3" Then Me.IsTextureFile = True
            RelativeFifaName = "data\sceneassets\pitch\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Requires the full "policeofficer" prefix and exactly four numbers.
    ''' </summary>
    Public Function IsPoliceOfficerFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 13).ToLower = "policeofficer" And NameNumbers.Count = 4 Then
            RelativeFifaName = "data\sceneassets\policeofficer\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' The three-letter "ref" prefix with one number selects the referee art folder.
    ''' </summary>
    Public Function IsRefereeFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 3).ToLower = "ref" And NameNumbers.Count = 1 Then
            RelativeFifaName = "ui\artassets\referee\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' With RM off, Exit Function returns the default False before GetCommonNameInfos runs. The
    ''' name fields then keep values from the previous test.
    ''' </summary>
    Public Function IsRevModFile(ByRef RMType As String) As Boolean

        If i68FifaForm.IsRMWorkingEnabled = False Then Exit Function

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "team" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\fifarna\lua\assignments\teams\" & File.Name
            RMType = "team"
            Return True
        End If

        ' Any one-number name starting with "player", such as a "playerskin" file, passes here
        ' too. Which test a caller runs first decides how such a file is classified.
        If Strings.Left(File.Name, 6).ToLower = "player" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\fifarna\lua\assignments\players\" & File.Name
            RMType = "player"
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Scarves share the sceneassets flag folder with IsFlagFile and are always marked as textures.
    ''' </summary>
    Public Function IsScarfFile() As Boolean

        GetCommonNameInfos()
        Me.IsTextureFile = True

        If Strings.Left(File.Name, 5).ToLower = "scarf" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\flag\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' The "playershoe" branch is not behind the RM switch. Its required count depends on the
    ''' version: four numbers for Fifa15 and Fifa16, three for every other version.
    ''' </summary>
    Public Function IsShoeFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "shoe" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\shoe\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 4).ToLower = "shoe" And NameNumbers.Count = 2 Then
            RelativeFifaName = "data\sceneassets\shoe\" & File.Name
            Return True

        Else
            Select Case i68FifaManager.GameVersion
                Case i68FifaManager.GameVersions.Fifa15, i68FifaManager.GameVersions.Fifa16
                    If Strings.Left(File.Name, 10).ToLower = "playershoe" And NameNumbers.Count = 4 Then
                        RelativeFifaName = "data\sceneassets\shoe\" & File.Name
                        Return True
                    End If
                Case Else
                    If Strings.Left(File.Name, 10).ToLower = "playershoe" And NameNumbers.Count = 3 Then
                        RelativeFifaName = "data\sceneassets\shoe\" & File.Name
                        Return True
                    End If
            End Select
        End If

        Return False

    End Function


    ''' <summary>
    ''' ".rx3" stadium files need one number, or two when the name carries the "textures" suffix.
    ''' Two-number ".big" files go to the UI stadium folder. "st_" ".big" files go to stadiumbig and
    ''' are marked as textures.
    ''' </summary>
    Public Function IsStadiumFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 7).ToLower = "stadium" And Path.GetExtension(File.Name) = ".rx3" Then
            If NameNumbers.Count = 1 Then
                RelativeFifaName = "data\sceneassets\stadium\" & File.Name
                Return True
            ElseIf NameNumbers.Count = 2 And Me.IsTextureFile = True Then
                RelativeFifaName = "data\sceneassets\stadium\" & File.Name
                Return True
            End If


        ElseIf Strings.Left(File.Name, 7).ToLower = "stadium" And _
            Path.GetExtension(File.Name) = ".big" And _
            NameNumbers.Count = 2 Then
            RelativeFifaName = "ui\artassets\stadium\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 3).ToLower = "st_" And _
            Path.GetExtension(File.Name) = ".big" And _
            NameNumbers.Count = 2 Then
            IsTextureFile = True
            RelativeFifaName = "ui\artassets\stadiumbig\" & File.Name
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Plain tournament names use the "tournament" folder for Fifa15 through Fifa17 and
    ''' "tournamentdress" otherwise. The RM "specifictournament" form always uses "tournament",
    ''' whatever the version.
    ''' </summary>
    Public Function IsTournamentFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 10).ToLower = "tournament" And NameNumbers.Count = 2 Then
            Select Case i68FifaManager.GameVersion
                Case i68FifaManager.GameVersions.Fifa15 To i68FifaManager.GameVersions.Fifa17
                    RelativeFifaName = "data\sceneassets\tournament\" & File.Name
                Case Else
                    RelativeFifaName = "data\sceneassets\tournamentdress\" & File.Name
            End Select
            Return True

        ElseIf i68FifaForm.IsRMWorkingEnabled = True Then
            If Strings.Left(File.Name, 18).ToLower = "specifictournament" And NameNumbers.Count = 3 Then
                RelativeFifaName = "data\sceneassets\tournament\" & File.Name
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' These one-number "trophy" names are 3D scene assets. They are separate from the "t" trophy
    ''' images that IsLogoFile checks by path and size.
    ''' </summary>
    Public Function IsTrophyFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 6).ToLower = "trophy" And NameNumbers.Count = 1 Then
            RelativeFifaName = "data\sceneassets\trophy\" & File.Name
            Return True
        End If

        Return False

    End Function


    Public Function IsWarmUpFile() As Boolean

        ' Exit Function returns the default False for versions before Fifa15, and it does so
        ' before the name fields are refreshed.
        If i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa15 Then Exit Function

        GetCommonNameInfos()

        ' Bibs and tracksuits both need three numbers and share the warmup folder.
        If Strings.Left(File.Name, 3).ToLower = "bib" And NameNumbers.Count = 3 Then
            RelativeFifaName = "data\sceneassets\warmup\" & File.Name
            Return True

        ElseIf Strings.Left(File.Name, 9).ToLower = "tracksuit" And NameNumbers.Count = 3 Then
            RelativeFifaName = "data\sceneassets\warmup\" & File.Name
            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' Wipe files need exactly three numbers and go to the wipe3d folder.
    ''' </summary>
    Public Function IsWipe3DFile() As Boolean

        GetCommonNameInfos()

        If Strings.Left(File.Name, 4).ToLower = "wipe" And NameNumbers.Count = 3 Then
            RelativeFifaName = "data\sceneassets\wipe3d\" & File.Name
            Return True
        End If

        Return False

    End Function


End Class
