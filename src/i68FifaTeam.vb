''' <summary>
''' Hilfsklasse, um Teams zu durchsuchen und zu getten
''' </summary>
Public Class i68FifaTeam

    Public Property DBName As String
    Public Property ID As Integer
    Public Property LocalDBName As String
    Public Property SimpleName As String

    ''' <summary>
    ''' Liga des Teams finden
    ''' </summary>
    Function GetLeague() As String
        ' Returns Nothing when the team has no row in leagueteamlinks. Otherwise it returns that
        ' row's leagueid, converted to String. ID is 0 on a new instance, so one of the searches
        ' should set it before this call.
        Dim ret As String = Nothing

        Dim leaguetable As New i68FifaTable
        ' The whole leagueteamlinks table is fetched and converted on every call, then narrowed by
        ' the view, so repeated calls repeat that work.
        leaguetable.DataTable = i68FifaManager.MainDatabase.GetTable("leagueteamlinks").ConvertToDataTable()

        Dim dv As New DataView(leaguetable.DataTable)
        dv.Sort = "teamid"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' The filter reads, for example, "teamid=21" for ID 21. When the team has several link
        ' rows, only the first row of the view is used.
        dv.RowFilter = "teamid=" & Me.ID.ToString

        If dv.Count > 0 Then ret = dv(0).Item("leagueid")

        Return ret
    End Function

    ''' <summary>
    ''' Builds a short team name by splitting on single spaces and walking the words from left to
    ''' right. The Select Case drops club-type abbreviations and filler words. The later checks drop
    ''' numbers and bracketed parts and expand some abbreviations, and each word that survives is
    ''' appended with a trailing space. Matching is exact and case-sensitive, so only the spellings
    ''' listed are recognised. For example, "VfB Stuttgart" gives "Stuttgart", and "Club Brugge KV"
    ''' gives "Club Brugge" because "Club" is kept as the first word and "KV" is dropped.
    ''' </summary>
    Function GetSimpleName(ByVal name As String) As String
        Dim ret As String = Nothing
        ' Split on " " produces empty words where there are double spaces; these go through the
        ' loop and are skipped by the non-empty check before appending.
        Dim namarr As String() = Split(name, " ")

        Try
            ' Continue For skips the rest of the loop body for the current word, which is how a
            ' word is left out. A Case without Continue For lets the word go on to the checks
            ' after the Select.
            For i = 0 To namarr.Length - 1
                Select Case namarr(i)
                    ' These words are not dropped here; they continue to the numeric check and the
                    ' rest below, like any unmatched word.
                    Case "1", "1.", "1.FC", "1.F-C", "1.F-C."
                        'NOP
                    Case "A."
                        ' Single initials such as "A.", "C.", "I.", "M." and "N." are dropped like
                        ' the abbreviations.
                        Continue For
                    Case "AA", "A.A", "A.A."
                        Continue For
                    Case "AC", "A.C", "A.C."
                        Continue For
                    Case "ACF", "A.C.F", "A.C.F."
                        Continue For
                    Case "AD", "A.D", "A.D."
                        Continue For
                    Case "AF", "A.F", "A.F."
                        Continue For
                    Case "AFC", "A.F.C", "A.F.C."
                        Continue For
                    Case "AIF", "A.I.F", "A.I.F."
                        Continue For
                    Case "AJ", "A.J", "A.J."
                        Continue For
                    Case "AS", "A.S", "A.S.", "AŞ", "A.Ş", "A.Ş."
                        Continue For
                    Case "BB", "B.B", "B.B."
                        Continue For
                    Case "BC", "B.C", "B.C."
                        Continue For
                    Case "BK", "B.K", "B.K."
                        Continue For
                    Case "BSC", "B.S.C", "B.S.C."
                        Continue For
                    Case "C."
                        Continue For
                    Case "CA", "C.A", "C.A."
                        Continue For
                    Case "CT"
                        Continue For
                    Case "calcio", "Calcio", "CALCIO"
                        Continue For
                    Case "CD", "C.D", "C.D."
                        Continue For
                    Case "CF", "C.F", "C.F."
                        Continue For
                    Case "CFC", "C.F.C", "C.F.C."
                        Continue For
                    Case "CFP", "C.F.P", "C.F.P."
                        Continue For
                    Case "CE", "C.E", "C.E."
                        Continue For
                    Case "club", "Club", "CLUB"
                        ' "Club" is dropped only after the first word. As the first word it
                        ' continues to the later checks, where it is dropped if the next word is
                        ' "Unión" and kept otherwise.
                        If i > 0 Then Continue For
                    Case "CS", "C.S", "C.S."
                        Continue For
                    Case "CSD", "C.S.D", "C.S.D."
                        Continue For
                    Case "de", "DE", "De"
                        ' "de" is dropped inside a name except right after "Universidad", so
                        ' "Universidad de Chile" keeps it; as the first word it is kept as well.
                        If i > 0 Then
                            If Not namarr(i - 1) = "Universidad" Then Continue For
                        End If
                    ' "di" and "do", in the listed casings, are dropped unless they open the name,
                    ' in which case they are kept.
                    Case "di", "DI", "Di"
                        If i > 0 Then Continue For
                    Case "do", "DO", "Do"
                        If i > 0 Then Continue For
                    Case "EA", "E.A", "E.A."
                        Continue For
                    Case "ES", "E.S", "E.S."
                        Continue For
                    Case "FB", "F.B", "F.B.", "fB"
                        Continue For
                    Case "FC", "F.C", "F.C."
                        Continue For
                    Case "FCO", "F.C.O", "F.C.O."
                        Continue For
                    Case "FCP", "F.C.P", "F.C.P."
                        Continue For
                    Case "FF", "F.F", "F.F."
                        Continue For
                    Case "FK", "F.K", "F.K."
                        Continue For
                    Case "FSV", "F.S.V", "F.S.V."
                        Continue For
                    Case "fútbol", "Fútbol", "FÚTBOL"
                        Continue For
                    Case "futebol", "Futebol", "FUTEBOL"
                        Continue For
                    Case "football", "Football", "FOOTBALL"
                        Continue For
                    Case "GF", "G.F", "G.F."
                        Continue For
                    Case "GFC", "G.F.C", "G.F.C."
                        Continue For
                    Case "GKS", "G.K.S", "G.K.S."
                        Continue For
                    Case "HJK", "H.J.K", "H.J.K."
                        Continue For
                    Case "HNK", "H.N.K", "H.N.K."
                        Continue For
                    Case "HSC", "H.S.C", "H.S.C."
                        Continue For
                    Case "I."
                        Continue For
                    Case "IF", "I.F", "I.F."
                        Continue For
                    Case "IFK", "I.F.K", "I.F.K."
                        Continue For
                    Case "IK", "I.K", "I.K."
                        Continue For
                    Case "IL", "I.L", "I.L."
                        Continue For
                    Case "JK", "J.K", "J.K."
                        Continue For
                    Case "KAA", "K.A.A", "K.A.A."
                        Continue For
                    Case "KKS", "K.K.S", "K.K.S."
                        Continue For
                    Case "KS", "K.S", "K.S."
                        Continue For
                    Case "KSV", "K.S.V", "K.S.V."
                        Continue For
                    Case "KV", "K.V", "K.V."
                        Continue For
                    Case "KRC", "K.R.C", "K.R.C."
                        Continue For
                    Case "KSC", "K.S.C", "K.S.C."
                        Continue For
                    Case "KVC", "K.V.C", "K.V.C."
                        Continue For
                    Case "LB", "L.B", "L.B."
                        Continue For
                    Case "LDU", "L.D.U", "L.D.U."
                        Continue For
                    Case "M."
                        Continue For
                    Case "MKS", "M.K.S", "M.K.S."
                        Continue For
                    Case "MSV", "M.S.V", "M.S.V."
                        Continue For
                    Case "N."
                        Continue For
                    Case "NK", "N.K", "N.K."
                        Continue For
                    Case "OF", "Of", "of"
                        ' "of" is dropped after the first word and kept when it opens the name.
                        If i > 0 And i < namarr.Length Then Continue For
                    Case "OGC", "O.G.C", "O.G.C."
                        Continue For
                    Case "OH", "O.H", "O.H."
                        Continue For
                    Case "OS", "O.S", "O.S."
                        Continue For
                    Case "OV", "O.V", "O.V."
                        Continue For
                    Case "PEC", "P.E.C", "P.E.C."
                        Continue For
                    Case "PFC", "P.F.C", "P.F.C."
                        Continue For
                    Case "PFK", "P.F.K", "P.F.K."
                        Continue For
                    Case "RB", "R.B", "R.B."
                        Continue For
                    Case "RC", "R.C", "R.C."
                        Continue For
                    Case "RCD", "R.C.D", "R.C.D."
                        Continue For
                    Case "RKC", "R.K.C", "R.K.C."
                        Continue For
                    Case "RSC", "R.S.C", "R.S.C."
                        Continue For
                    Case "SBV", "S.B.V", "S.B.V."
                        Continue For
                    Case "SC", "S.C", "S.C.", "sc"
                        Continue For
                    Case "SCO", "S.C.O", "S.C.O."
                        Continue For
                    Case "SCR", "S.C.R", "S.C.R."
                        Continue For
                    Case "SD", "S.D", "S.D."
                        Continue For
                    Case "SK", "S.K", "S.K."
                        Continue For
                    Case "SL", "S.L", "S.L."
                        Continue For
                    Case "SM", "S.M", "S.M."
                        Continue For
                    Case "Sportive", "SPORTIVE"
                        Continue For
                    Case "SS", "S.S", "S.S."
                        Continue For
                    Case "SSC", "S.S.C", "S.S.C."
                        Continue For
                    Case "SPVGG", "SpVgg"
                        Continue For
                    Case "ST.", "St.", "ST", "St"
                        ' Unless it is the last word, "St." is emptied and glued onto the next
                        ' word. So "FC St. Pauli" becomes "St.Pauli": "FC" is dropped, the emptied
                        ' word is skipped at the end, and the next iteration sees "St.Pauli". A
                        ' trailing "St" is kept as it is.
                        If namarr.Length - 1 > i Then
                            namarr(i) = ""
                            namarr(i + 1) = "St." & namarr(i + 1)
                        End If
                    Case "SV", "S.V", "S.V."
                        Continue For
                    Case "TC", "T.C", "T.C."
                        Continue For
                    Case "TSG", "T.S.V", "T.S.V."
                        Continue For
                    Case "TS", "T.S", "T.S."
                        Continue For
                    Case "TSV", "T.S.G", "T.S.G."
                        Continue For
                    Case "TP", "T.P", "T.P."
                        Continue For
                    Case "VFB", "V.F.B", "V.F.B.", "VfB", "V.f.B", "V.f.B."
                        Continue For
                    Case "VFL", "V.F.L", "V.F.L.", "VfL", "V.f.L", "V.f.L."
                        Continue For
                    Case "VFR", "V.F.R", "V.F.R.", "VfR", "V.f.R", "V.f.R."
                        Continue For
                    Case "UC", "U.C", "U.C."
                        Continue For
                    Case "UCD", "U.C.D", "U.C.D."
                        Continue For
                    Case "UD", "U.D", "U.D."
                        Continue For
                    Case "UE", "U.E", "U.E."
                        Continue For
                    Case "US", "U.S", "U.S."
                        Continue For
                    Case "W.", "WKS", "W.K.S.", "W.K.S"
                        Continue For
                End Select

                ' A number is dropped unless it is the last word, so "Hannover 96" keeps "96". A
                ' word starting with "(" or ending with ")" is dropped too. So "(a b)" loses both
                ' words, while a middle word of a longer bracket, such as "y" in "(x y z)", is
                ' kept.
                If IsNumeric(namarr(i)) And i <> namarr.Length - 1 Then
                    'Zahlen zwischendrin nicht berücksichtigen
                ElseIf Left(namarr(i), 1) = "(" Or Right(namarr(i), 1) = ")" Then
                    'Keine Ergänzung in Klammern berücksichtigen
                Else
                    ' Abbreviated words are expanded in place, so the expanded form is what gets
                    ' appended; "Atl. Madrid" gives "Atlético Madrid".
                    If namarr(i) = "Atl." Then namarr(i) = "Atlético"
                    If namarr(i) = "Athl." Then namarr(i) = "Athletic"
                    If namarr(i) = "Bluew." Then namarr(i) = "Bluewings"
                    ' The words matched in this branch and the one below are left out of the
                    ' result: "Città" before "… Palermo", "Club" before "Unión", "Delfino" before
                    ' "Pescara", "L.P." after "Estudiantes", and "Milano".
                    If namarr(i) = "Città" AndAlso namarr(i + 2) = "Palermo" Then
                        'Keine Logik, nur für spezielle Fälle
                    ElseIf namarr(i) = "Club" AndAlso namarr(i + 1) = "Unión" Then
                        'Keine Logik, nur für spezielle Fälle
                    ElseIf namarr(i) = "Delfino" AndAlso namarr(i + 1) = "Pescara" Then
                        'Keine Logik, nur für spezielle Fälle
                    Else
                        ' Same in-place expansion as above, applied only to words that passed the
                        ' Città, Club and Delfino checks.
                        If namarr(i) = "Engl." Then namarr(i) = "England"
                        If namarr(i) = "Hyun." Then namarr(i) = "Hyundai"
                        If namarr(i) = "Ilh." Then namarr(i) = "Ilhwa"
                        If namarr(i) = "Independ." Then namarr(i) = "Independente"
                        If namarr(i) = "Jagiellon." Then namarr(i) = "Jagiellonia"

                        ' i > 0 is tested before namarr(i - 1), and AndAlso skips the lookup for a
                        ' leading "L.P.", so the index never goes below zero.
                        If namarr(i) = "L.P." AndAlso i > 0 AndAlso namarr(i - 1) = "Estudiantes" Then
                            'Keine Logik, nur für spezielle Fälle
                        ElseIf namarr(i) = "Milano" Then
                            'Keine Logig, nur für spezielle Fälle
                        Else
                            If namarr(i) = "Wand." Then namarr(i) = "Wanderers"

                            ' realnames starts as the word itself, so the word stays unchanged
                            ' when none of the suffix checks below apply.
                            Dim realnames As String = namarr(i)

                            ' EndsWith picks the word, but Replace removes every occurrence of the
                            ' suffix text in it. Both calls are case-sensitive, hence three lines
                            ' for three casings; for example, "Sport-Club" becomes "Sport".
                            If namarr(i).EndsWith("-club") Then realnames = namarr(i).Replace("-club", "")
                            If namarr(i).EndsWith("-Club") Then realnames = namarr(i).Replace("-Club", "")
                            If namarr(i).EndsWith("-CLUB") Then realnames = namarr(i).Replace("-CLUB", "")

                            namarr(i) = realnames

                            ' A trailing "-F" is removed the same way after the "-club" step, so
                            ' "Rapid-F" becomes "Rapid".
                            If namarr(i).EndsWith("-F") Then
                                realnames = namarr(i).Replace("-F", "")
                                namarr(i) = realnames
                            End If

                            ' Words left empty, such as a blanked "St.", a double-space gap, or a
                            ' word that was only "-F", are not appended.
                            If namarr(i) <> "" Then ret &= namarr(i) & " "
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
#If DEBUG Then
            ' In debug builds an exception stops at the debugger. In every build the loop ends
            ' there, and the function goes on with the words collected up to that point.
            Debugger.Break()
