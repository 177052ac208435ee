' Turns free text into a stadium ID from the main database's "stadiums" table and builds a
' shortened "simple" form of stadium names. Search tries four lookups in a fixed order: numeric
' ID, exact name, a unique substring, then the simple name. It stops at the first one that
' succeeds, which has already written the matching stadiumid into the ID property. On failure ID
' keeps its earlier value. Each lookup loads a fresh copy of the table and sorts or filters it
' through a DataView. GetSimpleName supplies the comparison key for the last lookup.
Imports FifaLibrary
Imports System.Data
Public Class i68FifaStadium

#Region "Properties"
    Public Property DBName As String
    Public Property LocalDBName As String
    Public Property ID As Integer
    Public Property SimpleName As String
    Public Property Stadium As Stadium

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Drops initials, leading "El"/"La", articles, bracketed groups and a non-final "NEW" or "13",
    ''' then rejoins the remaining words with single spaces. For example, "A. Le Coq Arena (Old
    ''' Ground)" gives "Le Coq Arena". "A." is skipped. "(Old" prefixes the next word, so "(Ground)"
    ''' is dropped whole.
    ''' </summary>
    Public Function GetSimpleName(stadium As String) As String
        Dim result As String = Nothing
        ' Split with no delimiter breaks on spaces, so runs of spaces yield empty words; those are
        ' skipped further down.
        Dim strSplit = Split(stadium)

        Try
            For intpart As Integer = 0 To strSplit.Length - 1
                Select Case strSplit(intpart)
                    Case "A.", "B.", "C.", "D.", "E."
                        Continue For
                    Case "El", "EL"
                        ' At any later position these articles fall through to the bracket checks
                        ' and are kept.
                        If intpart = 0 Then Continue For
                    Case "F.", "FE", "G.", "H.", "I.", "J.", "K.", "L."
                        Continue For
                    Case "La", "LA"
                        If intpart = 0 Then Continue For
                    Case "M.", "N."
                        Continue For
                    Case "NEW"
                        If intpart <> strSplit.Length - 1 Then Continue For
                    Case "O.", "P.", "Q", "R", "S."
                        Continue For
                    Case "st", "St", "ST"
                        ' The rewritten "St." still goes through the remaining checks before it is
                        ' appended.
                        strSplit(intpart) = "St."
                    Case "T.", "The", "THE", "U.", "V.", "W.", "X.", "Y.", "Z."
                        Continue For
                    Case Else

                End Select

                If Left(strSplit(intpart), 1) = "(" And Right(strSplit(intpart), 1) = ")" _
                Then Continue For '(. . .)
                If Left(strSplit(intpart), 1) = "[" And Right(strSplit(intpart), 1) = "]" _
               Then Continue For '[. . .]
                If Left(strSplit(intpart), 1) = "(" Or Left(strSplit(intpart), 1) = "[" Then
                    ' Marking the following word with "(" makes it look bracketed too, so a
                    ' multi-word group is skipped one word at a time until its closing bracket.
                    If intpart < strSplit.Length - 1 Then strSplit(intpart + 1) = "(" & strSplit(intpart + 1)
                    Continue For
                End If
                If Right(strSplit(intpart), 1) = ")" Then Continue For
                If Right(strSplit(intpart), 1) = "]" Then Continue For

                If intpart <> strSplit.Length - 1 AndAlso strSplit(intpart) = "13" Then Continue For
                If strSplit(intpart) = "" Then Continue For
                result &= strSplit(intpart) & " "

            Next
        Catch ex As Exception
            Stop
        End Try

        ' Removes the trailing space left by the last append. If every word was skipped, result is
        ' still Nothing.
        result = Trim(result)

        Return result
    End Function

    Public Function Search(str As String) As Boolean
        ' Mögliche Suchen:
        ' nach ID
        ' nach ganzem Namen
        ' nach Namensbestandteil
        ' nach SimpleName

        If SearchbyID(str) Then Return True

        ' OrElse means the substring search runs only when no exact name match was found.
        If SearchbyName(str) OrElse SearchbyPartofName(str) Then Return True

        If SearchbySimpleName(str) Then Return True

        Return False
    End Function

#End Region

#Region "Private Functions"

    Private Function SearchbyID(idText As String) As Boolean

        Dim i68StadiumTable As New i68FifaTable
        i68StadiumTable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable

        Dim stadiumView As New DataView(i68StadiumTable.DataTable)
        stadiumView.Sort = "stadiumid"
        stadiumView.RowStateFilter = DataViewRowState.CurrentRows
        ' Val reads the leading number, so "12abc" filters on 12 and non-numeric text filters on
        ' 0.
        stadiumView.RowFilter = "stadiumid=" & CInt(Val(idText))
        If stadiumView.Count = 0 Then Return False

        ID = stadiumView(0)("stadiumid")
        Return True
    End Function

    Private Function SearchbyName(name As String) As Boolean

        Dim i68StadiumTable As New i68FifaTable
        i68StadiumTable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable

        Dim stadiumView As New DataView(i68StadiumTable.DataTable)
        stadiumView.Sort = "name"
        stadiumView.RowStateFilter = DataViewRowState.CurrentRows
        ' Single quotes are doubled so the name stays a valid literal inside the filter
        ' expression.
        stadiumView.RowFilter = "name='" & Replace(name, "'", "''") & "'"
        If stadiumView.Count = 0 Then Return False

        ID = stadiumView(0)("stadiumid")
        Return True

    End Function
    Private Function SearchbyPartofName(name As String) As Boolean

        Dim i68StadiumTable As New i68FifaTable
        i68StadiumTable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable

        Dim stadiumView As New DataView(i68StadiumTable.DataTable)
        stadiumView.Sort = "name"
        stadiumView.RowStateFilter = DataViewRowState.CurrentRows
        stadiumView.RowFilter = "name LIKE '%" & Replace(name, "'", "''") & "%'"

        SearchbyPartofName = False
        ' An ambiguous substring matching several stadiums counts as not found, as does no match.
        If stadiumView.Count = 1 Then
            ID = stadiumView(0)("stadiumid")
            SearchbyPartofName = True
        End If

    End Function

    Private Function SearchbySimpleName(name As String) As Boolean

        Dim i68StadiumTable As New i68FifaTable
        i68StadiumTable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable

        Dim stadiumView As New DataView(i68StadiumTable.DataTable)
        stadiumView.Sort = "name"
        stadiumView.RowStateFilter = DataViewRowState.CurrentRows

        ' Stays the result when no row matches, because the loop returns True directly on a hit.
        SearchbySimpleName = False
        If stadiumView.Count > 0 Then
            For Each rowView As DataRowView In stadiumView
                ' The input itself is not simplified, so the caller must pass text already in
                ' simple form. The comparison ignores case, and the first row in name order wins.
                If GetSimpleName(rowView("name")).ToUpper = name.ToUpper Then
                    ID = rowView("stadiumid")
                    Return True
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Writes every stadium's simple name in name order between "begin:" and ":end" markers on the
    ''' console.
    ''' </summary>
    Public Sub TestSimpleNames()
        Dim i68StadiumTable As New i68FifaTable
        i68StadiumTable.DataTable = i68FifaManager.MainDatabase.GetTable("stadiums").ConvertToDataTable

        Dim stadiumView As New DataView(i68StadiumTable.DataTable)
        stadiumView.Sort = "name"
        stadiumView.RowStateFilter = DataViewRowState.CurrentRows

        Console.WriteLine("begin:")
        If stadiumView.Count > 0 Then
            For Each rowView As DataRowView In stadiumView
                Console.WriteLine(GetSimpleName(rowView("name")))
            Next
        End If
        Console.WriteLine(":end")
    End Sub

#End Region


End Class
