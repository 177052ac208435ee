' Resolves tournament text to a numeric id and local name using the LanguageStrings table of the
' local database. Search tries the text as an id first, then falls back to a match on part of the
' name. A hit sets ID and LocalDBName; a miss leaves both unchanged.
Imports FifaLibrary


Public Class i68FifaTournament
    Public Property DBName As String
    Public Property LocalDBName As String
    Public Property ID As Integer

    Private Function SearchbyID(ByVal idText As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable
        Dim DV As New DataView(fifatable.DataTable)

        DV.Sort = "stringid"
        DV.RowStateFilter = DataViewRowState.CurrentRows
        ' Only a numeric text counts as an id; any other text goes on to the name search.
        DV.RowFilter = "stringid='TrophyName_Abbr15_" & CInt(Val(idText)) & "'"
        ' Val lets text such as "7x" still query id 7, so the IsNumeric check is what rejects it.
        If DV.Count = 0 OrElse Not IsNumeric(idText) Then
            Return False
        Else
            ID = idText
            LocalDBName = DV(0)("sourcetext")
            Return True
        End If
    End Function

    Private Function SearchbyPartofName(ByVal name As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.LocalDatabase.GetTable("LanguageStrings").ConvertToDataTable
        Dim DV As New DataView(fifatable.DataTable)
        Dim TKID As String
        Dim SuffixLength As Integer
        DV.Sort = "sourcetext"
        DV.RowStateFilter = DataViewRowState.CurrentRows
        DV.RowFilter = "sourcetext LIKE '%" & Replace(name, "'", "''") & "%' AND stringid LIKE '%TrophyName_Abbr15%'"
        SearchbyPartofName = False

        ' Only one match succeeds; no match or several ambiguous matches return False.
        If DV.Count = 1 Then
            LocalDBName = DV(0)("sourcetext")
            TKID = DV(0)("stringid")
            ' The id follows the 18-character prefix, so "TrophyName_Abbr15_20" (20 characters)
            ' leaves a 2-character suffix and gives ID 20.
            SuffixLength = Len(TKID) - Len("TrophyName_Abbr15_")
            ID = Val(Right(TKID, SuffixLength))
            Return True
        End If

    End Function
    Public Function Search(ByVal tournament As String) As Boolean
        Return If(SearchbyID(tournament), True, SearchbyPartofName(tournament))
    End Function
End Class
