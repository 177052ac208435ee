''' <summary>
''' Represents a row of the "players" table in the main database. Search sets ID from a player
''' number or from a "Last.First" pair whose parts are resolved through i68FifaName; the
''' two-argument overload takes the names separately. GetNames needs ID to be set first. It looks up
''' the four name ids of the row and builds FullName and ShortName. GetData calls GetNames, then
''' copies the positions and the rating. Each lookup loads its own copy of the table.
''' </summary>
Public Class i68FifaPlayer

    Public Property ID() As Integer
    Public Property LastName() As String
    Public Property FirstName() As String
    Public Property CommonName() As String
    Public Property JerseyName() As String
    Public Property FullName() As String
    Public Property ShortName() As String
    Public Property BirthDate() As DateTime
    Public Property PreferredPosition1() As Integer
    Public Property PreferredPosition2() As Integer
    Public Property PreferredPosition3() As Integer
    Public Property PreferredPosition4() As Integer
    Public Property OverallRating() As Integer

    Public Function CalculateOverallRate() As Integer
        Return 0
    End Function

    Private Function FindbyID(ByVal id As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("players").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "playerid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        ' Text that is not numeric, such as "Smith.John", becomes playerid 0 here, so Search
        ' usually falls through to the name lookup.
        dv.RowFilter = "playerid=" & CInt(Val(id))

        If dv.Count = 0 Then
            Return False
        End If

        Me.ID = dv(0)("playerid")
        Return True
    End Function

    Private Function FindbyName(name As String) As Boolean
        ' "Smith.John" splits into "Smith" as the last name and "John" as the first name; input
        ' without a dot gives one part and fails.
        Dim nameParts() As String = name.Split("."c)

        If nameParts.Count < 2 Then
            Return False
        End If

        Dim lastname As New i68FifaName
        ' Each part goes through i68FifaName.Search, so a part may be either an exact name or a
        ' numeric nameid.
        If Not lastname.Search(nameParts(0)) Then
            Return False
        End If

        Dim firstname As New i68FifaName
        If Not firstname.Search(nameParts(1)) Then
            Return False
        End If

        ' Input with three or more parts is rejected here, after both name lookups have already
        ' run.
        If nameParts.Count = 3 Then
            Return False
        End If

        If nameParts.Count > 2 Then
            Return False
        End If

        Return FindbyNames(lastname, firstname)
    End Function

    Private Function FindbyNames(lastname As i68FifaName, firstname As i68FifaName) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("players").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "playerid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        dv.RowFilter = "firstnameid=" & firstname.ID.ToString & " and lastnameid=" & lastname.ID.ToString

        If dv.Count = 0 Then
            Return False
        End If

        ' If two players share the same first and last name ids, the search fails instead of
        ' choosing one.
        If dv.Count > 1 Then
            Return False
        End If

        Me.ID = dv(0)("playerid")
        ' Last name "Smith" and first name "John" give "Smith John" and "Smith J.".
        Me.FullName = lastname.Name & " " & firstname.Name
        Me.ShortName = lastname.Name & " " & Microsoft.VisualBasic.Left(firstname.Name, 1) & "."
        Return True
    End Function

    Public Function GetData() As Boolean
        ' Names are loaded first; if the player row is missing, nothing else is read.
        If Not GetNames() Then
            Return False
        End If

        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("players").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "playerid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        dv.RowFilter = "playerid=" & Me.ID

        If dv.Count = 0 Then
            Return False
        End If

        ' The column values are converted implicitly to Integer; a missing column raises an error
        ' instead of returning False.
        PreferredPosition1 = dv(0)("PreferredPosition1")
        PreferredPosition2 = dv(0)("PreferredPosition2")
        PreferredPosition3 = dv(0)("PreferredPosition3")
        PreferredPosition4 = dv(0)("PreferredPosition4")
        OverallRating = dv(0)("OverallRating")

        Return True
    End Function

    Public Function GetNames() As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("players").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "playerid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        dv.RowFilter = "playerid=" & Me.ID

        If dv.Count = 0 Then
            Return False
        End If

        'lastname id of player
        Dim lastname As New i68FifaName
        ' The numeric id is passed as text, so Search tries it as an exact name before reading it
        ' as a nameid. Its result is not checked; on a miss Name stays Nothing, which the
        ' concatenations below treat as empty text.
        lastname.Search(dv(0)("lastnameid"))
        Me.LastName = lastname.Name

        'firstname id of player
        Dim firstname As New i68FifaName
        firstname.Search(dv(0)("firstnameid"))
        Me.FirstName = firstname.Name

        'commonname id of player
        Dim commonname As New i68FifaName
        commonname.Search(dv(0)("commonnameid"))
        Me.CommonName = commonname.Name

        'jerseyname id of player
        Dim jerseyname As New i68FifaName
        jerseyname.Search(dv(0)("jerseynameid"))
        Me.JerseyName = jerseyname.Name

        Me.FullName = Me.LastName & " " & Me.FirstName
        Me.ShortName = Me.LastName & " " & Microsoft.VisualBasic.Left(Me.FirstName, 1) & "."

        Return True
    End Function

    ''' <summary>
    ''' suche nach spieler ID oder Namen = Nachname.Vorname
    ''' </summary>
    Public Function Search(str As String) As Boolean

        ' The number is tried first, so any input that matches a playerid never reaches the name
        ' split.
        If Not FindbyID(str) Then
            If Not FindbyName(str) Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Suche nach spieler Namen
    ''' </summary>
    Public Function Search(lastname As String, firstname As String) As Boolean
        ' Neither argument is split on dots here, and each may be an exact name or a nameid.
        Dim ln As New i68FifaName
        If Not ln.Search(lastname) Then
            Return False
        End If

        Dim fn As New i68FifaName
        If Not fn.Search(firstname) Then
            Return False
        End If

        If Not FindbyNames(ln, fn) Then
            Return False
        End If

        Return True
    End Function

End Class
