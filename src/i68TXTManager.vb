''' <summary>
''' Reads a UTF-8 text file either whole, through ReadFile, or as a list of lines, through
''' ReadLines, opening it fresh on each call. FileName gains a .txt extension when it contains no
''' dot, and both reads return Nothing instead of throwing when the file cannot be opened or read.
''' </summary>
Public Class i68TXTManager

#Region " Variables "

    Private _FileName As String

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    Public Sub New(ByVal Filename As String)

        Me.FileName = Filename

    End Sub

#End Region

#Region " Methods "

    Public Function ReadFile() As String

        Try

            Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.UTF8)
            Dim texto As String = sr.ReadToEnd
            sr.Close()
            Return texto

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    Public Function ReadLines() As List(Of String)

        Try

            Dim listatexto As New List(Of String)
            Dim sr As New System.IO.StreamReader(FileName, System.Text.Encoding.UTF8)

            ' An empty file gives an empty list, not Nothing; Nothing is returned only when the
            ' read fails.
            Do While sr.Peek <> -1
                listatexto.Add(sr.ReadLine)
            Loop

            sr.Close()
            Return listatexto

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

#End Region

#Region " Properties "

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
            If InStr(_FileName, ".") = 0 Then _FileName = _FileName & ".txt"
        End Set
    End Property

#End Region

End Class
