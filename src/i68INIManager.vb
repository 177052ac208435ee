' Reads and writes one key of a settings file, using the Win32 profile functions for sectioned INI
' access and a plain line scan for UTF-8 files. Callers set FileName, SectionName and KeyName,
' then call ReadKey or WriteKey; ReadUTF8Key instead scans lines for a key passed in. ReadKey
' reports an empty result through a private event that sets KeyReadError, and the flag stays set
' until ClearError.
Imports System.IO
Imports System.Text

Public Class i68INIManager

#Region " DllImports "

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    Private Declare Auto Function GetPrivateProfileStringW Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" ( _
        ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Integer


#End Region

#Region " Variables "

    Private _FileName As String
    ''' <summary>
    ''' Sticky flag: set by ReadKey through KeyReadErrorDetected and reset only by ClearError.
    ''' </summary>
    Private _KeyReadError As Boolean

#End Region

#Region " Constructors / Destructors "

    Public Sub New()
    End Sub

#End Region

#Region " Properties "

    Public Property SectionName() As String

    Public Property KeyName() As String

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
            If InStr(_FileName, ".") = 0 Then _FileName = _FileName & ".ini"
            ' A name without ":\" is taken as relative to the application folder, so "settings"
            ' becomes StartupPath\settings.ini; UNC paths and relative paths that include folders
            ' are prefixed as well.
            If InStr(_FileName, ":\") = 0 Then _FileName = Application.StartupPath & "\" & _FileName
        End Set
    End Property

    Public ReadOnly Property KeyReadError() As Boolean
        Get
            Return _KeyReadError
        End Get
    End Property

#End Region

#Region " Events "

    'faceando o evento
    Private Delegate Sub KeyReadErrorDetectedEventHandler()
    'evento
    Private Event KeyReadErrorDetected As KeyReadErrorDetectedEventHandler

    'método de resposta
    Private Sub OnKeyReadErrorDetected() Handles Me.KeyReadErrorDetected
        _KeyReadError = True
    End Sub

#End Region

#Region " Methods "

    Public Sub ClearError()
        _KeyReadError = False
    End Sub

    ''' <summary>
    ''' Returns the remainder of the first line that starts, after any indent, with "key=",
    ''' ignoring sections. Returns Nothing when no line matches or the file cannot be read.
    ''' </summary>
    Public Function ReadUTF8Key(ByVal searchingkey As Object) As String

        Try

            Dim sr As New StreamReader(FileName, System.Text.Encoding.UTF8)
            Dim leituralida, keyreturned As String
            Dim ind As Integer
            keyreturned = Nothing
            Do Until sr.Peek = -1
                leituralida = sr.ReadLine
                ' Only the first occurrence of key= on a line is checked. For key Path, the line
                ' "GamePath=x" matches at column 5 after "Game", which is not blank, so the line
                ' is skipped rather than searched further.
                ind = InStr(leituralida, searchingkey & "=")
                If ind > 0 AndAlso Left(leituralida, ind - 1).Trim() = "" Then
                    ' Returns the rest of the line unchanged, keeping trailing spaces. A line such
                    ' as "Path = x" does not match at all, because of the space before =.
                    keyreturned = Mid(leituralida, ind + Len(searchingkey & "="))
                    Exit Do
                End If
            Loop
            sr.Close()
            Return keyreturned

        Catch ex As Exception

            Return Nothing

        End Try


    End Function

    ''' <summary>
    ''' Reads into a 255-character buffer, so longer values come back shortened; a missing key
    ''' yields the empty default.
    ''' </summary>
    Public Function ReadKey() As String

        Dim sBuf As New StringBuilder(255)
        Dim iSize As Integer = GetPrivateProfileString(SectionName, KeyName, "", sBuf, sBuf.Capacity, _FileName)
        ' Left trims the buffer to the number of characters the API reports copying.
        Dim os As String = Left(sBuf.ToString(), iSize)

        ' In Visual Basic, a string compared with Nothing using = is equal when it is empty, so
        ' both a missing key and an empty value set the error flag.
        If sBuf.ToString() = Nothing Then
            RaiseEvent KeyReadErrorDetected()
        End If

        Return os

    End Function

    ''' <summary>
    ''' Returns the Win32 result as text: "0" means the write failed, and any other number means it
    ''' succeeded.
    ''' </summary>
    Public Function WriteKey(ByVal strKeyContent As String) As String
        Return WritePrivateProfileString(_SectionName, _KeyName, strKeyContent, _FileName)
    End Function

#End Region

End Class
