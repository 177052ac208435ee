' Reads a plain-text script of commands, checks each line against a fixed table of command names
' and parameter counts, and runs the valid ones as edits to the game database tables held by
' i68FifaManager. Load turns the file's lines, read through i68TXTManager, into i68Command objects
' kept in CommandList. Run then sends each command by name to a method that looks up a team, kit,
' player, league, tournament or stadium, edits a DataTable taken from the main or local database
' and hands it back. The constructor must run first, because i68Command.Check reads the shared
' AvailableCommands table that LoadCommands fills. MergeTable and MergeLocalTable merge an
' imported table into the main or local database.
Imports System.IO
Imports norriNix.IO
Imports norriNix.Fifa
Imports norriNix.Fifa.Objects
Imports System.Data
Imports System.Drawing


''' <summary>
''' Holds the parsed commands in CommandList between Load and Run. Each script command method wraps
''' its body in a Try, logs its outcome in Italian or English according to
''' i68FifaForm.CurrentLanguage, and reports failure by returning False instead of raising.
''' </summary>
Public Class i68FifaScript
    ''' <summary>
    ''' One entry of the command table. i68Command.Check accepts a parsed line only when its name
    ''' equals Name and its parameter count equals ParametersCount exactly, so SetTeamBudget(X) with
    ''' one parameter is refused because its entry asks for 2.
    ''' </summary>
    Public Structure Command
        Public Name As String
        Public ParametersCount As Integer
    End Structure
    ''' <summary>
    ''' Shared by all instances and filled by LoadCommands. ReDim to 40 yields indices 0 through 40.
    ''' The indices never assigned (0, 7 to 10, 13, 14, 19, 20, 23 to 25, 29, 30, 32, 33, 36 and 37)
    ''' keep a default entry with no name and a count of 0.
    ''' </summary>
    Public Shared AvailableCommands() As Command
    ''' <summary>
    ''' Check on i68Command reads the shared table, so it only recognises commands after at least
    ''' one i68FifaScript has been constructed.
    ''' </summary>
    Public Sub New()
        LoadCommands()
    End Sub

    ''' <summary>
    ''' Treats the file as a script as soon as one line parses into a known command with the right
    ''' parameter count. It stops at that line, so a file of mostly invalid lines still qualifies,
    ''' and a file with no valid line, including an empty one, returns False.
    ''' </summary>
    Public Function IsScriptFile(ByVal fullfilename As String) As Boolean
        ' i68TXTManager supplies the file as a list of lines; each line is examined on its own, so
        ' a command cannot span lines.
        Dim txtmng As New i68TXTManager(fullfilename)
        Dim lines As List(Of String) = txtmng.ReadLines()
        For Each line As String In lines
            Dim scriptcommand As New i68Command(line)
            If scriptcommand.Check() Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Replaces CommandList with the lines that pass Check, in file order. Lines that fail are
    ''' dropped without a log entry: blank lines, lines starting with * or //, lines lacking
    ''' parentheses, and lines with an unknown name or a wrong parameter count. Returns True only
    ''' when at least one command survived, so after a False result Run has nothing to execute.
    ''' </summary>
    Public Function Load(ByVal fullfilename As String) As Boolean
        Dim txtmng As New i68TXTManager(fullfilename)
        Dim lines As List(Of String) = txtmng.ReadLines()
        ' A new list on each call, so loading a second file discards the commands of the first
        ' one.
        CommandList = New List(Of i68Command)

        For Each line As String In lines
            Dim scriptcommand As New i68Command(line)
            If scriptcommand.Check() Then
                CommandList.Add(scriptcommand)
            End If
        Next

        If CommandList.Count > 0 Then Return True Else Return False

    End Function
    ''' <summary>
    ''' Each entry sits at a fixed index, but Run dispatches by Name, so the gaps and the order of
    ''' entries have no effect on execution. Three names here are run by a handler with another
    ''' name: SetTeamKitColors runs SetKitColors, SetManagerNames runs SetTeamManager and
    ''' SetStadiumName runs SetTeamStadiumName. Each alias carries the same parameter count as the
    ''' name it maps to.
    ''' </summary>
    Public Sub LoadCommands()
        ' ReDim without Preserve clears any previous contents, so every constructor call rebuilds
        ' the same table from scratch.
        ReDim i68FifaScript.AvailableCommands(40)
        i68FifaScript.AvailableCommands(1).Name = "CloneTeamKit"
        i68FifaScript.AvailableCommands(1).ParametersCount = 4
        i68FifaScript.AvailableCommands(2).Name = "CloneKitFromOtherTeam"
        i68FifaScript.AvailableCommands(2).ParametersCount = 3
        i68FifaScript.AvailableCommands(3).Name = "SetKitCollar"
        i68FifaScript.AvailableCommands(3).ParametersCount = 4
        i68FifaScript.AvailableCommands(4).Name = "SetKitColors"
        i68FifaScript.AvailableCommands(4).ParametersCount = 6
        i68FifaScript.AvailableCommands(5).Name = "SetJerseyNameColor"
        i68FifaScript.AvailableCommands(5).ParametersCount = 4
        i68FifaScript.AvailableCommands(6).Name = "SetNumbersColors"
        i68FifaScript.AvailableCommands(6).ParametersCount = 5
        i68FifaScript.AvailableCommands(11).Name = "AdjustPlayerOR"
        i68FifaScript.AvailableCommands(11).ParametersCount = 2
        i68FifaScript.AvailableCommands(12).Name = "SetPlayerPreferredPositions"
        i68FifaScript.AvailableCommands(12).ParametersCount = 5
        i68FifaScript.AvailableCommands(15).Name = "SetTeamBudget"
        i68FifaScript.AvailableCommands(15).ParametersCount = 2
        i68FifaScript.AvailableCommands(16).Name = "SetTeamManager"
        i68FifaScript.AvailableCommands(16).ParametersCount = 3
        i68FifaScript.AvailableCommands(17).Name = "SetTeamPrestige"
        i68FifaScript.AvailableCommands(17).ParametersCount = 3
        i68FifaScript.AvailableCommands(18).Name = "SetTeamStadiumName"
        i68FifaScript.AvailableCommands(18).ParametersCount = 2
        i68FifaScript.AvailableCommands(21).Name = "AssignTeamStadium"
        i68FifaScript.AvailableCommands(21).ParametersCount = 2
        i68FifaScript.AvailableCommands(22).Name = "SetStadiumAdboardType"
        i68FifaScript.AvailableCommands(22).ParametersCount = 2
        i68FifaScript.AvailableCommands(26).Name = "SetLeagueName"
        i68FifaScript.AvailableCommands(26).ParametersCount = 2
        i68FifaScript.AvailableCommands(27).Name = "SetTeamNames"
        i68FifaScript.AvailableCommands(27).ParametersCount = 4
        i68FifaScript.AvailableCommands(28).Name = "SetTournamentName"
        i68FifaScript.AvailableCommands(28).ParametersCount = 2
        i68FifaScript.AvailableCommands(31).Name = "SwapLeagueAssignments"
        i68FifaScript.AvailableCommands(31).ParametersCount = 2
        i68FifaScript.AvailableCommands(34).Name = "RepairStadiumAssignments"
        ' A count of 0 matches a line with empty parentheses, for which ParseTextLine leaves
        ' ParameterList as Nothing.
        i68FifaScript.AvailableCommands(34).ParametersCount = 0
        i68FifaScript.AvailableCommands(35).Name = "RepairTeamKits"
        ' The single parameter decides whether RepairTeamKits also renumbers the kits after
        ' cleaning them.
        i68FifaScript.AvailableCommands(35).ParametersCount = 1
        i68FifaScript.AvailableCommands(38).Name = "SetManagerNames"
        i68FifaScript.AvailableCommands(38).ParametersCount = 3
        i68FifaScript.AvailableCommands(39).Name = "SetStadiumName"
        i68FifaScript.AvailableCommands(39).ParametersCount = 2
        i68FifaScript.AvailableCommands(40).Name = "SetTeamKitColors"
        i68FifaScript.AvailableCommands(40).ParametersCount = 6
    End Sub
    ''' <summary>
    ''' Executes CommandList in order. The text of each command is logged, then its handler's result
    ''' picks which of the two outcome lines is written. A command returning False does not stop the
    ''' later ones, and Run still returns True. It returns False only when an exception escapes a
    ''' handler, which also skips the remaining commands. Calling Run before Load leaves CommandList
    ''' as Nothing, and the resulting exception likewise ends in False.
    ''' </summary>
    Public Function Run() As Boolean
        Try
            Dim result As Boolean
            ' result is overwritten by every command, so it only ever reflects the command just
            ' run.
            For Each scriptcommand As i68Command In CommandList
                i68FifaForm.Logger.WriteLine(scriptcommand.TextLine)
                ' The names here must match those in LoadCommands. A name present in the table but
                ' missing here would fall to Case Else and be logged as not executed.
                Select Case scriptcommand.CommandName
                    Case "CloneTeamKit"
                        result = CloneTeamKit(scriptcommand.ParameterList)
                    Case "CloneKitFromOtherTeam"
                        result = CloneKitFromOtherTeam(scriptcommand.ParameterList)
                    Case "SetKitCollar"
                        result = SetKitCollar(scriptcommand.ParameterList)
                    Case "SetKitColors", "SetTeamKitColors"
                        result = SetKitColors(scriptcommand.ParameterList)
                    Case "SetJerseyNameColor"
                        result = SetJerseyNameColor(scriptcommand.ParameterList)
                    Case "SetNumbersColors"
                        result = SetNumbersColors(scriptcommand.ParameterList)
                    Case "AdjustPlayerOR"
                        result = AdjustPlayerOR(scriptcommand.ParameterList)
                    Case "SetPlayerPreferredPositions"
                        result = SetPlayerPreferredPositions(scriptcommand.ParameterList)
                    Case "SetTeamBudget"
                        result = SetTeamBudget(scriptcommand.ParameterList)
                    Case "SetTeamManager", "SetManagerNames"
                        result = SetTeamManager(scriptcommand.ParameterList)
                    Case "SetTeamPrestige"
                        result = SetTeamPrestige(scriptcommand.ParameterList)
                    Case "SetTeamStadiumName", "SetStadiumName"
                        result = SetTeamStadiumName(scriptcommand.ParameterList)
                    Case "AssignTeamStadium"
                        result = AssignTeamStadium(scriptcommand.ParameterList)
                    Case "SetStadiumAdboardType"
                        result = SetStadiumAdboardType(scriptcommand.ParameterList)
                    Case "SetLeagueName"
                        result = SetLeagueName(scriptcommand.ParameterList)
                    Case "SetTeamNames"
                        result = SetTeamNames(scriptcommand.ParameterList)
                    Case "SetTournamentName"
                        result = SetTournamentName(scriptcommand.ParameterList)
                    Case "SwapLeagueAssignments"
                        ' The script name SwapLeagueAssignments (plural) maps to the method
                        ' SwapLeagueAssignment.
                        result = SwapLeagueAssignment(scriptcommand.ParameterList)
                    Case "RepairStadiumAssignments"
                        ' Takes no parameters, matching the count of 0 in the table, so the parsed
                        ' ParameterList is not passed.
                        result = RepairStadiumAssignments()
                    Case "RepairTeamKits"
                        result = RepairTeamKits(scriptcommand.ParameterList)
                    Case Else
                        result = False
                End Select
                ' Only the handler's Boolean reaches the log here; the reason for a failure has
                ' already been logged by the handler itself.
                If result Then
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("comando eseguito con successo.")
                    Else
                        i68FifaForm.Logger.WriteLine("command executed succesfully.")
                    End If
                Else
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("comando non eseguito.")
                    Else
                        i68FifaForm.Logger.WriteLine("command not executed.")
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Walks every current stadiumassignments row in teamid order and cuts any stadiumcustomname
    ''' longer than 26 characters with i68Utilities.GetShorted, logging the shortened name.
    ''' SetTeamStadiumName accepts up to 28 characters, so names of 27 or 28 characters stored there
    ''' are cut here.
    ''' </summary>
    Public Function RepairStadiumAssignments() As Boolean
        Try
            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                i68FifaForm.Logger.WriteLine("Normalizzazione della tabella 'StadiumAssignments':")
            Else
                i68FifaForm.Logger.WriteLine("Normalization of the table 'StadiumAssignments':")
            End If
            ' The same pattern recurs in every table edit in this class. ConvertToDataTable gives
            ' a DataTable. A DataView sorted on the id column, with RowStateFilter CurrentRows,
            ' shows only rows not marked deleted, and edits go through that view. AcceptChanges
            ' commits them, and ConvertFromDataTable hands the table back to the database object.
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiumassignments").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            For Each row As DataRowView In dv
                ' The value is assigned to a String, so a DBNull name raises here, and the outer
                ' Catch ends the whole repair with False.
                Dim name As String = row("stadiumcustomname")
                If Len(name) > 26 Then
                    name = i68Utilities.GetShorted(name, 26)
                    row("stadiumcustomname") = name
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine(name & ": nome abbreviato in quanto troppo lungo")
                    Else
                        i68FifaForm.Logger.WriteLine(name & ": name shortened because too long")
                    End If
                    ' The flag belongs to i68FifaManager and is shared by every command, so it is
                    ' not a marker local to this repair.
                    i68FifaManager.IsMainDBChanged = True
                End If
            Next
            ' Because the flag is shared, a True value left by an earlier command also triggers
            ' the write-back here, even when no name was changed; the table is then handed back as
            ' it was read.
            If i68FifaManager.IsMainDBChanged Then
                ' AcceptChanges commits the edits so every row is Unchanged before
                ' ConvertFromDataTable receives the table.
                servicetable.DataTable.AcceptChanges()
                i68FifaManager.MainDatabase.GetTable("stadiumassignments").ConvertFromDataTable(servicetable.DataTable)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works on teamkits in two passes. The first pass deletes kit rows whose graphic check fails
    ''' and unlocks the rest. Then, unless the parameter is -1 or false in any letter case, it
    ''' renumbers teamkitid from 0 in teamtechid and teamkittypetechid order. The table is handed
    ''' back on every run that does not raise, even when neither pass changed anything.
    ''' </summary>
    Public Function RepairTeamKits(ParameterList() As String) As Boolean
        Try
            ' ToLower makes False, FALSE and false equivalent for the test that decides whether
            ' renumbering runs.
            Dim param As String = ParameterList(0).ToLower
            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                i68FifaForm.Logger.WriteLine("Pulizia della tabella 'TeamKits':")
            Else
                i68FifaForm.Logger.WriteLine("Cleaning of the table 'TeamKits':")
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            For Each row As DataRowView In dv
                ' The i68FifaKit built from the row decides, through CheckGraphic, whether the
                ' kit's graphic is present; its FileName is used only in the log text.
                Dim kit As New i68FifaKit(row)
                If Not kit.CheckGraphic Then
                    ' Rows whose kit belongs to team 112264 are not deleted by this pass, even
                    ' when their graphic check fails.
                    If Not kit.TeamID = 112264 Then
                        ' Delete only marks the row. The view's CurrentRows filter hides it from
                        ' then on, and AcceptChanges below removes it from the table.
                        row.Delete()
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            i68FifaForm.Logger.WriteLine(kit.FileName & ": kit mancante, record eliminato")
                        Else
                            i68FifaForm.Logger.WriteLine(kit.FileName & ": kit not found, record deleted")
                        End If
                        i68FifaManager.IsMainDBChanged = True
                    End If
                Else
                    ' Only kits that passed the graphic check reach the unlock step, and any
                    ' nonzero islocked value is reset to 0.
                    If Not kit.IsLocked = 0 Then
                        row("islocked") = 0
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            i68FifaForm.Logger.WriteLine(kit.FileName & ": kit sbloccato")
                        Else
                            i68FifaForm.Logger.WriteLine(kit.FileName & ": kit unlocked")
                        End If
                        i68FifaManager.IsMainDBChanged = True
                    End If
                End If
            Next
            ' Committing here removes the deleted rows before the renumbering pass, so Select
            ' below sees only surviving kits.
            If i68FifaManager.IsMainDBChanged Then servicetable.DataTable.AcceptChanges()
            If param <> "-1" And param <> "false" Then
                ' An empty filter selects every row, sorted by team then kit type. Example: rows
                ' (team 5, type 1), (team 3, type 0) and (team 3, type 2) are ordered (3,0),
                ' (3,2), (5,1) and receive ids 0, 1 and 2.
                Dim kits() As DataRow = servicetable.DataTable.Select("", "teamtechid, teamkittypetechid ")
                ' On an empty table GetUpperBound(0) is -1, so the loop body never runs, but the
                ' branch still logs and marks the database changed.
                Dim topbound As Integer = kits.GetUpperBound(0)
                For index As Integer = 0 To topbound
                    Dim kit As DataRow = kits(index)
                    ' Each selected row takes its position as its new id. ImportRow adds a copy
                    ' carrying the new value, and the original is then marked deleted, so after
                    ' AcceptChanges only the renumbered copies remain.
                    kit("teamkitid") = index
                    servicetable.DataTable.ImportRow(kit)
                    kits(index).Delete()
                Next
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("ordinamento dei records...")
                Else
                    i68FifaForm.Logger.WriteLine("sorting records...")
                End If
                ' Renumbering always marks the main database as changed, even if the ids were
                ' already consecutive from 0.
                i68FifaManager.IsMainDBChanged = True
                servicetable.DataTable.AcceptChanges()
            End If
            ' The hand-back sits outside the renumbering branch, so a run with -1 or false still
            ' saves the cleaning pass.
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Recomputes hashid for every current LanguageStrings row of the local database from its
    ''' stringid, using FifaLibrary.FifaUtil.ComputeLanguageHash. SetLeagueName, SetTeamNames and
    ''' SetTournamentName use the same function for the rows they create. The method is not in the
    ''' command table, so a script cannot call it, and it returns True even when some rows failed.
    ''' </summary>
    Public Function CalculateAllLanguageHashes() As Boolean
        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
            i68FifaForm.Logger.WriteLine("Ricalcolo degli hash ids per la tabella 'LanguageStrings':")
        Else
            i68FifaForm.Logger.WriteLine("Recalculating hash ids for 'LanguageStrings' table:")
        End If
        Dim servicetable As New i68FifaTable
        servicetable.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable()
        Dim dv As New DataView(servicetable.DataTable)
        dv.Sort = "stringid"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        For Each row As DataRowView In dv
            Dim idstring As String = row("stringid")
            Dim hashid As Long
            ' A row whose hash cannot be computed is logged and skipped, keeping its old hashid,
            ' and the loop moves on to the next row.
            Try
                hashid = FifaLibrary.FifaUtil.ComputeLanguageHash(idstring)
            Catch ex As Exception
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine(row("stringid") & ": errore nel ricalcolo dell'hash id")
                Else
                    i68FifaForm.Logger.WriteLine(row("stringid") & ": error recalculating hash id")
                End If
                Continue For
            End Try

            row("hashid") = CInt(hashid)
            ' The flag is set for each hashed row, whether or not the stored value actually
            ' differed.
            i68FifaManager.IsLocalDBChanged = True
        Next
        ' The hand-back depends on the shared local-database flag, so it also happens when only an
        ' earlier command had set it.
        If i68FifaManager.IsLocalDBChanged Then
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertFromDataTable(servicetable.DataTable)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Sets the 30-character display name of a league found by its short name, stored under
    ''' LeagueName_Abbr15_ plus its id. The name is updated when the key exists and created
    ''' otherwise.
    ''' </summary>
    Public Function SetLeagueName(ParameterList() As String) As Boolean
        ' Parameter 0 is the league's short name, used only for the lookup; parameter 1 is the new
        ' display text.
        Try
            Dim shortname As String = ParameterList(0)
            Dim longname As String = ParameterList(1)
            Dim league As New i68FifaLeague
            If Not league.Search(shortname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("lega non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("league not found")
                End If
                Return False
            End If

            ' Trimming comes before the length test, so surrounding blanks never count toward the
            ' 30-character limit. Example: a 32-character name with one space at each end trims to
            ' 30 characters and is kept whole.
            longname = Trim(longname)

            If Len(longname) > 30 Then
                longname = i68Utilities.GetShorted(longname, 30)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("adeguato nome assegnato perché troppo lungo")
                Else
                    i68FifaForm.Logger.WriteLine("assigned name shortened because too long")
                End If
            End If


            Dim table As New i68FifaTable
            table.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable()
            Dim key As String = ""
            Dim dv As New DataView(table.DataTable)
            dv.Sort = "stringid"
            ' The key embeds the numeric id, so each league maps to one stringid; for a league
            ' with id 60 the key is LeagueName_Abbr15_60.
            key = "LeagueName_Abbr15_" & league.ID.ToString
            ' The filter matches only rows with exactly this stringid; if several exist, only the
            ' first in sort order is updated.
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = longname
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                ' A new row needs a hashid computed from its own stringid, the same value
                ' CalculateAllLanguageHashes would later produce for it.
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = longname
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            ' Committed before ConvertFromDataTable as in the other edits. IsLocalDBChanged is set
            ' afterwards, so it turns True only when the hand-back did not raise.
            table.DataTable.AcceptChanges()
            i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertFromDataTable(table.DataTable)
            i68FifaManager.IsLocalDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes four LanguageStrings rows for one team, keyed TeamName_, TeamName_Abbr15_,
    ''' TeamName_Abbr10_ and TeamName_Abbr3_ plus the team id. They hold the full, simple, short and
    ''' scoreboard names in that order. Each row is updated when its key exists and created with a
    ''' computed hash otherwise.
    ''' </summary>
    Public Function SetTeamNames(ParameterList() As String) As Boolean
        Try
            Dim swtname As String = ParameterList(0)
            Dim fullname As String = ParameterList(1)
            ' Parameter 2 seeds both the simple name and the short name. The short name changes
            ' only when it is derived from the simple name further down; parameter 3 is the
            ' scoreboard name.
            Dim simplename As String = ParameterList(2)
            Dim shortname As String = ParameterList(2)
            Dim scoreboardname As String = ParameterList(3)
            Dim team As New i68FifaTeam
            If Not team.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            ' The simple name passes through the team's GetSimpleName before any length test, so
            ' the text tested and stored is that result, not the raw parameter.
            simplename = team.GetSimpleName(simplename)
            ' Scoreboard names are stored in upper case, so abc becomes ABC.
            scoreboardname = scoreboardname.ToUpper

            ' Only the full name is trimmed here; the simple, short and scoreboard names keep any
            ' surrounding blanks.
            fullname = Trim(fullname)

            ' The limits tested are 30 characters for the full and simple names, 16 for the short
            ' name and 3 for the scoreboard name, each cut with i68Utilities.GetShorted.
            If Len(fullname) > 30 Then
                fullname = i68Utilities.GetShorted(fullname, 30)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("adeguato nome principale perché troppo lungo")
                Else
                    i68FifaForm.Logger.WriteLine("full name shortened because too long")
                End If
            Else
                If Len(simplename) > 30 Then
                    simplename = i68Utilities.GetShorted(simplename, 30)
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("adeguato nome semplificato")
                    Else
                        i68FifaForm.Logger.WriteLine("simple name adjusted")
                    End If
                Else
                    If Len(simplename) > 16 Then
                        ' The short name is rebuilt from the simple name and replaces parameter 2,
                        ' so a 20-character simple name yields a 16-character short name taken
                        ' from it.
                        shortname = i68Utilities.GetShorted(simplename, 16)
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            i68FifaForm.Logger.WriteLine("adeguato nome breve")
                        Else
                            i68FifaForm.Logger.WriteLine("short name adjusted")
                        End If
                    Else
                        If Len(scoreboardname) > 3 Then
                            scoreboardname = i68Utilities.GetShorted(scoreboardname, 3)
                            If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                                i68FifaForm.Logger.WriteLine("adeguato nome scoreboard")
                            Else
                                i68FifaForm.Logger.WriteLine("scoreaboard name adjusted")
                            End If
                        End If
                    End If
                End If
            End If
            Dim table As New i68FifaTable
            table.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable()
            Dim key As String = ""
            Dim dv As New DataView(table.DataTable)
            dv.Sort = "stringid"
            key = "TeamName_" & team.ID.ToString
            ' One DataView serves all four keys by changing RowFilter; each filter selects only
            ' rows whose stringid equals that exact key.
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = fullname
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = fullname
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            key = "TeamName_Abbr15_" & team.ID.ToString
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = simplename
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = simplename
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            key = "TeamName_Abbr10_" & team.ID.ToString
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = shortname
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = shortname
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            key = "TeamName_Abbr3_" & team.ID.ToString
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = scoreboardname
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = scoreboardname
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            ' The four rows are committed and handed back together in one ConvertFromDataTable
            ' call.
            table.DataTable.AcceptChanges()
            i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertFromDataTable(table.DataTable)
            i68FifaManager.IsLocalDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works like SetLeagueName: it trims the text, cuts it to 30 characters, and updates or
    ''' creates the row keyed TrophyName_Abbr15_ plus the id of the i68FifaTournament found by
    ''' parameter 0.
    ''' </summary>
    Public Function SetTournamentName(ParameterList() As String) As Boolean
        Try
            Dim shortname As String = ParameterList(0)
            Dim longname As String = ParameterList(1)
            Dim tournament As New i68FifaTournament
            If Not tournament.Search(shortname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("torneo non riconoscuto o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("tournament not found")
                End If
                Return False
            End If

            longname = Trim(longname)

            If Len(longname) > 30 Then
                longname = i68Utilities.GetShorted(longname, 30)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("adeguato nome assegnato perché troppo lungo")
                Else
                    i68FifaForm.Logger.WriteLine("assigned name shortened because too long")
                End If
            End If


            Dim table As New i68FifaTable
            table.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable()
            Dim key As String = ""
            Dim dv As New DataView(table.DataTable)
            dv.Sort = "stringid"
            key = "TrophyName_Abbr15_" & tournament.ID.ToString
            dv.RowFilter = "stringid='" & key & "'"
            If dv.Count > 0 Then
                dv(0)("sourcetext") = longname
            Else
                Dim newlanguagestring As DataRow = table.DataTable.NewRow
                Dim hashid As Long = FifaLibrary.FifaUtil.ComputeLanguageHash(key)
                newlanguagestring("hashid") = hashid
                newlanguagestring("stringid") = key
                newlanguagestring("sourcetext") = longname
                table.DataTable.Rows.Add(newlanguagestring)
            End If
            table.DataTable.AcceptChanges()
            i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertFromDataTable(table.DataTable)
            i68FifaManager.IsLocalDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Exchanges the leagueteamlinks data of two teams: league, previous-year table position,
    ''' highestpossible, highestprobable, grouping and objective. Each team's prevleagueid becomes
    ''' the league it held before the swap, and teamshortform and teamlongform get fresh random
    ''' numbers. Example: team A in league 13 and team B in league 31 end with A in 31 (prevleagueid
    ''' 13) and B in 13 (prevleagueid 31).
    ''' </summary>
    Public Function SwapLeagueAssignment(ParameterList() As String) As Boolean
        Try
            Select Case i68FifaManager.GameVersion
                ' Only GameVersions Fifa14, Fifa15 and Fifa16 go on. The empty Case lets them fall
                ' through to the rest of the method, and any other version returns False before
                ' anything is read.
                Case i68FifaManager.GameVersions.Fifa14, i68FifaManager.GameVersions.Fifa15, i68FifaManager.GameVersions.Fifa16
                Case Else
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("non applicabile alla versione del gioco corrente,")
                    Else
                        i68FifaForm.Logger.WriteLine("not applicable to the current version of the game,")
                    End If
                    Return False
            End Select
            Dim team1 As String = ParameterList(0)
            Dim team2 As String = ParameterList(1)
            Dim ireteam1 As New i68FifaTeam

            If Not ireteam1.Search(team1) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("prima squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("first team not found")
                End If
                Return False
            End If

            Dim ireteam2 As New i68FifaTeam
            If Not ireteam2.Search(team2) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("seconda squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("second team not found")
                End If
                Return False
            End If

            ' Seeds Rnd from the system timer, so the random form values differ between runs.
            Randomize()

            Dim league1 As String = ""
            ' The variables named prev...1 hold the second team's values, read just before its row
            ' is overwritten.
            Dim prevleague1 As String = ""
            Dim tableposition1 As String = ""
            Dim prevtableposition1 As String = ""
            Dim highestpossible1 As String = ""
            Dim prevhighestpossible1 As String = ""
            Dim highestprobable1 As String = ""
            Dim prevhighestprobable1 As String = ""
            Dim grouping1 As String = ""
            Dim prevgrouping1 As String = ""
            Dim objective1 As String = ""
            Dim prevobjective1 As String = ""
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("leagueteamlinks").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            ' Only the first link row of each team is read and changed. If the first team has
            ' none, the method returns False before any edit.
            dv.RowFilter = "teamid=" & ireteam1.ID.ToString
            If dv.Count > 0 Then
                league1 = dv(0)("leagueid")
                tableposition1 = dv(0)("previousyeartableposition")
                highestpossible1 = dv(0)("highestpossible")
                highestprobable1 = dv(0)("highestprobable")
                grouping1 = dv(0)("grouping")
                objective1 = dv(0)("objective")
            Else
                Return False
            End If
            ' The second team's values are saved and its row overwritten in the same block, and
            ' the first team's row is then rewritten from the saved values, so the order of these
            ' blocks matters. If the second team has no link row, False is returned before the
            ' first team's row is touched.
            dv.RowFilter = "teamid=" & ireteam2.ID.ToString
            If dv.Count > 0 Then
                prevleague1 = dv(0)("leagueid")
                prevtableposition1 = dv(0)("previousyeartableposition")
                prevhighestpossible1 = dv(0)("highestpossible")
                prevhighestprobable1 = dv(0)("highestprobable")
                prevgrouping1 = dv(0)("grouping")
                prevobjective1 = dv(0)("objective")
                dv(0)("leagueid") = league1
                dv(0)("prevleagueid") = prevleague1
                ' Int(100 * Rnd()) gives a whole number from 0 to 99, stored as text.
                dv(0)("teamshortform") = CInt(Int(100 * Rnd())).ToString
                dv(0)("previousyeartableposition") = tableposition1
                dv(0)("highestpossible") = highestpossible1
                dv(0)("highestprobable") = highestprobable1
                dv(0)("grouping") = grouping1
                dv(0)("objective") = objective1
                dv(0)("teamlongform") = CInt(Int(100 * Rnd())).ToString
            Else
                Return False
            End If
            dv.RowFilter = "teamid=" & ireteam1.ID.ToString
            If dv.Count > 0 Then
                dv(0)("leagueid") = prevleague1
                dv(0)("prevleagueid") = league1
                ' Here 99 * Rnd() yields a whole number from 0 to 98.
                dv(0)("teamshortform") = CInt(Int(99 * Rnd())).ToString
                dv(0)("previousyeartableposition") = prevtableposition1
                dv(0)("highestpossible") = prevhighestpossible1
                dv(0)("highestprobable") = prevhighestprobable1
                dv(0)("grouping") = prevgrouping1
                dv(0)("objective") = prevobjective1
                dv(0)("teamlongform") = CInt(Int(100 * Rnd())).ToString
            End If
            ' The table is committed, handed back and flagged only after both rows were edited.
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("leagueteamlinks").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds a kit row for a team by copying one of its existing year-0 kits. The parameters are
    ''' team, source kit type, new kit type and new year. It fails if a kit of the new type and year
    ''' already exists or if the source kit is missing, and the new row takes a free teamkitid
    ''' sought from 633 upward.
    ''' </summary>
    Public Function CloneTeamKit(ParameterList() As String)
        Try
            Dim swtname As String = ParameterList(0)
            Dim kit As String = ParameterList(1)
            Dim ktype As String = ParameterList(2)
            Dim kityear As String = ParameterList(3)
            Dim team As New i68FifaTeam
            If Not team.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            ' The upper year bound is 20 prefixed to GameVersion converted to text, and a nonzero
            ' kit year must lie between 1880 and that value minus one. Example: if the string
            ' built is 2016, kit years 1880 to 2015 pass and 2016 is refused. A year that Val
            ' reads as 0 skips the check and stands for a non-classic kit.
            Dim year As String = "20" & CType(i68FifaManager.GameVersion, String)
            If Not Val(kityear) = 0 Then
                If Val(kityear) < 1880 Or Val(kityear) > Val(year) - 1 Then
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("anno del kit classico inammissibile")
                    Else
                        i68FifaForm.Logger.WriteLine("year not acceptable for the classic kit")
                    End If
                    Return False
                End If
            End If
            Dim kitnew As New i68FifaKit
            ' The same i68FifaKit is searched twice. The first search makes sure the target type
            ' and year do not exist yet; the second finds the source kit, so after this pair
            ' kitnew describes the source and its ID selects the row to copy.
            If kitnew.Search(team.ID, ktype, kityear) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit da aggiungere già presente")
                Else
                    i68FifaForm.Logger.WriteLine("target kit already exists")
                End If
                Return False
            End If
            If Not kitnew.Search(team.ID, kit, 0) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit sorgente non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("source kit not found")
                End If
                Return False
            End If

            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            If dv.Count > 0 Then

                Dim newkitrecord As DataRow = servicetable.DataTable.NewRow
                ' Every column is copied from the source row; a failing copy returns False before
                ' the new row is added.
                For Each column As DataColumn In servicetable.DataTable.Columns
                    Try
                        newkitrecord(column.ColumnName) = dv(0)(column.ColumnName)
                    Catch ex As Exception
                        Return False
                    End Try
                Next


                ' SearchFreeId looks for an unused teamkitid starting at 633. The copied teamkitid
                ' is overwritten with it, so the clone does not keep the source's id.
                Dim newkitid As Integer = 633
                newkitid = servicetable.SearchFreeId("teamkitid", newkitid)
                newkitrecord("teamkitid") = newkitid
                ' Type and year pass through Val and CInt, so text with no leading number becomes
                ' 0.
                newkitrecord("teamkittypetechid") = CInt(Val(ktype))
                newkitrecord("year") = CInt(Val(kityear))
                servicetable.DataTable.Rows.Add(newkitrecord)

            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies a year-0 kit of one type from a source team to a target team that has no year-0 kit
    ''' of that type yet. The parameters are source team, kit type and target team. The copy differs
    ''' from the source only in teamkitid, teamtechid and year, which is forced to 0.
    ''' </summary>
    Public Function CloneKitFromOtherTeam(ParameterList() As String)
        Try
            Dim swtsource As String = ParameterList(0)
            Dim typesource As String = ParameterList(1)
            Dim swttarget As String = ParameterList(2)
            Dim team As New i68FifaTeam
            If Not team.Search(swtsource) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("source team not found")
                End If
                Return False
            End If

            Dim team2 As New i68FifaTeam
            If Not team2.Search(swttarget) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("target team not found")
                End If
                Return False
            End If

            ' The target is checked before the source. Both searches reuse kitnew, so the ID used
            ' below is the source kit's.
            Dim kitnew As New i68FifaKit
            If kitnew.Search(team2.ID, typesource, 0) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit da aggiungere già presente")
                Else
                    i68FifaForm.Logger.WriteLine("target kit already exists")
                End If
                Return False
            End If
            If Not kitnew.Search(team.ID, typesource, 0) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit sorgente non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("source kit not found")
                End If
                Return False
            End If

            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            If dv.Count > 0 Then
                Dim newkitrecord As DataRow = servicetable.DataTable.NewRow
                For Each column As DataColumn In servicetable.DataTable.Columns
                    Try
                        newkitrecord(column.ColumnName) = dv(0)(column.ColumnName)
                    Catch ex As Exception
                        Return False
                    End Try
                Next

                Dim newkitid As Integer = 633
                newkitid = servicetable.SearchFreeId("teamkitid", newkitid)
                newkitrecord("teamkitid") = newkitid
                ' teamtechid receives the target team's id, which moves the copy to that team; the
                ' type column keeps the raw parameter text.
                newkitrecord("teamtechid") = team2.ID.ToString
                newkitrecord("teamkittypetechid") = typesource
                newkitrecord("year") = "0"
                servicetable.DataTable.Rows.Add(newkitrecord)
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets jerseycollargeometrytype on the kit found by team, kit type and year. The parameters
    ''' are team, kit type, year and collar type, and a collar value above 15 is refused.
    ''' </summary>
    Public Function SetKitCollar(ParameterList() As String)
        Try
            Dim swtname As String = ParameterList(0)
            Dim kit As String = ParameterList(1)
            Dim kityear As String = ParameterList(2)
            Dim type As String = ParameterList(3)
            Dim team1 As New i68FifaTeam
            If Not team1.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            Dim kitnew As New i68FifaKit
            If Not kitnew.Search(team1.ID, kit, kityear) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("kit not found")
                End If
                Return False
            End If

            ' CInt raises on non-numeric text, and the outer Catch turns that into False.
            If CInt(type) > 15 Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("valore collar type non accettabile")
                Else
                    i68FifaForm.Logger.WriteLine("invalid value for collar type")
                End If
                Return False
            End If


            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            ' If the kit row is not among the current rows, nothing is edited, but the table is
            ' still handed back and True is returned.
            If dv.Count > 0 Then
                dv(0)("jerseycollargeometrytype") = type
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the primary, secondary and tertiary colour triples of one kit from parameters 3, 4 and
    ''' 5. Each colour must resolve to a non-empty Color, or the method returns False before any
    ''' table is read. It serves both SetKitColors and SetTeamKitColors.
    ''' </summary>
    Public Function SetKitColors(ParameterList() As String)
        Try
            Dim swtname As String = ParameterList(0)
            Dim kit As String = ParameterList(1)
            Dim kityear As String = ParameterList(2)

            Dim team1 As New i68FifaTeam
            If Not team1.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            Dim kitnew As New i68FifaKit
            If Not kitnew.Search(team1.ID, kit, kityear) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("kit not found")
                End If
                Return False
            End If
            ' Text goes first to i68Utilities.SetColorByName, then to Color.FromName for a known
            ' .NET colour name, then to SetColorbyValues; numeric text goes straight to
            ' SetColorbyValues. Color.FromName returns a colour marked as not known for an
            ' unrecognised name, so IsKnownColor, not IsEmpty, decides whether to try the last
            ' step.
            Dim color60 As Color
            If Not IsNumeric(ParameterList(3)) Then
                color60 = i68Utilities.SetColorByName(ParameterList(3))
                If color60.IsEmpty Then
                    color60 = System.Drawing.Color.FromName(ParameterList(3))
                    If Not color60.IsKnownColor Then
                        color60 = i68Utilities.SetColorbyValues(ParameterList(3))
                    End If
                End If
            Else
                color60 = i68Utilities.SetColorbyValues(ParameterList(3))
            End If
            ' IsEmpty is the single failure signal for every resolution path, so a value none of
            ' the helpers understood stops the command here.
            If color60.IsEmpty Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("primo colore non riconsociuto")
                Else
                    i68FifaForm.Logger.WriteLine("unknown value for first color")
                End If
                Return False
            End If
            Dim color30 As Color
            If Not IsNumeric(ParameterList(4)) Then
                color30 = i68Utilities.SetColorByName(ParameterList(4))
                If color30.IsEmpty Then
                    color30 = System.Drawing.Color.FromName(ParameterList(4))
                    If Not color30.IsKnownColor Then
                        color30 = i68Utilities.SetColorbyValues(ParameterList(4))
                    End If
                End If
            Else
                color30 = i68Utilities.SetColorbyValues(ParameterList(4))
            End If
            If color30.IsEmpty Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("secondo colore non riconsociuto")
                Else
                    i68FifaForm.Logger.WriteLine("unknown value for second color")
                End If
                Return False
            End If
            Dim color10 As System.Drawing.Color
            If Not IsNumeric(ParameterList(5)) Then
                color10 = i68Utilities.SetColorByName(ParameterList(5))
                If color10.IsEmpty Then
                    color10 = System.Drawing.Color.FromName(ParameterList(5))
                    If Not color10.IsKnownColor Then
                        color10 = i68Utilities.SetColorbyValues(ParameterList(5))
                    End If
                End If
            Else
                color10 = i68Utilities.SetColorbyValues(ParameterList(5))
            End If
            If color10.IsEmpty Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("terzo colore non riconsociuto")
                Else
                    i68FifaForm.Logger.WriteLine("unknown value for third color")
                End If
                Return False
            End If


            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            If dv.Count > 0 Then
                ' Each channel is written as its byte value, 0 to 255, into the separate r, g and
                ' b columns.
                dv(0)("teamcolorprimr") = color60.R
                dv(0)("teamcolorprimg") = color60.G
                dv(0)("teamcolorprimb") = color60.B
                dv(0)("teamcolorsecr") = color30.R
                dv(0)("teamcolorsecg") = color30.G
                dv(0)("teamcolorsecb") = color30.B
                dv(0)("teamcolortertr") = color10.R
                dv(0)("teamcolortertg") = color10.G
                dv(0)("teamcolortertb") = color10.B
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Resolves one colour from parameter 3 in the same order SetKitColors uses and writes it to
    ''' the jerseynamecolor r, g and b columns of the kit found by team, kit type and year.
    ''' </summary>
    Public Function SetJerseyNameColor(ParameterList() As String)
        Try
            Dim swtname As String = ParameterList(0)
            Dim kit As String = ParameterList(1)
            Dim kityear As String = ParameterList(2)

            Dim team1 As New i68FifaTeam
            If Not team1.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            Dim kitnew As New i68FifaKit
            If Not kitnew.Search(team1.ID, kit, kityear) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("kit not found")
                End If
                Return False
            End If
            Dim color60 As Color
            If Not IsNumeric(ParameterList(3)) Then
                color60 = i68Utilities.SetColorByName(ParameterList(3))
                If color60.IsEmpty Then
                    color60 = System.Drawing.Color.FromName(ParameterList(3))
                    If Not color60.IsKnownColor Then
                        color60 = i68Utilities.SetColorbyValues(ParameterList(3))
                    End If
                End If
            Else
                color60 = i68Utilities.SetColorbyValues(ParameterList(3))
            End If
            If color60.IsEmpty Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("colore nome maglia non riconsociuto")
                Else
                    i68FifaForm.Logger.WriteLine("unknown value for jersey name color")
                End If
                Return False
            End If


            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            If dv.Count > 0 Then
                dv(0)("jerseynamecolorr") = color60.R
                dv(0)("jerseynamecolorg") = color60.G
                dv(0)("jerseynamecolorb") = color60.B

            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes numbercolor and shortsnumbercolor of one kit from parameters 3 and 4. Each value is
    ''' tested with Val against the range 0 to 19 and stored as the parameter text.
    ''' </summary>
    Public Function SetNumbersColors(ParameterList() As String)
        Try
            Dim swtname As String = ParameterList(0)
            Dim kit As String = ParameterList(1)
            Dim kityear As String = ParameterList(2)

            Dim team1 As New i68FifaTeam
            If Not team1.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            Dim kitnew As New i68FifaKit
            If Not kitnew.Search(team1.ID, kit, kityear) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("kit non individuato o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("kit not found")
                End If
                Return False
            End If
            Dim color1 As String = ParameterList(3)
            If Not IsNumeric(ParameterList(3)) Then
                i68Utilities.SetColorByName(ParameterList(3))
                color1 = ParameterList(3)
            End If
            ' Both bounds are inclusive, so 0 and 19 pass while 20 and -1 are refused; Val reads
            ' only a leading number, so 12 passes as 12.
            If Val(color1) < 0 Or Val(color1) > 19 Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("colore numeri maglia non valido")
                Else
                    i68FifaForm.Logger.WriteLine("unacceptable value for shirt numbers color")
                End If
                Return False
            End If

            Dim color2 As String = ParameterList(4)
            If Not IsNumeric(ParameterList(4)) Then
                i68Utilities.SetColorByName(ParameterList(4))
                color2 = ParameterList(4)
            End If
            If Val(color2) < 0 Or Val(color2) > 19 Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("colore numeri calzoncini non valido")
                Else
                    i68FifaForm.Logger.WriteLine("unacceptable value for shorts numbers color")
                End If
                Return False
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamkits").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamkitid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamkitid=" & kitnew.ID.ToString
            If dv.Count > 0 Then
                dv(0)("numbercolor") = color1
                dv(0)("shortsnumbercolor") = color2
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamkits").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets overallrating of the player found by parameter 0 to the whole number Val reads from
    ''' parameter 1. No range is checked, and text with no leading number gives 0.
    ''' </summary>
    Public Function AdjustPlayerOR(ParameterList() As String) As Boolean
        Try
            Dim swtname As String = ParameterList(0)
            ' Val returns a Double, and assigning it to Integer rounds it, so 85.6 becomes 86.
            Dim [or] As Integer = Val(ParameterList(1))

            Dim player As New i68FifaPlayer
            If Not player.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("calciatore non riconoscuto o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("player not found")
                End If
                Return False
            End If

            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("players").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "playerid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "playerid=" & player.ID.ToString
            If dv.Count > 0 Then
                dv(0)("overallrating") = [or]
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("players").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Resolves four position names (parameters 1 to 4) to position ids and writes them to
    ''' preferredposition1 to 4 of the player. All four must be found before the players table is
    ''' read, so one unknown name leaves the player unchanged.
    ''' </summary>
    Public Function SetPlayerPreferredPositions(ParameterList() As String) As Boolean
        Try
            Dim swtname As String = ParameterList(0)
            Dim player As New i68FifaPlayer
            If Not player.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("calciatore non riconoscuto o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("player not found")
                End If
                Return False
            End If

            ' Sized 0 to 4 so the index matches both the parameter number and the column number;
            ' element 0 is unused.
            Dim position(4) As i68FifaPlayerPosition
            For index As Integer = 1 To 4
                position(index) = New i68FifaPlayerPosition
                If Not position(index).Search(ParameterList(index)) Then
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("posizione " & index.ToString & " non riconosciuta o inesistente")
                    Else
                        i68FifaForm.Logger.WriteLine("player position " & index.ToString & " not found")
                    End If
                    Return False
                End If
            Next

            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("players").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "playerid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "playerid=" & player.ID.ToString
            If dv.Count > 0 Then
                dv(0)("preferredposition1") = position(1).ID.ToString
                dv(0)("preferredposition2") = position(2).ID.ToString
                dv(0)("preferredposition3") = position(3).ID.ToString
                dv(0)("preferredposition4") = position(4).ID.ToString
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("players").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Links a team to a stadium in teamstadiumlinks. The team's first existing link row gets the
    ''' new stadiumid; a team without one gets a new row holding only teamid and stadiumid.
    ''' </summary>
    Public Function AssignTeamStadium(ParameterList() As String) As Boolean
        Try
            Dim namesontrasliterated As String = ParameterList(0)
            Dim stadiumname As String = ParameterList(1)
            Dim team As New i68FifaTeam
            If Not team.Search(namesontrasliterated) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            Dim stadium As New i68FifaStadium
            If Not stadium.Search(stadiumname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("stadio non riconoscuto o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("stadium not found")
                End If
                Return False
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teamstadiumlinks").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamid=" & team.ID.ToString
            If dv.Count > 0 Then
                dv(0)("stadiumid") = stadium.ID
            Else
                Dim newstadiumlink As DataRow = servicetable.DataTable.NewRow
                newstadiumlink("teamid") = team.ID
                newstadiumlink("stadiumid") = stadium.ID
                servicetable.DataTable.Rows.Add(newstadiumlink)
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teamstadiumlinks").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works only for GameVersions Fifa15 and Fifa16. It sets adboardtype on the stadium found by
    ''' parameter 0 and refuses values above 2; CType raises on non-numeric text, and the Catch
    ''' returns False.
    ''' </summary>
    Public Function SetStadiumAdboardType(ParameterList() As String) As Boolean
        Try
            Select Case i68FifaManager.GameVersion
                Case i68FifaManager.GameVersions.Fifa15, i68FifaManager.GameVersions.Fifa16
                Case Else
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("non applicabile alla versione del gioco corrente,")
                    Else
                        i68FifaForm.Logger.WriteLine("not applicable to the current version of the game,")
                    End If
                    Return False
            End Select

            Dim namesontrasliterated As String = ParameterList(0)
            Dim type As String = ParameterList(1)

            Dim stadium As New i68FifaStadium
            If Not stadium.Search(namesontrasliterated) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("stadio non riconoscuto o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("stadium not found")
                End If
                Return False
            End If

            If CType(type, Integer) > 2 Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("tipo adboard non valido")
                Else
                    i68FifaForm.Logger.WriteLine("invalid adboard type")
                End If
                Return False
            End If

            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "stadiumid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "stadiumid=" & stadium.ID.ToString
            If dv.Count > 0 Then
                dv(0)("adboardtype") = type
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("stadiums").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets transferbudget of the team to the trimmed parameter text, after checking that Val reads
    ''' it as 0 to 125000000 inclusive; 125000001 is refused.
    ''' </summary>
    Public Function SetTeamBudget(ParameterList() As String) As Boolean
        Try
            Dim namesontrasliterated As String = ParameterList(0)
            Dim newvalue As String = ParameterList(1)
            Dim team As New i68FifaTeam
            If Not team.Search(namesontrasliterated) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            newvalue = Trim(newvalue)
            If Val(newvalue) < 0 Or Val(newvalue) > 125000000 Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("valore non accettabile")
                Else
                    i68FifaForm.Logger.WriteLine("invalid value")
                End If
                Return False
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamid=" & team.ID.ToString
            If dv.Count > 0 Then
                dv(0)("transferbudget") = newvalue
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teams").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets the team's domestic and international prestige, as SetTeamBudget sets its budget.
    ''' </summary>
    Public Function SetTeamPrestige(ParameterList() As String) As Boolean
        Try
            Dim team As New i68FifaTeam
            If Not team.Search(ParameterList(0)) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamid=" & team.ID.ToString
            If dv.Count > 0 Then
                ' Both values are only trimmed, not checked for range or number, and are stored as
                ' text; only the team lookup can make the command fail.
                dv(0)("domesticprestige") = Trim(ParameterList(1))
                dv(0)("internationalprestige") = Trim(ParameterList(2))
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("teams").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets firstname and surname in a team's manager row, or creates a row with teamid and both
    ''' names when the team has none. A name longer than 26 characters is cut with GetShorted;
    ''' otherwise an empty or numeric name or surname is refused. It serves both SetTeamManager and
    ''' SetManagerNames.
    ''' </summary>
    Public Function SetTeamManager(ParameterList() As String) As Boolean
        Try
            Dim namesontrasliterated As String = ParameterList(0)
            Dim newvaluename As String = ParameterList(1)
            Dim newvaluesurname As String = ParameterList(2)
            Dim team As New i68FifaTeam
            If Not team.Search(namesontrasliterated) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If
            ' Only the first name is trimmed before its length test; the surname is tested as
            ' given.
            newvaluename = Trim(newvaluename)
            If Len(newvaluename) > 26 Then
                newvaluename = i68Utilities.GetShorted(newvaluename, 26)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("abbreviato nome perché troppo lungo")
                Else
                    i68FifaForm.Logger.WriteLine("name shortened because too long")
                End If
            Else
                If Len(newvaluesurname) > 26 Then
                    newvaluesurname = i68Utilities.GetShorted(newvaluesurname, 26)
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("abbreviato conome perché troppo lungo")
                    Else
                        i68FifaForm.Logger.WriteLine("surname shortened because too long")
                    End If
                Else
                    If newvaluename = "" Or IsNumeric(newvaluename) Then
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            i68FifaForm.Logger.WriteLine("nome invalido")
                        Else
                            i68FifaForm.Logger.WriteLine("invalid name")
                        End If
                        Return False
                    End If
                    If newvaluesurname = "" Or IsNumeric(newvaluesurname) Then
                        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                            i68FifaForm.Logger.WriteLine("cognome invalido")
                        Else
                            i68FifaForm.Logger.WriteLine("invalid surname")
                        End If
                        Return False
                    End If
                End If
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("manager").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamid=" & team.ID.ToString
            If dv.Count > 0 Then
                dv(0)("firstname") = newvaluename
                dv(0)("surname") = newvaluesurname
            Else
                Dim newmanager As DataRow = servicetable.DataTable.NewRow
                newmanager("teamid") = team.ID
                newmanager("firstname") = newvaluename
                newmanager("surname") = newvaluesurname
                servicetable.DataTable.Rows.Add(newmanager)
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("manager").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Stores a custom stadium name for a team in stadiumassignments. It updates the team's first
    ''' row or adds a row with teamid and the name, and it serves both SetTeamStadiumName and
    ''' SetStadiumName.
    ''' </summary>
    Public Function SetTeamStadiumName(ParameterList() As String) As Boolean
        Try
            Dim swtname As String = ParameterList(0)
            Dim stadiumname As String = ParameterList(1)

            Dim team As New i68FifaTeam()
            If Not team.Search(swtname) Then
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("squadra non riconoscuta o inesistente")
                Else
                    i68FifaForm.Logger.WriteLine("team not found")
                End If
                Return False
            End If

            stadiumname = Trim(stadiumname)
            ' The limit here is 28, while RepairStadiumAssignments cuts names above 26, so a
            ' 28-character name stored now is shortened by a later repair.
            If Len(stadiumname) > 28 Then
                stadiumname = i68Utilities.GetShorted(stadiumname, 28)
                If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                    i68FifaForm.Logger.WriteLine("abbreviato nome stadio perché troppo lungo")
                Else
                    i68FifaForm.Logger.WriteLine("stadium name shortened because too long")
                End If
            Else
                ' IsNumeric refuses names such as 1234 that read as numbers, and the empty test
                ' also catches a parameter that held only blanks before trimming.
                If stadiumname = "" Or IsNumeric(stadiumname) Then
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine("nome stadio invalido")
                    Else
                        i68FifaForm.Logger.WriteLine("invalid stadium name")
                    End If
                    Return False
                End If
            End If
            Dim servicetable As New i68FifaTable
            servicetable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiumassignments").ConvertToDataTable()
            Dim dv As New DataView(servicetable.DataTable)
            dv.Sort = "teamid"
            dv.RowStateFilter = DataViewRowState.CurrentRows
            dv.RowFilter = "teamid=" & team.ID.ToString
            If dv.Count > 0 Then
                dv(0)("stadiumcustomname") = stadiumname
            Else
                Dim newstadiumnameassignment As DataRow = servicetable.DataTable.NewRow
                newstadiumnameassignment("teamid") = team.ID
                newstadiumnameassignment("stadiumcustomname") = stadiumname
                servicetable.DataTable.Rows.Add(newstadiumnameassignment)
            End If
            servicetable.DataTable.AcceptChanges()
            i68FifaManager.MainDatabase.GetTable("stadiumassignments").ConvertFromDataTable(servicetable.DataTable)
            i68FifaManager.IsMainDBChanged = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Merges an imported table into the local database. Rows match on the key column alone, and
    ''' the key value goes quoted into the filter, so a string key such as stringid matches too.
    ''' </summary>
    Public Function MergeLocalTable(ByVal servicetable As i68FifaTable, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As String
        ' FindKeyColumn on the imported table decides which column rows are matched on; without
        ' one, nothing is merged.
        Dim keycolumn As String = servicetable.FindKeyColumn()
        If IsNothing(keycolumn) Then Return False
        Dim idcolumn As String = servicetable.FindIDColumn()
        ' The id column only labels log lines, so when the table has none the key appears twice in
        ' each line.
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        ' Imported rows are processed in key order; Select with an empty filter returns all of
        ' them.
        Dim originals() As DataRow = servicetable.DataTable.Select("", keycolumn)
        Dim target As New i68FifaTable
        ' The target is the local-database table with the same TableName as the imported one.
        target.DataTable = i68FifaManager.LocalDatabase.GetTable(servicetable.DataTable.TableName).ConvertToDataTable()
        Dim targetdataview As New DataView(target.DataTable)
        targetdataview.Sort = keycolumn
        For Each original As DataRow In originals
            targetdataview.RowFilter = keycolumn & " = '" & original(keycolumn) & "'"
            targetdataview.RowStateFilter = DataViewRowState.CurrentRows
            ' Each imported row gets its own filter, and RowStateFilter hides rows marked deleted,
            ' so a count of zero means the key is new to the target.
            If targetdataview.Count < 1 Then
                'not found, must add it
                If canadd Then
                    ' The key is absent from the target, so the new row keeps it.
                    Dim newrecord As DataRow = target.DataTable.NewRow
                    For Each column As DataColumn In target.DataTable.Columns
                        Try
                            newrecord(column.ColumnName) = original(column.ColumnName)
                        Catch ex As Exception
                            ' When the imported table lacks a column, the value is taken from the
                            ' first target row, which needs the target to hold at least one row.
                            newrecord(column.ColumnName) = target.DataTable.Rows(0)(column.ColumnName)
                        End Try
                    Next
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine(newrecord(idcolumn) & "-" & newrecord(keycolumn) & ": record aggiunto")
                    Else
                        i68FifaForm.Logger.WriteLine(newrecord(idcolumn) & "-" & newrecord(keycolumn) & ": record added")
                    End If
                    target.DataTable.Rows.Add(newrecord)
                End If
            Else
                ' Overwrite copies every column except the key. Columns the import lacks are
                ' skipped silently and keep their old values.
                If canoverwrite Then
                    Dim targetrecord As DataRow = targetdataview(0).Row
                    For Each column As DataColumn In target.DataTable.Columns
                        If column.ColumnName = keycolumn Then
                            Continue For
                        End If
                        Try
                            targetrecord(column.ColumnName) = original(column.ColumnName)
                        Catch ex As Exception
                        End Try
                    Next
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine(targetrecord(idcolumn) & "-" & targetrecord(keycolumn) & ": record aggiornato")
                    Else
                        i68FifaForm.Logger.WriteLine(targetrecord(idcolumn) & "-" & targetrecord(keycolumn) & ": record updated")
                    End If
                End If
            End If
        Next
        ' Added and updated rows are committed and handed back in one call, even when neither flag
        ' allowed any change.
        target.DataTable.AcceptChanges()
        i68FifaManager.LocalDatabase.GetTable(target.DataTable.TableName).ConvertFromDataTable(target.DataTable)
        Return True
    End Function
    ''' <summary>
    ''' Derives the key, id, comparable columns and first usable id from the table itself and passes
    ''' the first three comparable column names to the full overload. FindComparableColumns must
    ''' return at least three entries, and any entry that is Nothing is left out of the matching.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As Boolean
        Dim keycolumn As String = table.FindKeyColumn()
        If IsNothing(keycolumn) Then Return False
        Dim comparedcolumns() As String = table.FindComparableColumns()
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Dim firstusableid As Integer = table.FindFirstUsableID()
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, comparedcolumns(0), comparedcolumns(1), comparedcolumns(2), canadd, canoverwrite)
    End Function
    ''' <summary>
    ''' Same as above, but the caller supplies the first usable id and no compared columns are
    ''' passed, so rows match on the key alone.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal canadd As Boolean, ByVal canoverwrite As Boolean, ByVal firstusableid As Integer) As Boolean
        Dim keycolumn As String = table.FindKeyColumn()
        If IsNothing(keycolumn) Then Return False
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, Nothing, Nothing, Nothing, canadd, canoverwrite)
    End Function

    ''' <summary>
    ''' The caller names the key column, and matching uses it alone; the id column and first usable
    ''' id are derived from the table.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal keycolumn As String, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As Boolean
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Dim firstusableid As Integer = table.FindFirstUsableID()
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, Nothing, Nothing, Nothing, canadd, canoverwrite)
    End Function
    ''' <summary>
    ''' Matches on the given key plus one compared column, with id column and first usable id taken
    ''' from the table.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal keycolumn As String, ByVal comparedcolumn1 As String, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As Boolean
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Dim firstusableid As Integer = table.FindFirstUsableID()
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, comparedcolumn1, Nothing, Nothing, canadd, canoverwrite)
    End Function
    ''' <summary>
    ''' Matches on the given key plus two compared columns.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal keycolumn As String, ByVal comparedcolumn1 As String, ByVal comparedcolumn2 As String, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As String
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Dim firstusableid As Integer = table.FindFirstUsableID()
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, comparedcolumn1, comparedcolumn2, Nothing, canadd, canoverwrite)
    End Function
    ''' <summary>
    ''' Matches on the given key plus three compared columns.
    ''' </summary>
    Public Function MergeTable(ByVal table As i68FifaTable, ByVal keycolumn As String, ByVal comparedcolumn1 As String, ByVal comparedcolumn2 As String, ByVal comparedcolumn3 As String, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As String
        Dim idcolumn As String = table.FindIDColumn()
        If IsNothing(idcolumn) Then idcolumn = keycolumn
        Dim firstusableid As Integer = table.FindFirstUsableID()
        Return MergeTable(table.DataTable, keycolumn, idcolumn, firstusableid, comparedcolumn1, comparedcolumn2, comparedcolumn3, canadd, canoverwrite)
    End Function

    ''' <summary>
    ''' Merges the imported DataTable into the main-database table of the same name. A row counts as
    ''' present when the key and every compared column that is not Nothing are equal. With
    ''' canoverwrite, a present row is overwritten except for id and key; with canadd, an absent row
    ''' is added. lastoriginalid is the counter from which fresh ids are sought when an added row's
    ''' id is already taken.
    ''' </summary>
    Public Function MergeTable(ByVal servicetable As DataTable, ByVal keycolumn As String, ByVal idcolumn As String, ByVal lastoriginalid As Integer, ByVal comparedcolumn1 As String, ByVal comparedcolumn2 As String, ByVal comparedcolumn3 As String, ByVal canadd As Boolean, ByVal canoverwrite As Boolean) As String
        Dim id As Integer = lastoriginalid
        Dim newrecordid As Integer = 0
        ' Imported rows are processed in id order, so lower ids claim their own value before later
        ' clashes need fresh ones.
        Dim originals() As DataRow = servicetable.Select("", idcolumn)
        Dim target As New i68FifaTable
        target.DataTable = i68FifaManager.MainDatabase.GetTable(servicetable.TableName).ConvertToDataTable()
        Dim tdv As New DataView(target.DataTable)
        tdv.Sort = idcolumn
        For Each original As DataRow In originals
            ' Pumps pending window messages once per row, so the form stays responsive during a
            ' long merge.
            Application.DoEvents()
            ' The branches cover every combination of set compared columns, and columns that are
            ' Nothing are left out of the filter. Values are joined in without quotes, so they are
            ' read as numbers or expressions, unlike the quoted key in MergeLocalTable.
            If Not IsNothing(comparedcolumn1) And Not IsNothing(comparedcolumn2) And Not IsNothing(comparedcolumn3) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn1 & " = " & original(comparedcolumn1) & " and " & comparedcolumn2 & " = " & original(comparedcolumn2) & " and " & comparedcolumn3 & " = " & original(comparedcolumn3)
            ElseIf Not IsNothing(comparedcolumn1) And Not IsNothing(comparedcolumn2) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn1 & " = " & original(comparedcolumn1) & " and " & comparedcolumn2 & " = " & original(comparedcolumn2)
            ElseIf Not IsNothing(comparedcolumn2) And Not IsNothing(comparedcolumn3) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn2 & " = " & original(comparedcolumn2) & " and " & comparedcolumn3 & " = " & original(comparedcolumn3)
            ElseIf Not IsNothing(comparedcolumn1) And Not IsNothing(comparedcolumn3) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn1 & " = " & original(comparedcolumn1) & " and " & comparedcolumn3 & " = " & original(comparedcolumn3)
            ElseIf Not IsNothing(comparedcolumn1) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn1 & " = " & original(comparedcolumn1)
            ElseIf Not IsNothing(comparedcolumn2) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn2 & " = " & original(comparedcolumn2)
            ElseIf Not IsNothing(comparedcolumn3) Then
                tdv.RowFilter = keycolumn & " = " & original(keycolumn) & " and " & comparedcolumn3 & " = " & original(comparedcolumn3)
            Else
                tdv.RowFilter = keycolumn & " = " & original(keycolumn)
            End If

            ' Rows marked deleted are excluded, and no match means the imported row is treated as
            ' new.
            tdv.RowStateFilter = DataViewRowState.CurrentRows
            If tdv.Count < 1 Then
                'not found, must add it
                If canadd Then
                    Dim tdv2 As New DataView(target.DataTable)
                    tdv2.Sort = idcolumn
                    Dim index As Integer = 0
                    ' Find on the id-sorted view returns a row index, or -1 when absent. Example:
                    ' with lastoriginalid 500, an imported id 12 that is already used, and 501 and
                    ' 502 also used, id advances to 503, which is free and becomes the new id.
                    index = tdv2.Find(original(idcolumn))
                    If index >= 0 Then
                        index = 0
                        While index >= 0
                            ' id is not reset between rows, so the next clash resumes searching
                            ' after the last id handed out. tdv2 is built afresh for each added
                            ' row, so rows added earlier in the run already count as taken.
                            id += 1
                            index = tdv2.Find(id)
                        End While
                        newrecordid = id
                    Else
                        ' A free imported id is kept as it is, so original ids survive wherever
                        ' they do not clash.
                        newrecordid = original(idcolumn)
                    End If
                    Dim newrecord As DataRow = target.DataTable.NewRow
                    For Each column As DataColumn In target.DataTable.Columns
                        Try
                            If column.ColumnName = idcolumn Then
                                newrecord(column.ColumnName) = newrecordid
                            Else
                                newrecord(column.ColumnName) = original(column.ColumnName)
                            End If
                        Catch ex As Exception
                            ' Missing columns take the first target row's value, as in
                            ' MergeLocalTable, which again needs a non-empty target.
                            newrecord(column.ColumnName) = target.DataTable.Rows(0)(column.ColumnName)
                        End Try
                    Next
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine(newrecord(idcolumn) & "-" & newrecord(keycolumn) & ": record aggiunto")
                    Else
                        i68FifaForm.Logger.WriteLine(newrecord(idcolumn) & "-" & newrecord(keycolumn) & ": record added")
                    End If
                    target.DataTable.Rows.Add(newrecord)
                End If
            Else
                If canoverwrite Then
                    Dim found As DataRow = tdv(0).Row
                    For Each column As DataColumn In target.DataTable.Columns
                        If column.ColumnName = idcolumn Then
                            Continue For
                        ElseIf column.ColumnName = keycolumn Then
                            Continue For
                        End If
                        ' A column the import lacks is left as it was.
                        Try
                            found(column.ColumnName) = original(column.ColumnName)
                        Catch ex As Exception
                        End Try
                    Next
                    If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
                        i68FifaForm.Logger.WriteLine(found(idcolumn) & "-" & found(keycolumn) & ": record aggiornato")
                    Else
                        i68FifaForm.Logger.WriteLine(found(idcolumn) & "-" & found(keycolumn) & ": record updated")
                    End If
                End If
            End If
        Next
        ' Committed and handed back once, after all imported rows have been processed.
        target.DataTable.AcceptChanges()
        i68FifaManager.MainDatabase.GetTable(target.DataTable.TableName).ConvertFromDataTable(target.DataTable)
        Return True
    End Function

    ''' <summary>
    ''' One parsed script line. TextLine holds the line, cut after the closing parenthesis by
    ''' ParseTextLine, while CommandName and ParameterList hold its parts. The Is...Command flags
    ''' are set only by the parameterless constructor.
    ''' </summary>
    Public Class i68Command
        Public Property CommandName As String
        Public Property IsCMCommand As Boolean
        Public Property IsIniCommand As Boolean
        Public Property IsLocalDBCommand As Boolean
        Public Property IsMainDBCommand As Boolean
        Public Property IsRevModCommand As Boolean
        Public Property ParameterList As String()
        Public Property TextLine As String
        Public Sub New()
            IsCMCommand = False
            IsIniCommand = False
            IsLocalDBCommand = False
            IsMainDBCommand = False
            IsRevModCommand = False
        End Sub
        Public Sub New(ByVal line As String)
            Me.TextLine = line
        End Sub
        ''' <summary>
        ''' Parses the line, then looks for a table entry whose name and parameter count both match.
        ''' Any exception, such as one raised by a malformed line, is caught and reported as not
        ''' found, so Check does not raise. ParseTextLine stores its results on the object, so Check
        ''' also fills CommandName and ParameterList for Run.
        ''' </summary>
        Public Function Check() As Boolean
            Dim found As Boolean = False
            Try
                If ParseTextLine() Then
                    Dim pcount As Integer
                    ' An empty parameter list counts as 0, which matches entries such as
                    ' RepairStadiumAssignments.
                    If Not IsNothing(ParameterList) Then pcount = ParameterList.Count Else pcount = 0
                    For Each comm As Command In i68FifaScript.AvailableCommands
                        If comm.Name = CommandName And comm.ParametersCount = pcount Then
                            found = True
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                Return found
            End Try
            Return found
        End Function
        ''' <summary>
        ''' Splits a line of the form Name(a, b, c) into CommandName and ParameterList. Blank lines
        ''' and lines starting with * or // are treated as comments, and a line without both
        ''' parentheses is refused. Example: SetTeamBudget( X , 1000 ) rest gives CommandName
        ''' SetTeamBudget, parameters X and 1000, and TextLine cut to SetTeamBudget( X , 1000 ).
        ''' </summary>
        Public Function ParseTextLine() As Boolean
            Dim params As String = ""
            If TextLine = "" Then Return False
            If TextLine.StartsWith("*") Then Return False
            If TextLine.StartsWith("//") Then Return False
            ' InStr is 1-based and returns 0 when absent. The first ( and the first ) are used, so
            ' a parameter cannot contain ), and commas always split, so no parameter can contain a
            ' comma.
            Dim index1 As Integer = InStr(TextLine, "(")
            Dim index2 As Integer = InStr(TextLine, ")")
            If Not (index1 = 0 Or index2 = 0) Then
                ' The name is the text before ( with trailing blanks removed. Leading blanks stay,
                ' so an indented line fails the name match in Check.
                CommandName = RTrim(Left(TextLine, index1 - 1))
                ' If ) comes before (, the length is negative and Mid raises; Check catches this
                ' and reports the line as invalid.
                params = Mid(TextLine, index1 + 1, index2 - index1 - 1)
                ' Empty parentheses leave ParameterList as Nothing rather than an empty array.
                If Not params = "" Then ParameterList = Split(params, ",")
                TextLine = Left(TextLine, index2)
                If Not IsNothing(ParameterList) Then
                    For index As Integer = 0 To ParameterList.Count - 1
                        ' Blanks around each parameter are stripped, so a, b and a ,b give the
                        ' same values.
                        ParameterList(index) = LTrim(ParameterList(index))
                        ParameterList(index) = RTrim(ParameterList(index))
                    Next
                End If
            Else
                Return False
            End If
            Return True
        End Function
    End Class

    Public Property File As System.IO.FileInfo
    ''' <summary>
    ''' Filled by Load and read by Run.
    ''' </summary>
    Public Property CommandList As List(Of i68Command)
End Class
