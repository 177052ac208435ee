' Converts color names and numeric codes to Color values, starts cmd and other programs, edits
' file attributes, searches drives and folders by name, loads and fades images, checks and scrapes
' web pages, shortens text, pulls numbers from text, and reads disk space, OS details and registry
' values. The module holds no fields, so its functions share no state and can be called in any
' order. Only a few call each other: ShowWebPage goes through StartWindowsProcess, CheckFreeSpace
' sums with GetFolderSize, GetKnownFolderPath turns a name into a GUID with SearchKnownFolders
' before calling shell32, and the window-embedding StartDosProcess uses the user32 declarations at
' the end. Many functions catch failures and return False, Nothing or an empty collection instead
' of throwing.
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Public members of a module are reachable from anywhere in the project without qualification.
''' </summary>
Public Module i68Utilities

#Region "Colors Tools"
    ''' <summary>
    ''' Looks up a color by English, Italian, Spanish or French name fragments and returns a fixed
    ''' ARGB value. Because color is ByRef, the caller's string is also changed: it is lowercased
    ''' with spaces removed, and on a match it is then replaced by the branch's number as text.
    ''' </summary>
    Public Function SetColorByName(ByRef color As String) As System.Drawing.Color
        ' Normalizing first lets "Light Green" and "lightgreen" reach the same tests.
        color = color.ToLower
        color = color.Replace(" ", "")

        Dim thecolor As New System.Drawing.Color
        Dim thedefaultcolor As New System.Drawing.Color

        ' InStr returns the 1-based position or 0, so a branch fires when its fragment appears
        ' anywhere in the input. Branches are tried top to bottom and the first hit returns, so
        ' the order of the branches decides which color a name made of several fragments gets.
        If InStr(color, "trasparent") > 0 Or InStr(color, "trasparente") > 0 Or InStr(color, "transparente") > 0 Then
            ' Under implicit conversion this stores the text "0" in the caller's variable. Several
            ' branches store the same number, so the number groups colors and does not identify
            ' one.
            color = 0
            ' Alpha 0 makes this color fully transparent whatever its RGB parts are.
            thecolor = Drawing.Color.FromArgb(0, 235, 235, 235)
            Return thecolor
        ElseIf InStr(color, "white") > 0 Or InStr(color, "bianco") > 0 Or InStr(color, "blanco") > 0 Or InStr(color, "blanc") > 0 Then
            color = 1
            thecolor = Drawing.Color.FromArgb(255, 235, 235, 235)
            Return thecolor
        ElseIf InStr(color, "black") > 0 Or InStr(color, "nero") > 0 Or InStr(color, "negro") > 0 Or InStr(color, "noir") > 0 Then
            color = 2
            thecolor = Drawing.Color.FromArgb(255, 20, 20, 20)
            Return thecolor
        ElseIf InStr(color, "blue") > 0 Or InStr(color, "blu") > 0 Or InStr(color, "azul") > 0 Or InStr(color, "bleu") > 0 Then
            color = 3
            thecolor = Drawing.Color.FromArgb(255, 0, 0, 235)
            Return thecolor
        ElseIf InStr(color, "azure") > 0 Or InStr(color, "azzurro") > 0 Or InStr(color, "azulreal") > 0 Or InStr(color, "azur") > 0 Then
            color = 3
            thecolor = Drawing.Color.FromArgb(255, 0, 127, 235)
            Return thecolor
        ElseIf InStr(color, "red") > 0 Or InStr(color, "rosso") > 0 Or InStr(color, "rojo") > 0 Or InStr(color, "rouge") > 0 Then
            color = 4
            thecolor = Drawing.Color.FromArgb(255, 235, 0, 0)
            Return thecolor
        ElseIf InStr(color, "yellow") > 0 Or InStr(color, "giallo") > 0 Or InStr(color, "amarillo") > 0 Or InStr(color, "jaune") > 0 Then
            color = 5
            thecolor = Drawing.Color.FromArgb(255, 235, 235, 0)
            Return thecolor
        ElseIf InStr(color, "green") > 0 Or InStr(color, "verde") > 0 Or InStr(color, "vert") > 0 Then
            color = 6
            thecolor = Drawing.Color.FromArgb(255, 0, 125, 0)
            Return thecolor
        ElseIf InStr(color, "lightgreen") > 0 Or InStr(color, "verdechiaro") > 0 Then
            color = 6
            thecolor = Drawing.Color.FromArgb(255, 145, 235, 145)
            Return thecolor
        ElseIf InStr(color, "lime") > 0 Or InStr(color, "vertcitron") > 0 Then
            color = 6
            thecolor = Drawing.Color.FromArgb(255, 0, 235, 0)
            Return thecolor
        ElseIf InStr(color, "orange") > 0 Or InStr(color, "arancione") > 0 Or InStr(color, "naranja") > 0 Then
            color = 7
            thecolor = Drawing.Color.FromArgb(255, 235, 145, 0)
            Return thecolor
        ElseIf InStr(color, "salmon") > 0 Or InStr(color, "salmone") > 0 Or InStr(color, "salmón") > 0 Or InStr(color, "saumon") > 0 Then
            thecolor = Drawing.Color.FromArgb(255, 255, 140, 105)
            color = 7
            Return thecolor
        ElseIf InStr(color, "violet") > 0 Or InStr(color, "viola") > 0 Or InStr(color, "violeta") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 127, 0, 255)
            Return thecolor
        ElseIf InStr(color, "darkviolet") > 0 Or InStr(color, "violascuro") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 145, 0, 210)
            Return thecolor
        ElseIf InStr(color, "lavender") > 0 Or InStr(color, "lavanda") > 0 Or InStr(color, "lavande") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 230, 230, 250)
            Return thecolor
        ElseIf InStr(color, "lilac") > 0 Or InStr(color, "lilla") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 200, 162, 200)
            Return thecolor
        ElseIf InStr(color, "purple") > 0 Or InStr(color, "porpora") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 128, 0, 128)
            Return thecolor
        ElseIf InStr(color, "indigo") > 0 Or InStr(color, "indaco") > 0 Then
            color = 8
            thecolor = Drawing.Color.FromArgb(255, 75, 0, 130)
            Return thecolor
        ElseIf InStr(color, "brown") > 0 Or InStr(color, "maron") > 0 Or InStr(color, "marrone") > 0 Or InStr(color, "brun") > 0 Or InStr(color, "marrón") > 0 Then
            color = 9
            thecolor = Drawing.Color.FromArgb(255, 150, 75, 0)
            Return thecolor
        ElseIf InStr(color, "darkbrown") > 0 Or InStr(color, "coffee") > 0 Or InStr(color, "maronscuro") > 0 Or InStr(color, "marronescuro") > 0 Or InStr(color, "caffè") > 0 Or InStr(color, "café") > 0 Then
            thecolor = Drawing.Color.FromArgb(255, 101, 67, 33)
            color = 9
            Return thecolor
        ElseIf InStr(color, "pink") > 0 Or InStr(color, "rosa") > 0 Or InStr(color, "rose") > 0 Then
            color = 10
            thecolor = Drawing.Color.FromArgb(255, 255, 142, 43)
            Return thecolor
        ElseIf InStr(color, "magenta") > 0 Or InStr(color, "fuchsia") > 0 Or InStr(color, "fucsia") > 0 Then
            color = 10
            thecolor = Drawing.Color.FromArgb(255, 235, 0, 235)
            Return thecolor
        ElseIf InStr(color, "darkred") > 0 Or InStr(color, "amaranto") > 0 Or InStr(color, "rossoscuro") > 0 Or InStr(color, "rojooscuro") > 0 Then
            color = 11
            thecolor = Drawing.Color.FromArgb(255, 145, 0, 0)
            Return thecolor
        ElseIf InStr(color, "maroon") > 0 Or InStr(color, "bordeaux") > 0 Then
            color = 11
            thecolor = Drawing.Color.FromArgb(255, 128, 0, 0)
            Return thecolor
        ElseIf InStr(color, "granata") > 0 Or InStr(color, "grenade") > 0 Or InStr(color, "granada") > 0 Then
            color = 11
            thecolor = Drawing.Color.FromArgb(255, 131, 29, 38)
            Return thecolor
        ElseIf InStr(color, "cyan") > 0 Or InStr(color, "ciano") > 0 Or InStr(color, "cian") > 0 Or InStr(color, "bleauverteau") > 0 Then
            color = 12
            thecolor = Drawing.Color.FromArgb(255, 0, 235, 235)
            Return thecolor
        ElseIf InStr(color, "skyblue") > 0 Or InStr(color, "celeste") > 0 Or InStr(color, "céleste") > 0 Or InStr(color, "bleuciel") > 0 Then
            color = 12
            thecolor = Drawing.Color.FromArgb(255, 135, 205, 245)
            Return thecolor
        ElseIf InStr(color, "lightblue") > 0 Or InStr(color, "azzurrochiaro") > 0 Then
            color = 12
            thecolor = Drawing.Color.FromArgb(255, 173, 216, 230)
            Return thecolor
        ElseIf InStr(color, "teal") > 0 Or InStr(color, "sarcelle") > 0 Then
            color = 12
            ' The three-argument FromArgb overload sets alpha to 255, so this color is opaque, as
            ' are the other branches that pass only red, green and blue.
            thecolor = Drawing.Color.FromArgb(0, 128, 128)
            Return thecolor
        ElseIf InStr(color, "darkblue") > 0 Or InStr(color, "bluscuro") > 0 Or InStr(color, "azuloscuro") > 0 Or InStr(color, "bleu") > 0 Then
            color = 13
            thecolor = Drawing.Color.FromArgb(255, 0, 0, 139)
            Return thecolor
        ElseIf InStr(color, "navy") > 0 Or InStr(color, "blumarino") > 0 Or InStr(color, "azulmarino") > 0 Or InStr(color, "bleumarine") > 0 Then
            color = 13
            thecolor = Drawing.Color.FromArgb(255, 0, 0, 128)
            Return thecolor
        ElseIf InStr(color, "midnightblue") > 0 Or InStr(color, "azulmedianoche") > 0 Or InStr(color, "blunotte") > 0 Or InStr(color, "bleunuit") > 0 Then
            color = 13
            thecolor = Drawing.Color.FromArgb(255, 25, 25, 112)
            Return thecolor
        ElseIf InStr(color, "gray") > 0 Or InStr(color, "grigio") > 0 Or InStr(color, "gris") > 0 Then
            color = 14
            thecolor = Drawing.Color.FromArgb(255, 128, 128, 128)
            Return thecolor
        ElseIf InStr(color, "silver") > 0 Or InStr(color, "argento") > 0 Or InStr(color, "plata") > 0 Or InStr(color, "grisargent") > 0 Then
            color = 14
            thecolor = Drawing.Color.FromArgb(255, 192, 192, 192)
            Return thecolor
        ElseIf InStr(color, "gainsboro") > 0 Or InStr(color, "lightgray") > 0 Or InStr(color, "grigiochiaro") > 0 Or InStr(color, "grisclaro") > 0 Or InStr(color, "grisclair") > 0 Then
            color = 14
            thecolor = Drawing.Color.FromArgb(255, 220, 220, 220)
            Return thecolor
        ElseIf InStr(color, "lightyellow") > 0 Or InStr(color, "beige") > 0 Or InStr(color, "beis") > 0 Then
            color = 15
            thecolor = Drawing.Color.FromArgb(255, 245, 245, 220)
            Return thecolor
        ElseIf InStr(color, "cream") > 0 Or InStr(color, "crema") > 0 Or InStr(color, "crème") > 0 Then
            color = 15
            thecolor = Drawing.Color.FromArgb(255, 255, 253, 208)
            Return thecolor
        ElseIf InStr(color, "olive") > 0 Or InStr(color, "verdeoliva") > 0 Or InStr(color, "oliva") > 0 Then
            color = 16
            thecolor = Drawing.Color.FromArgb(255, 128, 128, 0)
            Return thecolor
        ElseIf InStr(color, "kakhi") > 0 Or InStr(color, "kaki") > 0 Or InStr(color, "caki") > 0 Then
            color = 16
            thecolor = Drawing.Color.FromArgb(255, 189, 183, 107)
            Return thecolor
        ElseIf InStr(color, "gold") > 0 Or InStr(color, "oro") > 0 Or InStr(color, "jauneor") > 0 Or InStr(color, "jaunedor") > 0 Then
            color = 17
            thecolor = Drawing.Color.FromArgb(255, 255, 215, 0)
            Return thecolor
        ElseIf InStr(color, "amber") > 0 Or InStr(color, "ambra") > 0 Or InStr(color, "ámbar") > 0 Or InStr(color, "ambre") > 0 Then
            color = 17
            thecolor = Drawing.Color.FromArgb(255, 255, 191, 0)
            Return thecolor
        ElseIf InStr(color, "coral") > 0 Or InStr(color, "corallo") > 0 Or InStr(color, "coral") > 0 Or InStr(color, "corail") > 0 Then
            thecolor = Drawing.Color.FromArgb(255, 255, 127, 80)
            color = 18
            Return thecolor
        ElseIf InStr(color, "tomato") > 0 Or InStr(color, "pomodoro") > 0 Then
            thecolor = Drawing.Color.FromArgb(255, 255, 99, 71)
            color = 18
            Return thecolor
        ElseIf InStr(color, "darkgreen") > 0 Or InStr(color, "verdescuro") > 0 Or InStr(color, "verdeoscuro") > 0 Then
            color = 19
            thecolor = Drawing.Color.FromArgb(1, 50, 32)
            Return thecolor
        ElseIf InStr(color, "forestgreen") > 0 Or InStr(color, "verdeforesta") > 0 Then
            color = 19
            thecolor = Drawing.Color.FromArgb(34, 139, 34)
            Return thecolor
        ElseIf InStr(color, "emerald") > 0 Or InStr(color, "smeraldo") > 0 Or InStr(color, "smeralda") > 0 Then
            color = 19
            thecolor = Drawing.Color.FromArgb(0, 153, 117)
            Return thecolor
        End If
        ' No fragment matched: the result is a default Color, whose channels are all 0 and whose
        ' IsEmpty is True. The caller's string stays lowercased and without spaces and is not
        ' replaced by a number.
        Return thedefaultcolor

    End Function

    ''' <summary>
    ''' Parses a color written either as hex digits or as three-digit decimal groups, picking the
    ''' format from the length left after separators are stripped. The parameter is ByVal, so the
    ''' caller's string is not changed. Any unparsable input gives a default (empty) Color.
    ''' </summary>
    Public Function SetColorbyValues(ByVal color As String) As Color
        color = color.ToLower
        color = color.Replace(" ", "")
        color = color.Replace(".", "")
        color = color.Replace(",", "")
        color = color.Replace(";", "")
        color = color.Replace("&", "")
        color = color.Replace("#", "")
        ' For example, "#FF8000" becomes "ff8000" and "255, 128, 000" becomes "255128000".
        color = color.Replace("%", "")

        Dim thecolor As Color
        Dim convert As ColorConverter
        Dim convert2 As ColorConverter
        Dim g, r, b, a As Byte
        Try
            thecolor = Nothing
            ' The length selects the format: 6 characters give case 0 (RRGGBB), 8 give case 2
            ' (AARRGGBB), 9 give case 3 (decimal R G B) and 12 give case 6 (decimal A R G B). Any
            ' other length falls to Case Else.
            Select Case Len(color) - 6
                Case 0
                    'First 8 - yes I know this can be done without a separate case :)
                    convert = New ColorConverter
                    ' Prepending "#FF" forces full opacity, so "ff8000" is parsed as "#FFff8000".
                    ' The converter reads a leading "#" as hex.
                    thecolor = CType(convert.ConvertFromString("#FF" + color),
                                            Color)
                    SetColorbyValues = thecolor
                    Exit Function

                Case 2
                    ' Second 8
                    convert2 = New ColorConverter
                    ' Eight hex digits are read with alpha first, so "80ff0000" gives a
                    ' half-transparent red.
                    thecolor = CType(convert2.ConvertFromString("#" + color),
                                            Color)
                    SetColorbyValues = thecolor
                    Exit Function
                Case 3
                    ' Third 8
                    r = CByte(color.Substring(0, 3))
                    g = CByte(color.Substring(3, 3))
                    b = CByte(color.Substring(6, 3))
                    thecolor = Drawing.Color.FromArgb(255, r, g, b)
                    SetColorbyValues = thecolor
                    Exit Function
                Case 6
                    ' Fourth 8
                    a = CByte(color.Substring(0, 3))
                    r = CByte(color.Substring(3, 3))
                    g = CByte(color.Substring(6, 3))
                    b = CByte(color.Substring(9, 3))
                    thecolor = Drawing.Color.FromArgb(a, r, g, b)
                    SetColorbyValues = thecolor
                    Exit Function

                Case Else
                    'Error - Bad Code
                    Exit Try
            End Select
        Catch Ex As Exception
            ' Assigning Nothing to a Structure gives its default value, so callers should test the
            ' result with IsEmpty rather than against Nothing.
            SetColorbyValues = Nothing
            Exit Function
        End Try
        SetColorbyValues = Nothing

    End Function
#End Region

#Region "DosProcess Tools"
    ''' <summary>
    ''' Runs a command in a visible cmd window and returns only after that cmd process has exited.
    ''' </summary>
    Public Function ExecuteDosCommand(command As String, workingpath As String) As Boolean

        Dim pro As New Process()
        pro.StartInfo.FileName = "cmd.exe"
        pro.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        pro.StartInfo.WorkingDirectory = workingpath
        ' The /k switch keeps cmd running after the command finishes, so the wait below ends only
        ' when the user closes the console or types exit.
        pro.StartInfo.Arguments = "/k " + command

        pro.Start()
        ' The loop polls HasExited without pumping messages, so the calling thread does nothing
        ' else until cmd ends.
        While Not pro.HasExited

        End While

        pro.Dispose()
        pro.Close()
        ' The result is always True. There is no Try here, so a failing Start throws to the
        ' caller.
        Return True
    End Function

    ''' <summary>
    ''' With no As clause the function returns Object, which here holds the started Process. It does
    ''' not wait. The window is hidden and /k keeps the shell alive after programname ends, so the
    ''' caller ends it through the returned Process.
    ''' </summary>
    Public Function StartDosProcess(programname As String, workingpath As String)
        Dim pro As New Process()
        pro.StartInfo.FileName = "cmd.exe"
        pro.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        pro.StartInfo.WorkingDirectory = workingpath
        pro.StartInfo.Arguments = "/k " + programname

        pro.Start()
        Return pro
    End Function

    ''' <summary>
    ''' Works like ExecuteDosCommand but lets the caller choose a hidden or normal window. It blocks
    ''' until cmd exits, which with /k needs an exit inside the shell or an outside kill when the
    ''' window is hidden.
    ''' </summary>
    Public Function StartDosProcess(programname As String, workingpath As String, ishidden As Boolean) As Boolean
        Dim pro As New Process()
        pro.StartInfo.FileName = "cmd.exe"
        If ishidden = True Then
            pro.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Else
            pro.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        End If

        pro.StartInfo.WorkingDirectory = workingpath
        pro.StartInfo.Arguments = "/k " + programname

        pro.Start()
        While Not pro.HasExited

        End While

        pro.Dispose()
        pro.Close()
        Return True
    End Function

    ''' <summary>
    ''' Starts cmd, moves its console window inside mywindow and blocks until cmd exits. mywindow is
    ''' late-bound and must expose Handle, Width and Height.
    ''' </summary>
    Public Function StartDosProcess(programname As String, workingpath As String, mywindow As Object) As Boolean
        Dim pro As New Process()
        pro.StartInfo.FileName = "cmd.exe"
        pro.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        pro.StartInfo.WorkingDirectory = workingpath
        pro.StartInfo.Arguments = "/k " + programname

        pro.Start()
        ' The short pause and message pump give the new console a moment to create its window
        ' before MainWindowHandle is read.
        Threading.Thread.Sleep(20)
        Application.DoEvents()

        Dim h As IntPtr = pro.MainWindowHandle
        ' After SetParent the console is a child of mywindow, so the coordinates passed to
        ' MoveWindow below are taken relative to mywindow's client area.
        SetParent(h, mywindow.Handle)

        'get the consoleApp dimensions 
        Dim myint As Integer = pro.MainWindowHandle
        Dim myrect = New Rectangle()

        ' GetWindow is declared below as an alias of GetWindowRect, so this fills myrect with the
        ' console's screen rectangle rather than finding a related window.
        GetWindow(myint, myrect)

        'set position window childWin in top left corner
        Dim newRect = New Rectangle
        ' For a 500 x 400 host: Y = -32, X = -2.5, which rounds to -2 when stored in the Integer
        ' field, and Height = 440. The negative offsets place the console's top and left edge just
        ' outside the host's visible area.
        newRect.Y = -mywindow.Height * 0.08
        newRect.X = -mywindow.Width * 0.005
        newRect.Height = mywindow.Height * 1.1
        newRect.Width = mywindow.Width * 1.1
        ' This overwrites the 110% width, so the final width equals the host's width while the
        ' height stays at 110%.
        newRect.Width = mywindow.Width
        MoveWindow(myint, newRect.X, newRect.Y, newRect.Width, newRect.Height, 1)

        ' Like the other blocking variants, this waits here until the console process ends.
        While Not pro.HasExited

        End While
        pro.Dispose()
        pro.Close()
        Return True
    End Function

    ''' <summary>
    ''' Starts programname with a normal window and returns at once. True means only that Start did
    ''' not throw. ShowWebPage passes a URL here.
    ''' </summary>
    Public Function StartWindowsProcess(programname As String) As Boolean
        Try
            Dim pro As New Process()
            pro.StartInfo.FileName = programname
            pro.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            pro.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Starts the program and waits for it to exit. Application.DoEvents in the loop keeps the
    ''' caller's UI processing messages, so event handlers, including ones that call this function
    ''' again, can run during the wait. An empty programattribute leaves Arguments unset.
    ''' </summary>
    Public Function StartWindowsProcess(programname As String, programattribute As String) As Boolean
        Try
            Dim pro As New Process()
            pro.StartInfo.FileName = programname
            If Not programattribute = "" Then
                pro.StartInfo.Arguments = programattribute
            End If
            pro.Start()
            While Not pro.HasExited
                Application.DoEvents()
            End While

            pro.Dispose()
            pro.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Like the two-argument overload, but it also sets the working folder. Each of programpath and
    ''' programattribute is applied only when it is not empty. The parameter order here (path, then
    ''' arguments) differs from StartWindowsHiddenProcess (arguments, then path).
    ''' </summary>
    Public Function StartWindowsProcess(programname As String, programpath As String, programattribute As String) As Boolean
        Try
            Dim pro As New Process()
            pro.StartInfo.FileName = programname
            If Not programpath = "" Then
                pro.StartInfo.WorkingDirectory = programpath
            End If
            If Not programattribute = "" Then
                pro.StartInfo.Arguments = programattribute
            End If
            pro.Start()
            While Not pro.HasExited
                Application.DoEvents()
            End While
            pro.Dispose()
            pro.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Starts a program with a hidden window and returns its Process as Object without waiting, so
    ''' the caller is responsible for it. Empty path or arguments leave the matching StartInfo
    ''' fields unset.
    ''' </summary>
    Public Function StartWindowsHiddenProcess(programname As String, programattribute As String, programpath As String)
        Dim pro As New Process()
        pro.StartInfo.FileName = programname
        pro.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        If Not programpath = "" Then
            pro.StartInfo.WorkingDirectory = programpath
        End If
        If Not programattribute = "" Then
            pro.StartInfo.Arguments = programattribute
        End If
        pro.Start()
        Return pro
    End Function
#End Region

#Region "Attributes Tools"
    ''' <summary>
    ''' Tests the ReadOnly bit of a file or folder through the VB GetAttr function. There is no Try,
    ''' so whatever GetAttr throws for a bad path reaches the caller.
    ''' </summary>
    Public Function IsReadOnly(ByVal PathName As String) As Boolean
        Dim retval As Boolean = False

        If (GetAttr(PathName) And vbReadOnly) <> 0 Then
            retval = True
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Replaces the file's whole attribute set with System alone, so Hidden, ReadOnly, Archive and
    ''' any other bits are all cleared at once. The return type is Object holding a Boolean.
    ''' </summary>
    Public Function RemoveHiddenAttribute(FileName As String)
        Try
            File.SetAttributes(FileName, IO.FileAttributes.System)
        Catch ex As Exception
            ' Execution pauses here only when a debugger is attached; otherwise the failure just
            ' returns False.
            If Debugger.IsAttached Then Debugger.Break()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Clears ReadOnly on every file under PathName, depth first: the folder's own files, then each
    ''' subfolder recursively. It stops and returns False at the first failure, leaving files
    ''' already processed changed.
    ''' </summary>
    Public Function RemoveReadOnlyAttribute(ByVal PathName As String)
        Dim fDirectory As New IO.DirectoryInfo(PathName)
        ' These listings sit outside any Try. For the top folder a missing or denied path throws
        ' to the caller, while for a subfolder the recursive call runs inside the Try below, so
        ' the same failure becomes False.
        Dim files As IO.FileInfo() = fDirectory.GetFiles("*.*")
        Dim dirs As IO.DirectoryInfo() = fDirectory.GetDirectories("*.*")
        For Each file As IO.FileInfo In files
            Try
                If (file.Attributes And IO.FileAttributes.ReadOnly) <> 0 Then
                    ' Masking with And Not clears only the ReadOnly bit and keeps every other
                    ' attribute. Folders themselves are never changed, only files.
                    file.Attributes = file.Attributes And Not IO.FileAttributes.ReadOnly
                End If
            Catch ex As Exception
                Return False
            End Try
        Next
        For Each Dir As IO.DirectoryInfo In dirs
            Try
                If Not RemoveReadOnlyAttribute(Dir.FullName) Then Return False
            Catch ex As Exception
                Return False
            End Try
        Next
        Return True

    End Function

    ''' <summary>
    ''' Same walk and failure rules as RemoveReadOnlyAttribute, but it clears the System bit on
    ''' files.
    ''' </summary>
    Public Function RemoveSystemAttribute(ByVal PathName As String)
        Dim fDirectory As New IO.DirectoryInfo(PathName)
        Dim files As IO.FileInfo() = fDirectory.GetFiles("*.*")
        Dim dirs As IO.DirectoryInfo() = fDirectory.GetDirectories("*.*")
        For Each file As IO.FileInfo In files
            Try
                If (file.Attributes And IO.FileAttributes.System) <> 0 Then
                    file.Attributes = file.Attributes And Not IO.FileAttributes.System
                End If
            Catch ex As Exception
                Return False
            End Try
        Next
        For Each Dir As IO.DirectoryInfo In dirs
            Try
                If Not RemoveSystemAttribute(Dir.FullName) Then Return False
            Catch ex As Exception
                Return False
            End Try
        Next
        Return True

    End Function

#End Region

#Region "Search Tools"
    ''' <summary>
    ''' Collects the full path of every folder named dirname on all ready NTFS or FAT32 drives.
    ''' Drives are visited in GetDrives order, and inaccessible branches are skipped rather than
    ''' reported.
    ''' </summary>
    Public Function SearchFolder(ByVal dirname As String) As List(Of String)
        Dim results As New List(Of String)
        For Each drivePath In IO.DriveInfo.GetDrives()
            If (drivePath.IsReady) Then
                ' Drives with any other file system, such as exFAT, are not searched.
                If drivePath.DriveFormat = "NTFS" Or drivePath.DriveFormat = "FAT32" Then
                    Dim dInfo As New DirectoryInfo(drivePath.Name)
                    Try
                        ' Checks the root's direct subfolders, comparing Name with =
                        ' (case-sensitive).
                        For Each di As DirectoryInfo In dInfo.EnumerateDirectories
                            Try
                                If di.Name = dirname Then
                                    results.Add(di.FullName)
                                End If
                            Catch ex As UnauthorizedAccessException
                            End Try
                        Next

                        ' EnumerateDirectories on each root subfolder yields only its descendants,
                        ' not the subfolder itself, so nothing found by the first loop is listed
                        ' twice.
                        For Each di As DirectoryInfo In dInfo.EnumerateDirectories("*")
                            Try
                                ' dirname serves as the search pattern and is then checked again
                                ' with a case-sensitive Name comparison. A denied folder deep in
                                ' the tree throws during enumeration, and the enclosing Catch
                                ' drops the rest of that root subfolder's tree.
                                For Each sdi As DirectoryInfo In di.EnumerateDirectories(dirname, IO.SearchOption.AllDirectories)
                                    Try
                                        If sdi.Name = dirname Then
                                            results.Add(sdi.FullName)
                                        End If
                                    Catch ex As UnauthorizedAccessException
                                    End Try
                                Next
                            Catch ex As UnauthorizedAccessException
                            End Try

                        Next
                    Catch ex As DirectoryNotFoundException
                    Catch ex As UnauthorizedAccessException
                    Catch ex As PathTooLongException
                    End Try
                End If
            End If
        Next

        Return results
    End Function

    ''' <summary>
    ''' Depth-first, case-insensitive search under startingpath. When a folder at any depth matches,
    ''' dirname is overwritten with its full path, which begins with startingpath in lowercase. A
    ''' folder that throws counts as a miss, and the search moves on to its next sibling.
    ''' </summary>
    Public Function SearchFolder(ByVal startingpath As String, ByRef dirname As String) As Boolean
        Try
            If Not System.IO.Directory.Exists(startingpath.ToLower) Then Return False
            Dim subdirs As String()
            subdirs = System.IO.Directory.GetDirectories(startingpath.ToLower)
            For Each subdir As String In subdirs
                If System.IO.Path.GetFileName(subdir).ToLower = dirname.ToLower Then
                    dirname = subdir
                    Return True
                End If
            Next

            Dim folders As String()
            folders = System.IO.Directory.GetDirectories(startingpath.ToLower)
            For Each Folder In folders
                If SearchFolder(Folder, dirname) Then
                    Return True
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Collects the full path of every file named filename on all ready NTFS or FAT32 drives: first
    ''' the files in each root, then every file below each root subfolder.
    ''' </summary>
    Public Function SearchFile(ByVal filename As String) As List(Of String)
        Dim results As New List(Of String)
        For Each drivePath In IO.DriveInfo.GetDrives()
            If (drivePath.IsReady) Then
                If drivePath.DriveFormat = "NTFS" Or drivePath.DriveFormat = "FAT32" Then
                    Dim dInfo As New DirectoryInfo(drivePath.Name)
                    Try
                        For Each fi As FileInfo In dInfo.EnumerateFiles
                            Try
                                If fi.Name = filename Then
                                    results.Add(fi.FullName)
                                End If
                            Catch ex As UnauthorizedAccessException
                            End Try
                        Next

                        For Each di As DirectoryInfo In dInfo.EnumerateDirectories("*")
                            Try
                                ' filename is used as the search pattern and then compared
                                ' exactly. As in SearchFolder, a denied folder ends the search of
                                ' the root subfolder that contains it.
                                For Each sfi As FileInfo In di.EnumerateFiles(filename, SearchOption.AllDirectories)
                                    Try
                                        If sfi.Name = filename Then
                                            results.Add(sfi.FullName)
                                        End If
                                    Catch ex As UnauthorizedAccessException
                                    End Try
                                Next
                            Catch ex As UnauthorizedAccessException
                            End Try

                        Next
                    Catch ex As DirectoryNotFoundException
                    Catch ex As UnauthorizedAccessException
                    Catch ex As PathTooLongException
                    End Try
                End If
            End If
        Next

        Return results
    End Function

    ''' <summary>
    ''' Finds files named filename inside folders named dirname on every ready NTFS or FAT32 drive.
    ''' Matching folders are looked for only beneath each root subfolder, so files in a drive's root
    ''' and a root-level folder named dirname are not searched. Errors are written to the console
    ''' and skipped.
    ''' </summary>
    Public Function SearchFile(ByVal filename As String, ByVal dirname As String, returnonfirstfound As Boolean) As List(Of String)
        Dim results As New List(Of String)
        Dim localresults As New List(Of String)
        For Each drivePath In IO.DriveInfo.GetDrives()
            If (drivePath.IsReady) Then
                If drivePath.DriveFormat = "NTFS" Or drivePath.DriveFormat = "FAT32" Then
                    Dim dInfo As New DirectoryInfo(drivePath.Name)
                    Try
                        For Each di As DirectoryInfo In dInfo.EnumerateDirectories("*")
                            Try
                                For Each sdi As DirectoryInfo In di.EnumerateDirectories(dirname, IO.SearchOption.AllDirectories)
                                    Try
                                        localresults.Add(sdi.FullName)
                                        ' The file search covers the whole tree under the matched
                                        ' folder. If two nested folders both match dirname, a file
                                        ' inside the inner one is listed once for each.
                                        For Each fi As FileInfo In sdi.EnumerateFiles(filename, SearchOption.AllDirectories)
                                            Try
                                                results.Add(fi.FullName)
                                                ' With returnonfirstfound the list returned holds
                                                ' exactly one path.
                                                If returnonfirstfound = True Then Return results
                                            Catch ex As UnauthorizedAccessException
                                                Console.WriteLine("UnAuthFile: {0}", ex.Message)
                                            End Try
                                        Next
                                    Catch ex As UnauthorizedAccessException
                                    End Try
                                Next
                            Catch ex As UnauthorizedAccessException
                            End Try
                        Next
                    Catch ex As DirectoryNotFoundException
                        Console.WriteLine("{0}", ex.Message)
                    Catch ex As UnauthorizedAccessException
                        Console.WriteLine("UnAuthDir: {0}", ex.Message)
                    Catch ex As PathTooLongException
                        Console.WriteLine("{0}", ex.Message)
                    End Try
                End If
            End If
        Next

        Return results
    End Function

    ''' <summary>
    ''' Returns files matching filter directly in startingpath, plus matches in each of its
    ''' subfolders searched with searchoption. TopDirectoryOnly therefore reaches one level down and
    ''' AllDirectories reaches the whole tree.
    ''' </summary>
    Public Function SearchFiles(ByVal startingpath As String, filter As String, searchoption As SearchOption) As FileInfo()
        Try
            Dim mydir = New DirectoryInfo(startingpath)
            Dim results As FileInfo() = mydir.GetFiles(filter)
            For Each di As DirectoryInfo In mydir.EnumerateDirectories("*")
                Try
                    ' A subfolder whose listing is denied adds nothing, and the search goes on
                    ' with the next one. Any other exception reaches the outer Catch and makes the
                    ' whole result Nothing.
                    results = results.Union(di.GetFiles(filter, searchoption)).ToArray()
                Catch ex As UnauthorizedAccessException
                End Try
            Next

            Return (results)
        Catch ex As Exception
            ' Failure returns Nothing, not an empty array, so callers must check for Nothing
            ' before looping.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks for filename among the files directly inside Documents, Recent, Favorites and Desktop,
    ''' in that list order, without descending into subfolders. The result is keyed by file name, so
    ''' it holds at most one entry, mapping filename to the first folder where it was found.
    ''' </summary>
    Public Function SearchSpecialFolders(ByVal filename As String) As Dictionary(Of String, String)
        Dim res As New Dictionary(Of String, String)
        Dim SpecialFolderList As New ArrayList

        SpecialFolderList.AddRange(New String() {Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                                                 Environment.GetFolderPath(Environment.SpecialFolder.Recent),
                                                 Environment.GetFolderPath(Environment.SpecialFolder.Favorites),
                                                 My.Computer.FileSystem.SpecialDirectories.Desktop.ToString(),
                                                 My.Computer.FileSystem.SpecialDirectories.MyDocuments})

        For Each str As String In SpecialFolderList
            ' GetFolderPath gives "" for a folder this system does not have.
            If str = "" Then Continue For
            Dim dInfo As New DirectoryInfo(str)
            Try
                For Each fi As FileInfo In dInfo.EnumerateFiles
                    Try
                        If fi.Name = filename AndAlso Not res.ContainsKey(fi.Name) Then
                            ' Keys are file names and every hit has the name filename, so only
                            ' the first hit is kept.
                            res.Add(fi.Name, fi.DirectoryName)
                        End If
                    Catch ex As UnauthorizedAccessException
                    End Try
                Next
            Catch ex As DirectoryNotFoundException
            Catch ex As UnauthorizedAccessException
            Catch ex As PathTooLongException
            End Try
        Next
        Return res
    End Function

    ''' <summary>
    ''' Looks for filename across every ready NTFS or FAT32 drive, returning at most one entry that
    ''' maps the name to the folder where it was first found. Unlike SearchFile, it lists every file
    ''' and compares names exactly (case-sensitive) instead of filtering with a pattern.
    ''' </summary>
    Public Function SearchPCFiles(ByVal filename As String) As Dictionary(Of String, String)
        Dim res As New Dictionary(Of String, String)
        For Each drivePath In IO.DriveInfo.GetDrives()
            If (drivePath.IsReady) Then
                If drivePath.DriveFormat = "NTFS" Or drivePath.DriveFormat = "FAT32" Then
                    Dim dInfo As New DirectoryInfo(drivePath.Name)
                    Try
                        For Each fi As FileInfo In dInfo.EnumerateFiles
                            Try
                                If fi.Name = filename AndAlso Not res.ContainsKey(fi.Name) Then
                                    ' Keyed by file name, so only the first hit with the name is
                                    ' kept.
                                    res.Add(fi.Name, fi.DirectoryName)
                                End If
                            Catch ex As UnauthorizedAccessException
                            End Try
                        Next

                        For Each di As DirectoryInfo In dInfo.EnumerateDirectories("*")
                            Try
                                ' A denied folder anywhere below a root subfolder ends the listing
                                ' of that whole subfolder.
                                For Each sfi As FileInfo In di.EnumerateFiles("*", IO.SearchOption.AllDirectories)
                                    Try
                                        If sfi.Name = filename AndAlso Not res.ContainsKey(sfi.Name) Then
                                            res.Add(sfi.Name, sfi.DirectoryName)
                                        End If
                                    Catch ex As UnauthorizedAccessException
                                    End Try
                                Next
                            Catch ex As UnauthorizedAccessException
                            End Try
                        Next
                    Catch ex As DirectoryNotFoundException
                    Catch ex As UnauthorizedAccessException
                    Catch ex As PathTooLongException
                    End Try
                End If
            End If
        Next

        Return res
    End Function
#End Region

#Region "Hidden File Tools"
    ''' <summary>
    ''' Swaps the extension of a path, e.g. "C:\a\b.txt" with ".bak" gives "C:\a\b.bak".
    ''' newextension must include its dot: "bak" would give "C:\a\bbak". A name without a folder,
    ''' such as "b.txt", gives "b.bak".
    ''' </summary>
    Public Function SetExtension(ByVal filename As String, ByVal newextension As String) As String
        Try
            Dim mystr As String = Path.GetDirectoryName(filename)
            ' GetDirectoryName returns the folder without a trailing separator, so one is added
            ' back.
            If mystr <> "" Then mystr = mystr & "\"
            Return mystr & Path.GetFileNameWithoutExtension(filename) & newextension
        Catch ex As Exception
            ' Any exception from the Path calls returns Nothing.
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Clears System and then adds Hidden, keeping the other attribute bits. The two changes are
    ''' separate writes, so if the second fails the file has already lost System and the function
    ''' returns False.
    ''' </summary>
    Public Function SetHiddenAttribute(FileName As String)
        Try
            File.SetAttributes(FileName, File.GetAttributes(FileName) And Not FileAttributes.System)
            File.SetAttributes(FileName, File.GetAttributes(FileName) Or FileAttributes.Hidden)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

#Region "Image Tools"
    ''' <summary>
    ''' Shrinks a rectangle by a padding and moves it inside, e.g. 100 x 50 at (0,0) with padding 5
    ''' on every side gives 90 x 40 at (5,5).
    ''' </summary>
    Public Function AdjustRect(ByVal BaseRect As Rectangle, ByVal Pad As Padding) As Rectangle
        If BaseRect.Width = 0 Then
            ' A zero side becomes 1 before the padding is taken off, so the result can be
            ' negative: width 0 with padding 2 on each side gives 1 - 4 = -3.
            BaseRect.Width += 1
        End If
        If BaseRect.Height = 0 Then
            BaseRect.Height += 1
        End If

        BaseRect.Width -= Pad.Horizontal()
        BaseRect.Height -= Pad.Vertical()
        ' Offset moves X and Y by the left and top padding only; the right and bottom padding were
        ' removed from the size.
        BaseRect.Offset(Pad.Left, Pad.Top)

        Return BaseRect
    End Function

    ''' <summary>
    ''' Returns a copy of the image file while leaving the file itself free. GDI+ keeps a file
    ''' locked while a Bitmap loaded from it is alive, so the copy is taken and the original
    ''' disposed to release the file. The caller owns the returned bitmap.
    ''' </summary>
    Public Function LoadAndFreeImage(FileName As String) As Image
        Dim oldImage As Bitmap
        Dim retBmp As Bitmap

        Try
            oldImage = New Bitmap(FileName)
            retBmp = New Bitmap(oldImage)
            oldImage.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return retBmp

    End Function

    ''' <summary>
    ''' Returns a new bitmap of the same size with every pixel's alpha scaled by opacity. The new
    ''' bitmap starts fully transparent, so lowering opacity lets whatever it is later drawn over
    ''' show through. Any failure returns Nothing.
    ''' </summary>
    Public Function SetImageOpacity(ByVal image As Image, ByVal opacity As Single) As Image
        Try
            'create a Bitmap the size of the image provided  
            Dim bmp As New Bitmap(image.Width, image.Height)
            'create a graphics object from the image  
            Using graphics As Graphics = Graphics.FromImage(bmp)
                'create a color matrix object  
                Dim colormatrix As New ColorMatrix()
                ' A new ColorMatrix is the identity, and Matrix33 multiplies alpha only, so
                ' opacity 0.4 turns an opaque pixel's alpha of 255 into about 102 and leaves its
                ' color unchanged.
                colormatrix.Matrix33 = opacity
                'create image attributes  
                Dim imgAttribute As New ImageAttributes()
                'set the color(opacity) of the image  
                imgAttribute.SetColorMatrix(colormatrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
                'now draw the image  
                graphics.DrawImage(image, New Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imgAttribute)
            End Using
            ' The caller owns the returned bitmap; the source image is not disposed.
            Return bmp
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

#Region "Web Tools"
    Public Function GetDownloadsSpecialFolder() As String
        Dim pathDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Return Replace(pathDocuments, "Documents", "Downloads")
    End Function

    ''' <summary>
    ''' Sends a HEAD request and returns True only for status 200. A null url returns False before
    ''' any request is made.
    ''' </summary>
    Public Function IsSiteUp(ByVal url As String, ByVal credentials As ICredentials) As Boolean
        Dim result As Boolean = False
        If IsNothing(url) Then
            Return result
        Else
            Try
                ' A non-http URL makes WebRequest.Create return another request type, so the
                ' assignment to HttpWebRequest fails and the Catch returns False.
                Dim req As HttpWebRequest = WebRequest.Create(url)
                req.Credentials = credentials
                ' HEAD asks only for headers, so no page body is downloaded.
                req.Method = "HEAD"
                Using resp As HttpWebResponse = req.GetResponse()
                    ' Error statuses make GetResponse throw and end in the Catch, and other
                    ' success codes such as 204 also give False.
                    result = If(resp Is Nothing, False, resp.StatusCode = HttpStatusCode.OK)
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return result
        End If
    End Function

    ''' <summary>
    ''' Passes the URL to the non-waiting StartWindowsProcess overload and ignores whether it
    ''' started.
    ''' </summary>
    Public Sub ShowWebPage(ByVal url As String)
        StartWindowsProcess(url)
    End Sub

    ''' <summary>
    ''' Downloads a page with GET and returns its text with scripts, styles, declarations, tags and
    ''' comments removed. Entities such as "&amp;amp;" and the whitespace between tags are left as
    ''' they are. Any failure returns Nothing.
    ''' </summary>
    Public Function ScrapeWebPage(url As String) As String
        Dim str As String = ""
        Try
            Dim cred As NetworkCredential = CredentialCache.DefaultCredentials
            Dim req As WebRequest = WebRequest.Create(url)
            req.ContentType = "text/html"
            req.Method = "GET"
            req.Proxy.Credentials = CredentialCache.DefaultCredentials
            Dim defaultWebProxy As IWebProxy = WebRequest.GetSystemWebProxy()
            ' The request then goes through the system proxy settings.
            req.Proxy = defaultWebProxy
            ' A response that is not HTTP gives Nothing here, and reading its stream throws into
            ' the Catch, which returns Nothing.
            Dim uresponse = TryCast(req.GetResponse(), HttpWebResponse)
            str = "Extracting..." + Environment.NewLine
            Using reader As New StreamReader(uresponse.GetResponseStream())
                str = reader.ReadToEnd()
                reader.Close()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
        ' Script and style blocks go first, with their bodies, before the tags are stripped.
        str = Regex.Replace(str, "<script.*?</script>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        str = Regex.Replace(str, "<style.*?</style>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        ' Removes "<!" constructs such as the DOCTYPE, up to their first ">".
        str = Regex.Replace(str, "<!(.|\s)*?>", "")
        ' A tag must start with a letter after "<" or "</", so literal text such as "a < b"
        ' survives. The Catch above is the only error handling, so these replacements run only on
        ' text that downloaded successfully.
        str = Regex.Replace(str, "</?[a-z][a-z0-9]*[^<>]*>", "", RegexOptions.IgnoreCase)
        str = Regex.Replace(str, "<!--(.|\s)*?-->", "")
        Return str
    End Function

#End Region

#Region "String"

    ''' <summary>
    ''' A single word longer than maxlenght is cut to maxlenght - 1 characters plus ".", e.g.
    ''' "Internazionale" with 8 gives "Interna.". A maxlenght below 1 makes Left throw. With several
    ''' words, words are kept in order until the running length, counting one space per word,
    ''' reaches maxlenght. When the text is 4 or more characters over, the first two-letter word is
    ''' dropped, and the longest word read (the later of equal ones) may be cut by the overflow and
    ''' ended with ".".
    ''' </summary>
    Public Function GetShorted(ByVal str As String, ByVal maxlenght As Integer) As String
        Dim removelettercount, lettercount, longestwordindex, droppedwordindex, i, keptletters As Integer
        Dim thestr As String = ""
        Dim words As String()
        Dim singleword As String
        Dim mustremoveletter As Boolean
        ' removelettercount is first the whole text's overflow and decides whether a two-letter
        ' word may be dropped; it is recomputed below from the words actually counted.
        removelettercount = Len(str) - maxlenght
        If removelettercount >= 4 Then mustremoveletter = True

        words = Split(str, " ")
        droppedwordindex = -1
        If words.Count > 1 Then
            For Each singleword In words
                singleword = Trim(singleword)
                ' The current word is trimmed, but the stored longest word is measured untrimmed.
                ' longestwordindex starts at 0, and >= lets a later word of equal length take
                ' over.
                If Len(singleword) >= Len(words(longestwordindex)) Then longestwordindex = i
                ' Only the first two-letter word can be dropped, and its length is not added to
                ' lettercount.
                If Len(singleword) = 2 And mustremoveletter = True Then
                    mustremoveletter = False
                    droppedwordindex = i
                Else
                    lettercount = lettercount + Len(singleword.Trim) + 1
                    ' Exit For leaves i on the word that reached the limit, because i is
                    ' incremented only after this test, so the output loop below still includes
                    ' that word.
                    If lettercount >= maxlenght Then Exit For
                End If

                i += 1
            Next
            ' Example with "Football Club Internazionale Milano" and 20: the counts run 9, 14 and
            ' 29, stopping at index 2, so the overflow is 9. Internazionale, the longest word,
            ' keeps 14 - 9 = 5 letters, giving "Football Club Inter.", which is exactly 20
            ' characters.
            removelettercount = lettercount - maxlenght
            ' When every word was counted without reaching the limit, i equals words.Count, and
            ' Math.Min keeps k inside the array.
            For k = 0 To Math.Min(i, words.Count - 1)
                If (droppedwordindex < 0 Or k <> droppedwordindex) Then
                    If k = longestwordindex And lettercount > maxlenght Then
                        keptletters = Len(words(k)) - removelettercount
                        ' The dot and a space are appended; the final TrimEnd removes the last
                        ' space.
                        thestr = thestr & Left(words(k), keptletters) & ". "
                    Else
                        thestr = thestr & words(k) & " "
                    End If
                End If
            Next
        Else
            ' With no space in str, words(0) is the whole string.
            Dim firstwordlength As Integer = words(0).Length
            If firstwordlength <= maxlenght Then
                thestr = str
            Else
                thestr = Left(str, maxlenght - 1) & "."
            End If
        End If

        Return thestr.TrimEnd()
    End Function

    ''' <summary>
    ''' Returns each run of consecutive digits as an Integer, in order: "a12b345" gives 12 and 345,
    ''' and "-5" gives 5 because the sign is not a digit. A string with no digits gives a list
    ''' holding a single 0. A null input makes ToCharArray throw, and the Catch returns Nothing.
    ''' </summary>
    Public Function FindNumbers(str As String) As List(Of Integer)
        Try
            Dim nuovaStringa As String = New String(str.ToCharArray)
            Dim newlist As New List(Of Integer)
            Dim numstring As String = ""
            ' Each character comes through as a one-character String and is converted back to Char
            ' for IsDigit.
            For Each carattere As String In nuovaStringa
                If Char.IsDigit(carattere) Then
                    numstring = (numstring + carattere)
                ElseIf Not numstring = "" Then
                    Dim myval As Integer = New Integer()
                    ' A run too long for Integer, such as "99999999999", fails TryParse and is
                    ' added as 0.
                    Integer.TryParse(numstring, myval)
                    newlist.Add(myval)
                    numstring = ""
                End If
            Next
            ' A digit run at the very end has no following non-digit to flush it, so it is added
            ' here.
            If Not numstring = "" Then
                Dim myval As Integer = New Integer()
                Integer.TryParse(numstring, myval)
                newlist.Add(myval)
                numstring = ""
            Else
                ' The 0 is added only when nothing was found, so callers cannot tell the text "0"
                ' apart from text with no digits.
                If newlist.Count = 0 Then newlist.Add(0)
            End If


            Return newlist
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ReplaceBackSlashesWithSlashes(ByVal str As String) As String
        ' Every backslash is replaced, e.g. "C:\a\b" becomes "C:/a/b".
        Return Replace(str, "\", "/")
    End Function

    Public Function ReplaceSlashesWithBackSlashes(ByVal str As String) As String
        ' Every forward slash is replaced, e.g. "a/b/c" becomes "a\b\c".
        Return Replace(str, "/", "\")
    End Function

#End Region

    ''' <summary>
    ''' Returns True when the drive holding foldername has strictly more free space than the
    ''' folder's current size, as summed by GetFolderSize.
    ''' </summary>
    Public Function CheckFreeSpace(foldername As Object) As Boolean
        Dim thefoldersize As Long
        Dim thedrive As String
        thefoldersize = GetFolderSize(foldername)
        ' The root is compared with drive names such as "C:\" using case-sensitive equality, so
        ' "c:\data" yields "c:\", matches no drive and returns False. A relative path has an empty
        ' root and also returns False.
        thedrive = System.IO.Path.GetPathRoot(foldername)
        For Each dr As DriveInfo In My.Computer.FileSystem.Drives
            If dr.Name = thedrive Then
                If dr.AvailableFreeSpace > thefoldersize Then Return True
                Return False
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sums file lengths under dirpath, recursing into every subfolder when includeSubfolders is
    ''' True. An exception stops the sum for that folder and returns what was added so far, so a
    ''' missing folder gives 0 and a denied subfolder adds only part of its size.
    ''' </summary>
    Public Function GetFolderSize(ByVal dirpath As String, Optional ByVal includeSubfolders As Boolean = True) As Long
        Dim dirs As DirectoryInfo = New DirectoryInfo(dirpath)
        Dim totalSize As Long

        Try
            For Each file As System.IO.FileInfo In dirs.GetFiles()
                totalSize = totalSize + file.Length
            Next

            If includeSubfolders Then
                For Each dir As System.IO.DirectoryInfo In dirs.GetDirectories
                    ' The recursive call always passes True, so the flag affects only the top
                    ' level.
                    totalSize = totalSize + GetFolderSize(dir.FullName, True)
                Next
            End If
        Catch ex As Exception
        End Try
        Return totalSize
    End Function


#Region "Registry And Path Functions"
    ''' <summary>
    ''' Calls shell32 to resolve a known-folder GUID to a path; the Integer result is the HRESULT.
    ''' </summary>
    <DllImport("shell32.dll")>
    Public Function SHGetKnownFolderPath(ByVal rfid As Guid, ByVal dwFlags As UInteger, ByVal hToken As IntPtr, ByRef pszPath As StringBuilder) As Integer
    End Function

    ''' <summary>
    ''' Resolves "Documents" or "Downloads" (see SearchKnownFolders) to its path through shell32,
    ''' ignoring the HRESULT and any exception. If the call throws, the buffer stays empty and an
    ''' empty string is returned.
    ''' </summary>
    Public Function GetKnownFolderPath(ByVal foldername As String) As String
        Dim s As New StringBuilder(300)
        Try
            SHGetKnownFolderPath(SearchKnownFolders(foldername), 0, Nothing, s)

        Catch ex As Exception
        End Try
        Return s.ToString
    End Function

    ''' <summary>
    ''' Returns "32b" when PROCESSOR_ARCHITECTURE is missing, empty, or starts with "x86" in any
    ''' case, and "64b" otherwise, e.g. "AMD64" gives "64b". IIf picks the number 32 or 64 and "b"
    ''' is appended to its text.
    ''' </summary>
    Public Function GetOSArchitectureLegacy() As String
        ' QUERY THE VALUE OF PROCESSOR_ARCHITECTURE
        Dim arch As String = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
        Return IIf(String.IsNullOrEmpty(arch) OrElse
           String.Compare(arch, 0, "x86", 0, 3, True) = 0, 32, 64).ToString + "b"
    End Function

    ''' <summary>
    ''' IntPtr.Size reflects the running process, so a 32-bit process on 64-bit Windows returns
    ''' "32b".
    ''' </summary>
    Public Function GetOSRunningMode() As String
        ' RETURN A VALUE THAT INDICATES WHETHER THIS IS A 32-
        ' OR 64-BIT PROCESS
        If IntPtr.Size = 8 Then
            Return "64b"
        Else
            Return "32b"
        End If
    End Function

    ''' <summary>
    ''' Maps the platform and the major and minor version numbers to a Windows name. Any number not
    ''' listed, including majors above 6, leaves "Unknown OS".
    ''' </summary>
    Public Function GetOSVersion() As String
        Dim os As String = "Unknown OS"
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                os = "Windows 3.1"
            Case PlatformID.Win32Windows
                ' NOTE: The value for WIN32Windows is different from
                '       the value for Windows 95, etc! These are
                '       codes internal to .NET
                Select Case Environment.OSVersion.Version.Minor
                    Case 0 : os = "Windows 95"
                    Case 10 : os = "Windows 98"
                    Case 90 : os = "Windows ME"
                End Select
            Case PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        os = "Windows NT 3.51"
                    Case 4
                        os = "Windows NT 4.0"
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0 : os = "Windows 2000"
                            Case 1 : os = "Windows XP"
                            Case 2 : os = "Windows 2003"
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                ' For version 6.x the number alone does not separate client and
                                ' server editions, so the name reported by My.Computer.Info
                                ' decides.
                                If My.Computer.Info.OSFullName.IndexOf("Vista") <> -1 Then
                                    os = "Windows Vista"
                                Else
                                    os = "Windows 2008 Longhorn"
                                End If
                            Case 1
                                If My.Computer.Info.OSFullName.IndexOf("Windows 7") <> -1 Then
                                    os = "Windows 7"
                                Else
                                    os = "Windows Server 2008"
                                End If
                            Case 2
                                ' For minors 2 and 3 there is no server name: if the full name
                                ' does not match, the result stays "Unknown OS".
                                If My.Computer.Info.OSFullName.IndexOf("Windows 8") <> -1 Then
                                    os = "Windows 8"
                                End If
                            Case 3
                                If My.Computer.Info.OSFullName.IndexOf("Windows 8.1") <> -1 Then
                                    os = "Windows 8.1"
                                End If
                        End Select
                End Select
        End Select
        Return os
    End Function

    ''' <summary>
    ''' Reads the default (unnamed) value of a subkey under HKEY_LOCAL_MACHINE, opened read-only. A
    ''' missing subkey returns an empty string.
    ''' </summary>
    Public Function ReadRegistryKeyDefaultValue(KeyTree As String) As String
        Try
            Dim myValue As String = ""
            Dim k As Microsoft.Win32.RegistryKey
            ' Registry.LocalMachine uses the registry view that matches the running process's
            ' bitness.
            k = Microsoft.Win32.Registry.LocalMachine

            Dim myKey As Microsoft.Win32.RegistryKey = k.OpenSubKey(KeyTree, False)
            If myKey IsNot Nothing Then
                myValue = CStr(myKey.GetValue(""))
                myKey.Close()
            End If

            Return myValue

        Catch ex As Exception
            ' Any exception returns False, which the String return type turns into the text
            ' "False".
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only the exact spellings listed match: "DOCUMENTS" falls to Case Else, which returns
    ''' Nothing, the default Guid.
    ''' </summary>
    Public Function SearchKnownFolders(FolderName As String) As Guid
        Select Case FolderName
            Case "Documents", "documents"
                Return New Guid("FDD39AD0-238F-46AF-ADB4-6C85480369C7")
            Case "downloads", "Downloads"
                Return New Guid("374DE290-123F-4565-9164-39C4925E467B")
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Reads a named value under HKEY_LOCAL_MACHINE, trying the 64-bit registry view first and then
    ''' the 32-bit view, so the 64-bit value wins when both exist. A missing key or value returns
    ''' Nothing.
    ''' </summary>
    Public Function ReadRegistryKeyValue(KeyTree As String, KeyName As String) As String
        Dim KeyValue As String
        Try
            Dim registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            Dim subKeyCount = registryKey.SubKeyCount
            Dim registrySubKey As Microsoft.Win32.RegistryKey = registryKey.OpenSubKey(KeyTree, False)
            ' If the subkey is missing, OpenSubKey returns Nothing and this line throws; the empty
            ' Catch lets the 32-bit attempt run. A number value comes back as its text through
            ' implicit conversion.
            KeyValue = registrySubKey.GetValue(KeyName)
            If Not IsNothing(KeyValue) Then
                Return KeyValue
            End If
        Catch ex As Exception
        End Try
        Try
            Dim registryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            Dim subKeyCount = registryKey.SubKeyCount

            Dim registrySubKey As Microsoft.Win32.RegistryKey = registryKey.OpenSubKey(KeyTree, False)
            Dim KeyValue2 As String = registrySubKey.GetValue(KeyName)
            If Not IsNothing(KeyValue2) Then
                Return KeyValue2
            End If
        Catch ex As Exception
            ' A failure in the 32-bit attempt also gives Nothing.
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes a window the child of another; StartDosProcess uses it to place a console inside a
    ''' form.
    ''' </summary>
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Integer

    ''' <summary>
    ''' Moves and resizes a window; a nonzero bRepaint asks for it to be repainted after the move.
    ''' </summary>
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As Integer, ByVal x As Integer, _
        ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    ''' <summary>
    ''' Calls user32's GetWindowRect under the name GetWindow. The RECT it fills is left, top,
    ''' right, bottom, so lpRect's Width and Height receive the right and bottom edges, not a size.
    ''' </summary>
    Private Declare Function GetWindow Lib "user32" Alias "GetWindowRect" (ByVal hwnd As IntPtr,
                                                                           ByRef lpRect As System.Drawing.Rectangle) As Integer

    ''' <summary>
    ''' SendMessage sends Msg to the window hWnd and does not return until that window has handled
    ''' it.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Public Function SendMessage(ByVal hWnd As Int32, ByVal Msg As UInt32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    End Function
#End Region

End Module
