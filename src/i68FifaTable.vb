' Wraps a DataTable that is filled from, or checked against, a tab-separated UTF-16 text file, and
' answers per-table questions by matching the lowercased table name against fixed lists. Load
' builds the columns from the file's header and names the table after the file. Import instead
' requires the header to match the existing columns and refills the rows, putting the old rows
' back on failure. Both pass each line through ReadCSVLine, which splits on tabs and decodes
' escaped characters. IsMergeable, IsLocalDBTableFile and Merge then decide whether and where the
' table is merged into the databases held by i68FifaManager, and SearchFreeId finds the next
' unused number in a column.
Imports System.Text
Imports System.IO

''' <summary>
''' DataTable is created empty in the constructor. TableFile is optional; when it is set, its name
''' without extension is used instead of DataTable.TableName by the database lookups and by
''' IsMergeable.
''' </summary>
Public Class i68FifaTable

    Public Sub New()
        DataTable = New DataTable
    End Sub

    Public Property DataTable As DataTable

    Public Property TableFile As FileInfo

    ''' <summary>
    ''' Always returns a three-element array. Only teamkits gets column names, in the first two
    ''' slots. Every other slot, and every slot for any other table, is Nothing.
    ''' </summary>
    Public Function FindComparableColumns() As String()
        Dim ComparableColumns(2) As String
        Select Case DataTable.TableName.ToLower
            Case "teamkits"
                ComparableColumns(0) = "teamkittypetechid"
                ComparableColumns(1) = "year"
                ComparableColumns(2) = Nothing
            Case Else
                ComparableColumns(0) = Nothing
                ComparableColumns(1) = Nothing
                ComparableColumns(2) = Nothing
        End Select
        Return ComparableColumns
    End Function

    ''' <summary>
    ''' Returns a fixed starting number for the listed tables and 0 for any other table. The match
    ''' uses the lowercased table name, so the table name's case does not matter.
    ''' </summary>
    Public Function FindFirstUsableID() As Integer
        Dim FirstUsableID As Integer = 0
        Select Case DataTable.TableName.ToLower
            Case "referee"
                FirstUsableID = 380
            Case "formations"
                FirstUsableID = 664
            Case "teamkits"
                FirstUsableID = 633
            Case "teamballs"
                FirstUsableID = 192
            Case "playernames"
                FirstUsableID = 33000
            Case "leagueteamlinks"
                FirstUsableID = 632
            Case "trainingteamplayernames"
                FirstUsableID = 33
            Case "career_lastnames"
                FirstUsableID = 494
            Case "career_firstnames"
                FirstUsableID = 417
            Case "career_commonnames"
                FirstUsableID = 163
        End Select
        Return FirstUsableID
    End Function

    ''' <summary>
    ''' Returns Nothing for any table not listed, so callers must handle the case where there is no
    ''' ID column.
    ''' </summary>
    Public Function FindIDColumn() As String
        Dim IDColumn As String = Nothing
        Select Case DataTable.TableName.ToLower
            Case "teamkits"
                IDColumn = "teamkitid"
            Case "teamplayerlinks"
                IDColumn = "artificialkey"
            Case "leagueteamlinks"
                IDColumn = "artificialkey"
        End Select
        Return IDColumn
    End Function

    ''' <summary>
    ''' Maps each known table to one column name, and unlisted tables get Nothing. Several tables
    ''' share the same column name, such as teamid.
    ''' </summary>
    Public Function FindKeyColumn() As String
        Dim KeyColumn As String = Nothing
        Select Case DataTable.TableName.ToLower
            Case "languagestrings"
                KeyColumn = "stringid"
            Case "rivals"
                KeyColumn = "teamid"
            Case "referee"
                KeyColumn = "refereeid"
            Case "previousteam"
                KeyColumn = "playerid"
            Case "leaguerefereelinks"
                KeyColumn = "refereeid"
            Case "playerloans"
                KeyColumn = "playerid"
            Case "playerboots"
                KeyColumn = "shoetype"
            Case "player_grudgelove"
                KeyColumn = "playerid"
            Case "manager"
                KeyColumn = "teamid"
            Case "editedplayernames"
                KeyColumn = "playerid"
            Case "customformations"
                KeyColumn = "teamid"
            Case "competition"
                KeyColumn = "competitionid"
            Case "teamsheetanalysis"
                KeyColumn = "playerid"
            Case "matchintensity"
                KeyColumn = "scorediff"
            Case "stadiumassignments"
                KeyColumn = "teamid"
            Case "career_youthplayerattributes"
                KeyColumn = "playertype"
            Case "career_regenplayerattributes"
                KeyColumn = "playerposgroup"
            Case "career_namesgroups"
                KeyColumn = "nationality"
            Case "nations"
                KeyColumn = "nationid"
            Case "stadiums"
                KeyColumn = "stadiumid"
            Case "formations"
                KeyColumn = "formationid"
            Case "teamstadiumlinks"
                KeyColumn = "teamid"
            Case "teams"
                KeyColumn = "teamid"
            Case "teamplayerlinks"
                KeyColumn = "playerid"
            Case "teamkits"
                KeyColumn = "teamtechid"
            Case "teamballs"
                KeyColumn = "ballid"
            Case "players"
                KeyColumn = "playerid"
            Case "playernames"
                KeyColumn = "nameid"
            Case "leagueteamlinks"
                KeyColumn = "teamid"
            Case "leagues"
                KeyColumn = "leagueid"
            Case "trainingteamplayers"
                KeyColumn = "playerid"
            Case "trainingteamplayernames"
                KeyColumn = "nameid"
            Case "trainingteamplayerlinks"
                KeyColumn = "playerid"
            Case "defaultteamdata"
                KeyColumn = "teamid"
            Case "default_teamsheets"
                KeyColumn = "teamid"
            Case "career_firstnames"
                KeyColumn = "firstnameid"
            Case "career_lastnames"
                KeyColumn = "lastnameid"
            Case "career_firstnames"
                KeyColumn = "firstnameid"
            Case "career_commonnames"
                KeyColumn = "commonnameid"

        End Select
        Return KeyColumn
    End Function

    ''' <summary>
    ''' Refills a table whose columns already exist. The header must have exactly as many
    ''' tab-separated fields as the table has columns, and each field must equal the column name at
    ''' the same position. Otherwise the function returns False before any row is touched.
    ''' </summary>
    Public Function Import(fullfilename As String) As Boolean
        ' A failed import puts back the rows the table held before it.
        Dim OldData As DataTable = DataTable.Copy()
        Dim srImportFile As StreamReader = Nothing
        Try
            Dim usUnicode As New UnicodeEncoding()
            srImportFile = New StreamReader(fullfilename, usUnicode)

            Dim line As String = srImportFile.ReadLine()
            If Nothing Is line Then
                srImportFile.Close()
                Return False
            End If
            ' A line with k tabs holds k+1 fields; for example, a header with two tabs gives three
            ' fields.
            Dim nTokens As Integer = 1

            Dim pos As Integer = 0
            Do
                If vbTab = line.Substring(pos, 1) Then nTokens += 1
                pos += 1
            Loop Until pos >= line.Length

            If Not nTokens = DataTable.Columns.Count Then
                srImportFile.Close()
                Return False
            End If

            Dim ScriptTokens() As String

            ScriptTokens = ReadCSVLine(line, nTokens)

            ' Header fields are compared by position, and a field that came back as Nothing is
            ' skipped rather than rejected.
            For i = 0 To ScriptTokens.Length - 1
                If Not IsNothing(ScriptTokens(i)) Then
                    If ScriptTokens(i) <> DataTable.Columns(i).ColumnName Then
                        srImportFile.Close()
                        Return False
                    End If
                End If
            Next i

            ' BeginLoadData suspends notifications and constraint checks while rows are added, and
            ' EndLoadData turns them back on.
            DataTable.Clear()
            DataTable.BeginLoadData()

            While srImportFile.Peek <> -1
                line = srImportFile.ReadLine()
                Dim DataTableTokens() As String

                DataTableTokens = ReadCSVLine(line, nTokens)
                Dim DataRow As DataRow = DataTable.NewRow
                ' Each token becomes the value of the column at the same index, so the fields in
                ' every data line must follow the header's order.
                DataRow.ItemArray = DataTableTokens
                DataTable.Rows.Add(DataRow)
            End While
            DataTable.EndLoadData()

            srImportFile.Close()

            Return True
        Catch ex As Exception
            ' EndLoadData is called here as well because the failure may come after BeginLoadData,
            ' which would leave the table in loading mode.
            If Not IsNothing(srImportFile) Then srImportFile.Close()
            DataTable.Clear()
            DataTable.EndLoadData()
            DataTable.Merge(OldData)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks the table up by the file's base name when TableFile is set, otherwise by
    ''' DataTable.TableName. Returns False when the local database is not loaded or has no such
    ''' table.
    ''' </summary>
    Public Function IsLocalDBTableFile() As Boolean
        If IsNothing(i68FifaManager.LocalDatabase) Then Return False
        Dim TableName As String = ""
        If Not IsNothing(TableFile) Then
            TableName = Path.GetFileNameWithoutExtension(TableFile.Name)
        Else
            TableName = DataTable.TableName
        End If
        If Not IsNothing(i68FifaManager.LocalDatabase.GetTable(TableName)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Same lookup as IsLocalDBTableFile, but against the main database.
    ''' </summary>
    Public Function IsMainDBTableFile() As Boolean
        If IsNothing(i68FifaManager.MainDatabase) Then Return False
        Dim TableName As String = ""
        If Not IsNothing(TableFile) Then
            TableName = Path.GetFileNameWithoutExtension(TableFile.Name)
        Else
            TableName = DataTable.TableName
        End If
        If Not IsNothing(i68FifaManager.MainDatabase.GetTable(TableName)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Returns whether the table may be merged, and sets IsHighRisk to True for risky tables. It
    ''' never sets IsHighRisk back to False, so the caller must pass it in as False. Both databases
    ''' must be loaded. The explicit cases run first, so playerboots and leaguerefereelinks return
    ''' True before the prefix checks below could mark them high risk.
    ''' </summary>
    Public Function IsMergeable(ByRef IsHighRisk As Boolean) As Boolean
        If IsNothing(i68FifaManager.MainDatabase) Or IsNothing(i68FifaManager.LocalDatabase) Then Return False
        Dim TableName As String = ""
        If Not IsNothing(TableFile) Then
            TableName = Path.GetFileNameWithoutExtension(TableFile.Name)
        Else
            TableName = DataTable.TableName
        End If
        ' The name is lowercased only for this Select; the prefix checks below compare TableName
        ' as it is written.
        Select Case TableName.ToLower
            Case "version", "teamformdiff", "stories", "playerformdiff", "phisio", "fixtures", "fifagamesettings", "playerpositionzones", "factory_teams"
                Return False
            Case "trainingteamplayers", "trainingteamplayernames", "trainingteamplayerlinks"
                IsHighRisk = True
            Case "stadiums", "nations", "formations", "defaultteamdata", "default_teamsheets"
                IsHighRisk = True
            Case "playerboots", "leaguerefereelinks"
                Return True
        End Select
        ' A career table is mergeable only if its name ends in "names", and then it is high risk.
        ' For example, career_lastnames gives True with IsHighRisk set, while any other career
        ' table gives False.
        If Left(TableName, 6) = "career" Then
            If Right(TableName, 5) = "names" Then
                IsHighRisk = True
            Else
                Return False
            End If
        End If
        ' The prefix checks run in order, so a name starting with league, player or team is marked
        ' high risk and then falls through to the final True.
        If Left(TableName, 2) = "cm" Then Return False
        If Left(TableName, 6) = "create" Then Return False
        If Left(TableName, 2) = "cz" Then Return False
        If Left(TableName, 6) = "league" Then IsHighRisk = True
        If Left(TableName, 6) = "player" Then IsHighRisk = True
        If Left(TableName, 4) = "team" Then IsHighRisk = True
        If Left(TableName, 4) = "temp" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unlike Import, builds the table's columns from the header instead of checking them, so it
    ''' expects a table with no columns yet. Returns False on any exception.
    ''' </summary>
    Public Function Load(fullfilename As String) As Boolean
        Dim srImportFile As StreamReader = Nothing
        Try
            Dim usUnicode As New UnicodeEncoding()
            srImportFile = New StreamReader(fullfilename, usUnicode)

            Dim line As String = srImportFile.ReadLine()
            If Nothing Is line Then
                srImportFile.Close()
                Return False
            End If
            Dim nTokens As Integer = 1

            Dim pos As Integer = 0
            Do
                If vbTab = line.Substring(pos, 1) Then nTokens += 1
                pos += 1
            Loop Until pos >= line.Length

            Dim ScriptTokens() As String

            ScriptTokens = ReadCSVLine(line, nTokens)

            For i = 0 To ScriptTokens.Length - 1
                ' The columns are created without a type, so they hold strings, which matches the
                ' string array that each row receives.
                Dim dc As New DataColumn(ScriptTokens(i))
                DataTable.Columns.Add(dc)
            Next i
            ' The table takes the file's name, which the merge reads as the table name.
            DataTable.TableName = Path.GetFileNameWithoutExtension(fullfilename)

            ' Clear only drops rows; the columns just added stay in place.
            DataTable.Clear()
            DataTable.BeginLoadData()

            While srImportFile.Peek <> -1
                line = srImportFile.ReadLine()
                Dim DataTableTokens() As String

                DataTableTokens = ReadCSVLine(line, nTokens)
                Dim DataRow As DataRow = DataTable.NewRow
                DataRow.ItemArray = DataTableTokens
                DataTable.Rows.Add(DataRow)
            End While
            DataTable.EndLoadData()

            srImportFile.Close()

        Catch ex As Exception
            If Not IsNothing(srImportFile) Then srImportFile.Close()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Translates the mode into insert and update flags, and a mode not listed leaves both False.
    ''' The merge goes to the local database when the table name is found there, otherwise to the
    ''' main one. The matching changed flag in i68FifaManager is set only when the merge call
    ''' returns True. The return value only tells whether an exception was thrown.
    ''' </summary>
    Public Function Merge(mergingmode As i68FifaManager.MergingModes) As Boolean
        Dim inserton As Boolean = False
        Dim updateon As Boolean = False

        Select Case mergingmode
            Case i68FifaManager.MergingModes.AddOverwrite
                inserton = True
                updateon = True
            Case i68FifaManager.MergingModes.Add
                inserton = True
            Case i68FifaManager.MergingModes.Overwrite
                updateon = True
        End Select

        Dim classMerge As New i68FifaScript
        Try
            If IsLocalDBTableFile() Then
                If classMerge.MergeLocalTable(Me, inserton, updateon) Then i68FifaManager.IsLocalDBChanged = True
            Else
                If classMerge.MergeTable(Me, inserton, updateon) Then i68FifaManager.IsMainDBChanged = True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Splits a line into exactly nTokens fields at the first nTokens-1 tabs, and the last field
    ''' takes the rest of the line. Each field then has the two-character sequences \n, \r and \t
    ''' turned into a line feed, carriage return and tab. Because decoding happens after splitting,
    ''' escaped tabs do not split fields. For example, with nTokens 2, the text x\tb, a real tab,
    ''' then c gives "x", tab, "b" as the first field and "c" as the second.
    ''' </summary>
    Private Function ReadCSVLine(line As String, nTokens As Integer) As String()
        Try
            Dim tabPos As Integer
            Dim pos As Integer = 0
            Dim Token As String
            Dim ScriptTokens(nTokens - 1) As String
            For i = 0 To nTokens - 2
                ' If the line has fewer tabs than needed, IndexOf gives -1, Substring throws, and
                ' the function returns Nothing.
                tabPos = line.IndexOf(vbTab, pos)
                Token = line.Substring(pos, tabPos - pos)
                pos = tabPos + 1
                Token = Token.Replace("\n", vbLf)
                Token = Token.Replace("\r", vbCr)
                ScriptTokens(i) = Token.Replace("\t", vbTab)
            Next i
            Token = line.Substring(pos).Replace("\n", vbLf)
            Token = Token.Replace("\r", vbCr)
            Token = Token.Replace("\t", vbTab)
            ScriptTokens(nTokens - 1) = Token
            Return ScriptTokens

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first value above startid that is not present in idcolumnname. DataView.Find
    ''' requires the view to be sorted on that column, and each pass probes the next number until
    ''' Find returns -1. For example, startid 10 with rows 11 and 12 returns 13. On an exception the
    ''' function returns Nothing, which as an Integer is 0.
    ''' </summary>
    Public Function SearchFreeId(idcolumnname As String, startid As Integer) As Integer
        Dim RowIndex As Integer = 0
        Dim ID As Integer = startid
        Dim dataview As New DataView(DataTable)
        dataview.Sort = idcolumnname
        Try
            While RowIndex >= 0
                ID += 1
                RowIndex = dataview.Find(ID)
            End While
        Catch ex As Exception
            Return Nothing
        End Try
        Return ID
    End Function
End Class
