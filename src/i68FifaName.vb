''' <summary>
''' Wraps one entry of the "playernames" table in the main database. Search tries the text as an
''' exact name, then as a numeric nameid, and on success sets ID and Name. FindDuplicates leaves out
''' the entry's own ID, so it should follow a successful Search. CommentaryId is not filled by this
''' code.
''' </summary>
Public Class i68FifaName
    Public Property ID As Integer
    Public Property Name As String

    Public Function FindDuplicates(name As String) As List(Of Integer)
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("playernames").ConvertToDataTable

        Dim expression As String
        expression = "name='" & Replace(name, "'", "''") & "'"
        Dim foundRows() As DataRow
        ' The match is case sensitive, so "Smith" and "smith" are not duplicates.
        fifatable.DataTable.CaseSensitive = True
        foundRows = fifatable.DataTable.Select(expression)

        Dim list As New List(Of Integer)
        For Each row As DataRow In foundRows
            ' Before any Search, ID is 0, so only a row whose nameid is 0 would be left out.
            If row("nameid") <> Me.ID Then
                list.Add(row("nameid"))
            End If
        Next

        Return list
    End Function

    Private Function FindbyID(ByVal id As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("playernames").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "nameid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        Dim nameid As Integer
        ' TryParse rejects "12abc" outright, unlike the Val-based lookups in the other classes,
        ' which would read 12.
        If Not Integer.TryParse(id, nameid) Then Return False
        dv.RowFilter = "nameid=" & nameid

        If dv.Count = 0 Then
            Return False
        End If

        Me.ID = dv(0)("nameid")
        Me.Name = dv(0)("name")
        Return True
    End Function

    Private Function FindbyName(name As String) As Integer
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("playernames").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "name"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        dv.RowFilter = "name='" & Replace(name, "'", "''") & "'"

        If dv.Count = 0 Then
            ' The Boolean results are converted to Integer for the return value, and Search
            ' converts them back to Boolean.
            Return False
        End If

        Me.ID = dv(0)("nameid")
        Me.Name = dv(0)("name")
        Return True
    End Function

    Public Function Search(str As String) As Boolean
        ' The name is tried first, so text made of digits matches a name spelled that way before
        ' it is read as a nameid.
        If Not FindbyName(str) Then
            If Not FindbyID(str) Then
                Return False
            End If
        End If

        Return True
    End Function

    Public Property CommentaryId() As Integer
End Class
