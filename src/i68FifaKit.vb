''' <summary>
''' Represents one row of the "teamkits" table in the main database. The DataRowView constructor
''' copies the kit id, team, kit type, year and lock flag, then derives FileName from team, type and
''' year. FileName is filled only there, so GetFileName must be called again if TeamID, TypeID or
''' Year change later. CheckGraphic turns FileName into a path under the game folder and reports
''' whether the game's file index or the disk has it. Both Search overloads filter a fresh copy of
''' "teamkits" and set only ID on a match, leaving the other fields as they were.
''' </summary>
Public Class i68FifaKit
    Private _ID As Integer
    Private _TeamID As Integer
    Private _TypeID As Integer
    Private _Year As Integer
    Private _IsLocked As Integer
    Private _FileName As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each column must exist in the row, and its value is converted implicitly to Integer when it
    ''' is assigned.
    ''' </summary>
    Public Sub New(ByVal Record As DataRowView)
        Me.ID = Record("teamkitid")
        Me.TeamID = Record("teamtechid")
        Me.TypeID = Record("teamkittypetechid")
        Me.Year = Record("year")
        Me.IsLocked = Record("islocked")

        ' This runs last because the name is built from the three fields set above; team 1, type
        ' 0, year 0 gives "kit_1_0_0.rx3".
        Me.FileName = GetFileName()
    End Sub

    Public Function CheckGraphic() As Boolean
        Try
            ' Versions before Fifa15 insert "\Game" between the game path and "\data"; later
            ' versions go straight to "\data\sceneassets\kit\".
            Dim file As String = i68FifaManager.GamePath & If(i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa15, "\Game", "") & "\data\sceneassets\kit\" & FileName
            Dim name As String = i68FifaManager.GetFifaName(file)

            ' The path is first mapped by GetFifaName and looked up with GetFifaFile; any
            ' non-Nothing result counts as present before the disk is checked.
            If Not IsNothing(i68FifaManager.GetFifaFile(name)) Then
                Return True
            End If


            ' The fallback is a loose file at the full path.
            If System.IO.File.Exists(file) Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function FindbyID(ByVal id As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("teamkits").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "teamkitid"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        ' Val keeps only the leading number, so "12abc" looks up 12 and text with no leading
        ' digits looks up 0.
        dv.RowFilter = "teamkitid=" & CInt(Val(id))

        If dv.Count = 0 Then
            Return False
        End If

        ' Only ID is set; TeamID, TypeID, Year and FileName are not refreshed from the row.
        Me.ID = dv(0)("teamkitid")
        Return True
    End Function

    ''' <summary>
    ''' Kit fifa file name
    ''' </summary>
    Public Function GetFileName() As String
        Try
            ' Team 5, type 1, year 2014 gives "kit_5_1_2014.rx3".
            Return "kit_" & TeamID.ToString & "_" & TypeID.ToString & "_" & Year.ToString & ".rx3"
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function Search(id As String) As Boolean
        If Not FindbyID(id) Then
            Return False
        End If

        Return True
    End Function

    Public Function Search(teamid As String, kittype As String, kityear As String) As Boolean
        Dim fifatable As New i68FifaTable
        fifatable.DataTable = i68FifaManager.MainDataBase.GetTable("teamkits").ConvertToDataTable
        Dim dv As New DataView(fifatable.DataTable)
        dv.Sort = "teamkitid"
        dv.RowStateFilter = DataViewRowState.CurrentRows


        ' All three values must match. Each goes through Val, so non-numeric input becomes 0
        ' rather than raising an error.
        dv.RowFilter = "teamtechid=" & CInt(Val(teamid)) & " and teamkittypetechid=" & CInt(Val(kittype)) & " and year=" & CInt(Val(kityear))

        If dv.Count = 0 Then
            Return False
        End If

        ' Because the view is sorted by teamkitid, dv(0) is the lowest teamkitid among the
        ' matches.
        Me.ID = dv(0)("teamkitid")
        Return True
    End Function

    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            Me._ID = value
        End Set
    End Property

    Public Property TeamID As Integer
        Get
            Return Me._TeamID
        End Get
        Set(value As Integer)
            Me._TeamID = value
        End Set
    End Property

    Public Property TypeID As Integer
        Get
            Return Me._TypeID
        End Get
        Set(value As Integer)
            Me._TypeID = value
        End Set
    End Property

    Public Property Year As Integer
        Get
            Return Me._Year
        End Get
        Set(value As Integer)
            Me._Year = value
        End Set
    End Property

    Public Property IsLocked As Integer
        Get
            Return Me._IsLocked
        End Get
        Set(value As Integer)
            Me._IsLocked = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return Me._FileName
        End Get
        Set(value As String)
            Me._FileName = value
        End Set
    End Property
End Class
