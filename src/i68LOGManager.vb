''' <summary>
''' Writes and reads a UTF-8 text log. CreateFile starts the file over with one line, WriteLine and
''' WriteSeparator append to it, and ReadFile returns the whole text. Each read and write opens and
''' closes the file itself, so no handle stays open between calls, and each reports failure by
''' returning False or Nothing instead of throwing.
''' </summary>
Public Class i68LOGManager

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

    ''' <summary>
    ''' Overwrites any existing log, since append is False; the text is followed by a line break.
    ''' </summary>
    Public Function CreateFile(ByVal Text As String) As Boolean

        Try

            Using oWrite As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.UTF8)
                oWrite.WriteLine(Text)
            End Using

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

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

    Public Function WriteLine(ByVal Text As String) As Boolean

        Try

            ' Appending creates the file when it does not exist yet.
            Using oWrite As New System.IO.StreamWriter(FileName, True, System.Text.Encoding.UTF8)
                oWrite.WriteLine(Text)
            End Using

        Catch ex As Exception

            Return False

        End Try

        Return True
    End Function

    Public Function WriteSeparator() As Boolean

        Try

            Using oWrite As New System.IO.StreamWriter(FileName, True, System.Text.Encoding.UTF8)
                oWrite.WriteLine("**************************************************")
            End Using

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

#End Region

#Region " Properties "

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
            ' ".log" is added only when the name has no dot anywhere, including in folder names.
            If InStr(_FileName, ".") = 0 Then _FileName = _FileName & ".log"
        End Set
    End Property

#End Region

End Class
