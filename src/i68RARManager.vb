' Lists and unpacks archive entries with the SharpCompress forward-only reader, one entry at a
' time as MoveToNextEntry advances. Both ExtractFiles overloads write into TargetPath, defaulting
' it to a temp folder under My Documents when unset, and pass every entry through
' IsInsideDirectory first, so entries whose paths resolve outside TargetPath are skipped. One
' overload extracts everything and returns an error message; the other extracts only entries whose
' path contains a filter and returns a Boolean. GetFileList collects file paths into FileList.
Imports System.IO
Imports SharpCompress.Common
Imports SharpCompress.Readers
Imports SharpCompress.Readers.IReaderExtensions

Public Class i68RARManager

#Region " Variables "

    Private _ArchiveName As String

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    Public Sub New(ByVal fullarchivename As String)

        ArchiveName = fullarchivename

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns Nothing when extraction succeeds, and the error's message when it fails.
    ''' </summary>
    Public Function ExtractFiles() As String

        Try

            Using stream = IO.File.OpenRead(ArchiveName)
                ' LeaveStreamOpen leaves closing the file stream to the Using block.
                Dim reader As IReader = SharpCompress.Readers.ReaderFactory.Open(stream, New ReaderOptions With {.LeaveStreamOpen = True})

                If IsNothing(TargetPath) Then
                    TargetPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\temp"
                End If
                ' CreateDirectory succeeds when the folder already exists, so repeated extractions
                ' reuse it.
                Directory.CreateDirectory(TargetPath)

                While reader.MoveToNextEntry()

                    ' An entry that fails the containment check is skipped without notice, and
                    ' extraction continues with the next one.
                    If IsInsideDirectory(TargetPath, reader.Entry.Key) Then
                        ' ExtractFullPath recreates the entry's folders under TargetPath, and
                        ' Overwrite replaces files already there.
                        reader.WriteEntryToDirectory(TargetPath, New ExtractionOptions With {.ExtractFullPath = True, .Overwrite = True})
                    End If

                End While

            End Using

            Return Nothing

        Catch ex As Exception

            Return ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Returns True once the whole archive has been read, even if no entry matched the filter.
    ''' </summary>
    Public Function ExtractFiles(ByVal filterstring As String) As Boolean

        Try

            Using stream = IO.File.OpenRead(ArchiveName)
                Dim reader As IReader = SharpCompress.Readers.ReaderFactory.Open(stream, New ReaderOptions With {.LeaveStreamOpen = True})

                If IsNothing(TargetPath) Then
                    TargetPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\temp"
                End If
                Directory.CreateDirectory(TargetPath)

                While reader.MoveToNextEntry()

                    If Not reader.Entry.IsDirectory Then

                        ' Case-insensitive substring match: the filter "data" selects
                        ' "Mods/Data/a.big". InStr returns a position, so any nonzero result
                        ' counts as a match.
                        If InStr(reader.Entry.Key.ToLower, filterstring.ToLower) AndAlso IsInsideDirectory(TargetPath, reader.Entry.Key) Then reader.WriteEntryToDirectory(TargetPath, _
                               New ExtractionOptions With {.ExtractFullPath = True, .Overwrite = True})

                    End If

                End While

            End Using

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Resolves both paths to full form and requires the entry's path to start with the root plus a
    ''' separator. With root C:\temp, "..\x" resolves to C:\x and is refused. Any exception while
    ''' resolving counts as outside.
    ''' </summary>
    Private Shared Function IsInsideDirectory(ByVal baseDir As String, ByVal entryPath As String) As Boolean
        Try
            ' An empty or missing base directory falls back to the current directory.
            Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
            ' The trailing separator stops a sibling such as C:\temp2\a from passing a prefix test
            ' against C:\temp.
            If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
            Dim full As String = Path.GetFullPath(Path.Combine(root, entryPath))
            Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds file entry paths to FileList without clearing it first, so repeated calls add the
    ''' same paths again. Returns Nothing, or the error's message when listing fails.
    ''' </summary>
    Public Function GetFileList() As String

        Try

            Using stream = File.OpenRead(ArchiveName)
                Dim reader As IReader = SharpCompress.Readers.ReaderFactory.Open(stream, New ReaderOptions With {.LeaveStreamOpen = True})

                While reader.MoveToNextEntry()

                    If Not reader.Entry.IsDirectory Then

                        FileList.Add(reader.Entry.Key)

                    End If

                End While
            End Using

            Return Nothing

        Catch ex As Exception

            Return ex.Message

        End Try
    End Function

#End Region

#Region " Properties "

    Public Property ArchiveName() As String
        Get
            Return _ArchiveName
        End Get
        Set(ByVal Value As String)
            _ArchiveName = Value
            ' .rar is added only when the name has no dot anywhere.
            If InStr(_ArchiveName, ".") = 0 Then _ArchiveName = _ArchiveName & ".rar"
        End Set
    End Property

    Public Property FileList() As New List(Of String)

    ''' <summary>
    ''' Extraction folder; ExtractFiles fills in the My Documents default when it is Nothing.
    ''' </summary>
    Public Property TargetPath() As String

#End Region

End Class
