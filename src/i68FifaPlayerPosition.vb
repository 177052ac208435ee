''' <summary>
''' Describes one playing position by an ID from 0 to 29 (or -1, which blank or "ND" text sets),
''' with an acronym, a description and four other position IDs kept as its nearest alternatives.
''' Search turns text, either an English or Italian acronym or a number, into ID. GetData then fills
''' the other properties from ID, so it must run again whenever ID changes. The form's current
''' language at the moment GetData runs picks the text table. Every acronym GetData produces, in
''' either language, maps back to the same ID through the acronym lookup.
''' </summary>
Public Class i68FifaPlayerPosition
    ''' <summary>
    ''' Key for both GetData lookups. Values outside 0 to 29, including the -1 that Search can set,
    ''' match no table and leave Acronym and Description as they were.
    ''' </summary>
    Public Property ID As Integer
    ''' <summary>
    ''' Written by GetData from ID and language. Search works on the caller's text and never reads
    ''' this property.
    ''' </summary>
    Public Property Acronym As String
    Public Property Description As String
    ''' <summary>
    ''' These four hold other IDs, and GetData fills them only for IDs 1 to 27; for example ID 14
    ''' gets 13, 15, 10 and 18. For 0, 28, 29 and -1 they are not reset, so a reused instance keeps
    ''' the previous position's values and a new one keeps 0.
    ''' </summary>
    Public Property NearestPosition1 As Integer
    Public Property NearestPosition2 As Integer
    Public Property NearestPosition3 As Integer
    Public Property NearestPosition4 As Integer
    ''' <summary>
    ''' Reads ID and the form's CurrentLanguage at call time and writes Acronym, Description and,
    ''' for IDs 1 to 27, the four nearest IDs. A later language change does not update an instance
    ''' until this runs again.
    ''' </summary>
    Public Sub GetData()
        ' Only the Ita value selects the Italian table; any other language value falls through to
        ' the English one.
        If i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita Then
            ' Some cases assign Acronym or Description two or three times, and only the last
            ' assignment stands. For example, ID 17 ends as COD with "Mezzala destra".
            Select Case ID
                Case 0
                    Acronym = "POR"
                    Description = "Portiere"
                Case 1
                    Acronym = "LIB"
                    Description = "Libero"
                Case 2
                    Acronym = "ADA"
                    Description = "Ala destra arretrata" 'goes to Right Defence
                    ' The description ends as this second text, while the acronym stays ADA.
                    Description = "Terzino d'attacco destro" 'goes to Right Defence
                Case 3
                    Acronym = "TD"
                    Description = "Terzino destro"    'goes to Right Defence
                Case 4
                    Acronym = "DCD" 'goes to Right Defence
                    ' Ends as CD, the same code FindbyAcronym maps to 4; case 6 likewise ends as
                    ' CS.
                    Acronym = "CD" 'goes to Right Defence
                    Description = "Difensore centrale destro" 'goes to Right Defence
                Case 5
                    Acronym = "DC"   'goes to Middle Defence
                    Description = "Difensore centrale"  'goes to Middle Defence
                Case 6
                    Acronym = "DCS" 'goes to Left Defence
                    Acronym = "CS" 'goes to Left Defence
                    Description = "Difensore centrale sinistro"  'goes to Left Defence
                Case 7
                    Acronym = "TS"
                    Description = "Terzino sinistro"   'goes to Left Defence
                Case 8
                    Acronym = "ASA"
                    Description = "Ala sinistra arretrata"    'goes to Left Defence
                    Description = "Terzino d'attacco sinistro"    'goes to Left Defence
                Case 9
                    Acronym = "CDD"
                    Description = "Centrocampista difensivo destro"  'goes to Right Defence
                    ' Ends as MD, "Mediano destro", which FindbyAcronym accepts alongside CDD;
                    ' case 11 mirrors this with MS.
                    Acronym = "MD"
                    Description = "Mediano destro"  'goes to Right Defence
                Case 10
                    Acronym = "CDC"
                    Description = "Centrocampista difensivo centrale"   'goes to Middle Defence
                Case 11
                    Acronym = "CDS"
                    Description = "Centrocampista difensivo sinistro" 'goes to Left Defence
                    Acronym = "MS"
                    Description = "Mediano sinistro"    'goes to Left Defence
                Case 12
                    Acronym = "ED"
                    Description = "Esterno destro"  'goes to Right midfield
                Case 13
                    Acronym = "CCD"
                    Description = "Centrocampista centrale destro"  'goes to Right Midfield
                Case 14
                    Acronym = "CC"
                    Description = "Centrocampista centrale"    'goes to Middlefield
                Case 15
                    Acronym = "CCS"
                    Description = "Centrocampista centrale sinistro"   'goes to Left Midfield
                Case 16
                    Acronym = "ES"
                    Description = "Esterno sinistro"  'goes to Left Midfield
                Case 17
                    Acronym = "CAD"
                    Description = "Centrocampista avanzato destro"  'goes to Rght Midfield
                    Acronym = "COD"
                    Description = "Centrocampista offensivo destro"   'goes to Right Midfield
                    Description = "Mezzala destra"   'goes to Right Midfield
                Case 18
                    Acronym = "COC"            'goes to Center Midfied
                    Description = "Centrocampista offensivo centrale" 'goes to Center Midfied
                Case 19
                    Acronym = "CAS"
                    Description = "Centrocampista avanzato sinistro" 'goes to left Midfield
                    Acronym = "COS"
                    Description = "Centrocampista offensivo sinistro" 'goes to left midfiled
                    Description = "Mezzala sinistra" 'goes to left midfiled
                Case 20
                    Acronym = "ATD"
                    Description = "Attacante tornante destro" 'goes to Right forward
                Case 21
                    Acronym = "AT" 'goes to center forward
                    Description = "Attacante tornante"  'goes to center forward
                Case 22
                    Acronym = "ATS"
                    Description = "Attacante tornante sinistro"    'goes to left forward
                Case 23
                    Acronym = "AD"
                    Description = "Ala destra"    'goes to Right forward
                Case 24
                    Acronym = "PD"
                    Description = "Punta destra"    'goes to Right forward
                Case 25
                    Acronym = "CA"   'goes to Center forward
                    ' Ends as ATT with "Centravanti"; FindbyAcronym accepts both CA and ATT for ID
                    ' 25.
                    Acronym = "ATT"   'goes to Center forward
                    Description = "Attacante centrale"    'goes to Center forward
                    Description = "Centravanti"    'goes to Center forward
                Case 26
                    Acronym = "PS"
                    Description = "Punta sinistra"    'goes to left forward
                Case 27
                    Acronym = "AS"
                    Description = "Ala sinistra"  'goes to left forward
                Case 28
                    ' IDs 28 and 29 get text here but have no entry in the neighbour table below.
                    Acronym = "SOS"
                    Description = "Sostituto in panchina"
                Case 29
                    Acronym = "RIS"
                    Description = "Riserva"
            End Select
        Else
            ' Same ID layout as the Italian table. Where a case assigns twice the shorter acronym
            ' wins, so ID 9 ends as RDM, "Right Defensive Midfield".
            Select Case ID
                Case 0
                    Acronym = "GK"
                    Description = "Goalkeeper"
                Case 1
                    Acronym = "SW"
                    Description = "Sweeper"
                Case 2
                    Acronym = "RWB"
                    Description = "Right Wing Back"
                Case 3
                    Acronym = "RB"
                    Description = "Right Back"    'goes to Right Defence
                Case 4
                    Acronym = "RCB"
                    Description = "Right Central Back"    'goes to Right Central
                Case 5
                    Acronym = "CB"
                    Description = "Central Back"    'goes to Middle Central
                Case 6
                    Acronym = "LCB"
                    Description = "Left Central Back"    'goes to Left Defence
                Case 7
                    Acronym = "LB"
                    Description = "Left Back"
                Case 8
                    Acronym = "LWB"
                    Description = "Left Wing Back"    'goes to Left Defence
                Case 9
                    Acronym = "RCDM"
                    Description = "Right Central Defensive Midfield"    'goes to Right Defence
                    Acronym = "RDM"
                    Description = "Right Defensive Midfield"
                Case 10
                    Acronym = "CDM"
                    Description = "Central Defensive Midfield"    'goes to Middle Defence
                Case 11
                    Acronym = "LCDM"
                    Description = "Left Central defensive Midfield"    'goes to Left Defence
                    Acronym = "LDM"
                    Description = "Left Defensive Midfield"
                Case 12
                    Acronym = "RM"
                    Description = "Right Midfield"    'goes to Right Midfield
                Case 13
                    Acronym = "RCM"
                    Description = "Right Central Midfield"    'goes to Right Midfield
                Case 14
                    Acronym = "CM"
                    Description = "Central Midfield" 'goes to Middlefield
                Case 15
                    Acronym = "LCM"
                    Description = "Left Central Midfield"   'goes to left Midfield
                Case 16
                    Acronym = "LM"
                    Description = "Left Midfield"  'goes to left Midfield
                Case 17
                    Acronym = "RCAM"
                    Description = "Right Central Advanced Midfield" 'goes to Right Midfield
                    Acronym = "RAM"
                    Description = "Right Advanced Midfield" 'goes to Right Midfield
                Case 18
                    Acronym = "CAM"
                    Description = "Central Advanced Midfield"    'goes to Midlefield
                Case 19
                    ' Both pairs are assigned and the second wins, so ID 19 ends as LAM, "Left
                    ' Advanced Midfield".
                    Acronym = "LCAM"
                    Description = "Right Central Advanced Midfield"
                    Acronym = "LAM"
                    Description = "Left Advanced Midfield"
                Case 20
                    Acronym = "RF"
                    Description = "Right Forward"    'goes to Right Forward
                Case 21
                    Acronym = "CF"
                    Description = "Central Forward"    'goes to Center Forward
                Case 22
                    Acronym = "LF"
                    Description = "Left Forward"    'goes to Left Forward
                Case 23
                    Acronym = "RWF"
                    Description = "Right Wing Forward"
                Case 24
                    Acronym = "RS"
                    Description = "Right Striker"    'goes to Center Forward
                Case 25
                    Acronym = "ST"
                    Description = "Striker"    'goes to Center Forward
                Case 26
                    Acronym = "LS"
                    Description = "Left Striker"    'goes to Center Forward
                Case 27
                    Acronym = "LWF"
                    Description = "Left Wing Forward"  'goes to left Forward
                Case 28
                    Acronym = "SUB"
                    Description = "Bench Substitute"
                Case 29
                    Acronym = "RES"
                    Description = "Reserve"
            End Select
        End If
        ' Runs for both languages. Each of IDs 1 to 27 gets four other IDs, all within 1 to 27,
        ' never 0, 28 or 29.
        Select Case ID
            Case 1 'CV
                NearestPosition1 = 5
                NearestPosition2 = 4
                NearestPosition3 = 6
                NearestPosition4 = 10
            Case 2 'ADA
                NearestPosition1 = 3
                NearestPosition2 = 12
                NearestPosition3 = 4
                NearestPosition4 = 9
            Case 3 'TD
                NearestPosition1 = 2
                NearestPosition2 = 4
                NearestPosition3 = 12
                NearestPosition4 = 5
            Case 4 'CD
                NearestPosition1 = 5
                NearestPosition2 = 3
                NearestPosition3 = 6
                NearestPosition4 = 1
            Case 5 'CD
                NearestPosition1 = 1
                NearestPosition2 = 4
                NearestPosition3 = 6
                NearestPosition4 = 10
            Case 6 'CD
                NearestPosition1 = 5
                NearestPosition2 = 7
                NearestPosition3 = 4
                NearestPosition4 = 1
            ' The lists mirror across the pitch. ID 7's list (8, 6, 16, 5) is ID 3's list (2, 4,
            ' 12, 5) with each side swapped, as 2 and 8, 4 and 6, 12 and 16 pair up while 5 stays.
            Case 7 'TS
                NearestPosition1 = 8
                NearestPosition2 = 6
                NearestPosition3 = 16
                NearestPosition4 = 5
            Case 8 'ASA
                NearestPosition1 = 7
                NearestPosition2 = 16
                NearestPosition3 = 6
                NearestPosition4 = 11
            Case 9 'CDD
                NearestPosition1 = 10
                NearestPosition2 = 13
                NearestPosition3 = 14
                NearestPosition4 = 2
            Case 10 'CDC
                NearestPosition1 = 9
                NearestPosition2 = 11
                NearestPosition3 = 14
                NearestPosition4 = 1
            Case 11 'CDS
                NearestPosition1 = 10
                NearestPosition2 = 15
                NearestPosition3 = 14
                NearestPosition4 = 8
            Case 12 'ED
                NearestPosition1 = 2
                NearestPosition2 = 13
                NearestPosition3 = 3
                NearestPosition4 = 23
            Case 13 'CCD
                NearestPosition1 = 14
                NearestPosition2 = 12
                NearestPosition3 = 9
                NearestPosition4 = 17
            Case 14 'CC
                NearestPosition1 = 13
                NearestPosition2 = 15
                NearestPosition3 = 10
                NearestPosition4 = 18
            Case 15 'CCS
                NearestPosition1 = 14
                NearestPosition2 = 16
                NearestPosition3 = 11
                NearestPosition4 = 19
            Case 16 'ES
                NearestPosition1 = 8
                NearestPosition2 = 15
                NearestPosition3 = 7
                NearestPosition4 = 27
            Case 17 'CAD
                NearestPosition1 = 18
                NearestPosition2 = 13
                NearestPosition3 = 23
                NearestPosition4 = 20
            Case 18 'COC
                NearestPosition1 = 17
                NearestPosition2 = 19
                NearestPosition3 = 14
                NearestPosition4 = 21
            Case 19 'CAS
                NearestPosition1 = 18
                NearestPosition2 = 15
                NearestPosition3 = 27
                NearestPosition4 = 22
            Case 20 'ATD
                NearestPosition1 = 23
                NearestPosition2 = 21
                NearestPosition3 = 17
                NearestPosition4 = 24
            Case 21 'AT
                NearestPosition1 = 20
                NearestPosition2 = 22
                NearestPosition3 = 25
                NearestPosition4 = 18
            Case 22 'ATS
                NearestPosition1 = 27
                NearestPosition2 = 21
                NearestPosition3 = 19
                NearestPosition4 = 26
            Case 23 'AD
                NearestPosition1 = 12
                NearestPosition2 = 20
                NearestPosition3 = 24
                NearestPosition4 = 2
            Case 24 'PD
                NearestPosition1 = 25
                NearestPosition2 = 20
                NearestPosition3 = 23
                NearestPosition4 = 21
            Case 25 'CA
                NearestPosition1 = 24
                NearestPosition2 = 26
                NearestPosition3 = 21
                NearestPosition4 = 22
            Case 26 'PS
                NearestPosition1 = 25
                NearestPosition2 = 22
                NearestPosition3 = 27
                NearestPosition4 = 21
            Case 27 'AS
                NearestPosition1 = 16
                NearestPosition2 = 22
                NearestPosition3 = 26
                NearestPosition4 = 8
        End Select
    End Sub
    ''' <summary>
    ''' Accepts numeric text whose integer value lies from -1 to 29 and stores it in ID, returning
    ''' True. Non-numeric or out-of-range text returns False and leaves ID alone.
    ''' </summary>
    Private Function FindbyID(ByVal pos As String) As Boolean
        If IsNumeric(pos) Then
            ' The -2 bound lets -1 through, matching the -1 FindbyAcronym gives blank or ND text.
            ' CInt rounds fractional text, so "3.6" becomes 4, and numeric text beyond Integer
            ' range throws OverflowException instead of returning False.
            If CInt(pos) > -2 And CInt(pos) <= 29 Then
                ID = CInt(pos)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns -1 when the text is a known acronym, after setting ID. Returns 0 when it is not,
    ''' with ID untouched. Callers must therefore test against -1, not for zero. Passing Nothing
    ''' throws NullReferenceException at ToUpper.
    ''' </summary>
    Private Function FindbyAcronym(ByVal pos As String) As Integer

        ' ToUpper makes matching case-insensitive. Each group lists the English acronym, the
        ' Italian one and alternate spellings, so "rcb", "DCD", "DD" and "cd" all give 4.
        Select Case pos.ToUpper
            Case "GK", "POR"
                ID = 0
            Case "SW", "LIB"
                ID = 1
            Case "RWB", "ADA"
                ID = 2
            Case "RB", "TD"
                ID = 3
            Case "RCB", "DCD", "DD", "CD"
                ID = 4
            Case "CB", "DC"
                ID = 5
            Case "LCB", "DCS", "DS", "CS"
                ID = 6
            Case "LB", "TS"
                ID = 7
            Case "LWB", "ASA"
                ID = 8
            Case "RCDM", "RDM", "CDD", "MD"
                ID = 9
            Case "CDM", "CDC"
                ID = 10
            Case "LCDM", "LDM", "CDS", "MS"
                ID = 11
            Case "RWM", "RM", "ED"
                ID = 12
            Case "RCM", "CCD"
                ID = 13
            Case "CM", "CC"
                ID = 14
            Case "LCM", "CCS"
                ID = 15
            Case "LWM", "LM", "ES"
                ID = 16
            Case "RCAM", "RAM", "COD", "CAD"
                ID = 17
            Case "CAM", "COC"
                ID = 18
            Case "LCAM", "LAM", "COS", "CAS"
                ID = 19
            Case "RF", "ATD"
                ID = 20
            Case "CF", "AT"
                ID = 21
            Case "LF", "ATS"
                ID = 22
            Case "RWF", "AD" 'Ala Destra
                ID = 23
            Case "RS", "PD" 'Punta Destra
                ID = 24
            Case "ST", "ATT", "CA" 'Punta centrale o Attaccante centrale
                ID = 25
            Case "LS", "PS" 'Punta Sinistra
                ID = 26
            Case "LWF", "AS" 'Ala Sinistra
                ID = 27
            Case "SUB", "BENCH", "SOS"
                ID = 28
            Case "RES", "RIS"
                ID = 29
            ' Blank text and ND both count as a match and set ID to -1, which neither GetData
            ' table has a case for.
            Case "", "ND"
                ID = -1
            ' Unknown text, including any digits, returns 0 before ID is touched, which lets
            ' Search try it as a number next.
            Case Else
                Return 0
        End Select
        Return -1
    End Function

    ''' <summary>
    ''' Returns True when str is a known acronym or a number from -1 to 29, having set ID; otherwise
    ''' returns False with ID unchanged. It does not call GetData. Traces: "cd" sets 4 through the
    ''' acronym table, "12" misses it and FindbyID sets 12, and "30" or "XYZ" return False.
    ''' </summary>
    Public Function Search(ByVal str As String) As Boolean
        ' Acronyms are tried first. Since no acronym in the table is numeric, each input in
        ' practice takes exactly one of the two paths.
        If FindbyAcronym(str) <> -1 Then
            If Not FindbyID(str) Then
                Return False
            End If
        End If
        Return True
    End Function
End Class
