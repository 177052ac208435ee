''' <summary>
''' Resolves a league from user text against the "LanguageStrings" table of the local database.
''' Search first reads the text as a league number, then as part of a league name, and on success
''' fills ID and LocalDBName. DBName is never set here.
''' </summary>
Public Class i68FifaLeague
    Public Property DBName As String
    Public Property LocalDBName As String
    Public Property ID As Integer

    Public Function Search(league As String) As Boolean
        If Not SearchbyID(league) Then
            If Not SearchbyPartofName(league) Then
                Return False
            End If
        End If

        Return True
    End Function

    Private Function SearchbyID(id As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.LocalDataBase.GetTable("LanguageStrings").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "stringid"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' The key is built from the number. For example, "5" looks up "LeagueName_Abbr15_5". Text
        ' that is not a number goes on to the name search.
        dv.RowFilter = "stringid='LeagueName_Abbr15_" & CInt(Val(id)) & "'"

        ' The IsNumeric check rejects input such as "5abc", which Val would otherwise read as 5.
        If dv.Count = 0 OrElse Not IsNumeric(id) Then
            Return False
        End If

        Me.ID = CInt(id)
        Me.LocalDBName = dv(0)("sourcetext")
        Return True
    End Function

    Private Function SearchbyPartofName(name As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.LocalDataBase.GetTable("LanguageStrings").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "sourcetext"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' Doubling single quotes keeps names that contain an apostrophe valid in the filter. The
        ' text may appear anywhere in sourcetext, but only league abbreviation keys count.
        dv.RowFilter = "sourcetext LIKE '%" & Replace(name, "'", "''") & "%' AND stringid LIKE '%LeagueName_Abbr15%'"

        Dim found As Boolean = False
        ' Only a unique hit is accepted, so a fragment shared by two leagues finds nothing.
        If dv.Count = 1 Then
            Me.LocalDBName = dv(0)("sourcetext")

            Dim stringId As String = dv(0)("stringid")
            ' For "LeagueName_Abbr15_13" the length is 20 minus the 18-character prefix, which
            ' leaves 2, so "13" is read and ID becomes 13.
            Dim suffixLength As Integer = Len(stringId) - Len("LeagueName_Abbr15_")
            Me.ID = Val(Microsoft.VisualBasic.Right(stringId, suffixLength))
            found = True
        End If

        Return found
    End Function

End Class