#End If

        End Try

        ' Trim drops the trailing space left by the last append. When no word was appended, ret is
        ' still Nothing and Trim turns it into an empty string.
        ret = Trim(ret)
        Return ret
    End Function

    ''' <summary>
    ''' Anhand eines Suchstrings das Team suchen
    ''' Wenn ein Datensatz gefunden wurde, ist ID entsprechend gesetzt
    ''' </summary>
    ''' <param name="team">Suchstring</param>
    ''' <returns>True, wenn Datensatz gefunden wurde</returns>
    Public Function Search(ByVal team As String) As Boolean
        ' Tries four searches in a fixed order and stops at the first hit: numeric ID, exact name,
        ' a name containing the string with exactly one match, then simplified names. Each
        ' successful search sets ID. Because of the order, a team named exactly "Bayern" wins over
        ' one whose name merely contains it.
        If SearchbyID(team) Then
            'Kein weiteres Suchen erforderlich
        ElseIf SearchbyName(team) Then
            'Kein weiteres Suchen erforderlich
        ElseIf SearchbyPartofName(team) Then
            'Kein weiteres Suchen erforderlich
        ElseIf SearchbySimpleName(team) Then
            'Kein weiteres Suchen erforderlich
        Else
            ' When all four searches fail, ID keeps whatever value it had before the call.
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Suche anhand der ID
    ''' </summary>
    ''' <param name="id">Suchstring</param>
    ''' <returns>True, wenn Datensatz gefunden wurde</returns>
    Private Function SearchbyID(ByVal id As String) As Boolean
        ' Like the other searches, this loads the whole teams table again for a single lookup.
        Dim teamtable As New i68FifaTable
        teamtable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()

        Dim dv As New DataView(teamtable.DataTable)
        dv.Sort = "teamid"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' Only a numeric search string counts as an ID, so a name with a leading number, such as
        ' "1. FC Köln", goes on to the name searches.
        dv.RowFilter = "teamid=" & CInt(Val(id))

        ' Both tests are needed. Val reads only the leading numeric part, so "12abc" would filter
        ' on 12 and could match, and a non-numeric string gives a filter on 0; IsNumeric rejects
        ' both cases.
        If dv.Count = 0 OrElse Not IsNumeric(id) Then
            Return False
        Else
            Me.ID = dv(0).Item("teamid")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Suche anhand des Namens
    ''' </summary>
    ''' <param name="name">Suchstring</param>
    ''' <returns>True, wenn Datensatz gefunden wurde</returns>
    Private Function SearchbyName(ByVal name As String) As Boolean
        Dim teamtable As New i68FifaTable
        teamtable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()

        Dim dv As New DataView(teamtable.DataTable)
        dv.Sort = "teamname"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' Single quotes are doubled because the name sits inside a quoted DataView filter literal;
        ' "Newell's" becomes 'Newell''s'. If several teams share the name, the first in teamname
        ' order is taken.
        dv.RowFilter = "teamname='" & Replace(name, "'", "''") & "'"

        If dv.Count = 0 Then
            Return False
        Else
            Me.ID = dv(0).Item("teamid")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Suche in einem Teilausdruck aus dem Namen
    ''' </summary>
    ''' <param name="name">Suchstring</param>
    ''' <returns>True, wenn Datensatz gefunden wurde</returns>
    Private Function SearchbyPartofName(ByVal name As String) As Boolean
        Dim teamtable As New i68FifaTable
        teamtable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()

        Dim dv As New DataView(teamtable.DataTable)
        dv.Sort = "teamname"
        dv.RowStateFilter = DataViewRowState.CurrentRows
        ' The string is wrapped in % so any team name containing it matches. Only a single match
        ' counts, so a part shared by several names returns False and leaves the decision to the
        ' simple-name search.
        dv.RowFilter = "teamname LIKE '%" & Replace(name, "'", "''") & "%'"

        Dim ret As Boolean = False

        If dv.Count = 1 Then
            Me.ID = dv(0).Item("teamid")
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Suchen anhand eines vereinfachten Namens
    ''' </summary>
    ''' <param name="name">Suchstring</param>
    ''' <returns>True, wenn Datensatz gefunden wurde</returns>
    Private Function SearchbySimpleName(ByVal name As String) As Boolean
        Dim teamtable As New i68FifaTable
        teamtable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()

        Dim dv As New DataView(teamtable.DataTable)
        dv.Sort = "teamname"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        Dim ret As Boolean = False

        If dv.Count > 0 Then
            For Each rowview As DataRowView In dv
                ' The stored team names are simplified, but the search string is compared as
                ' given, only upper-cased. Callers must therefore pass a short form such as
                ' "Stuttgart" to match "VfB Stuttgart". Rows are visited in teamname order and the
                ' first match wins, with GetSimpleName run once per row until then.
                If GetSimpleName(rowview("teamname")).ToUpper = name.ToUpper Then
                    Me.ID = rowview("teamid")
                    ret = True
                    Exit For
                End If
            Next
        End If

        ' ret stays False when the table is empty or no simplified name matches.
        Return ret
    End Function

    ''' <summary>
    ''' Prints the simplified form of every team name, in teamname order, between "begin:" and
    ''' ":end" lines on the console. This lets the GetSimpleName rules be checked against the whole
    ''' table.
    ''' </summary>
    Public Sub TestSimpleNames()
        Dim teamtable As New i68FifaTable
        teamtable.DataTable = i68FifaManager.MainDatabase.GetTable("teams").ConvertToDataTable()

        Dim dv As New DataView(teamtable.DataTable)
        dv.Sort = "teamname"
        dv.RowStateFilter = DataViewRowState.CurrentRows

        Console.WriteLine("begin:")
        If dv.Count > 0 Then
            For Each rowview As DataRowView In dv
                Console.WriteLine(GetSimpleName(rowview("teamname")))
            Next
        End If
        Console.WriteLine(":end")
    End Sub
End Class
