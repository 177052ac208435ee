' Reads, rebuilds and writes the .bh index that pairs with a .big archive. The index holds a
' header with a four-character magic, a size, a big-endian entry count and one more word, followed
' by one BhFileReference per archive entry. ReadFile parses an existing index into ReferencesList
' and fills NamesList with the archive header names in the same order, so position i in both lists
' refers to the same entry. The lookup methods search those lists and leave the match position in
' CurrentReference. Regenerate builds a fresh index straight from the archive headers, while
' SaveFile writes back whatever ReferencesList holds.
Imports System.IO
Imports FifaLibrary

Public Class i68BHManager

#Region " Variables "

    Private _FileName As String
    ''' <summary>
    ''' Archive that supplies entry names and headers. The parameterless and name-based constructors
    ''' leave it Nothing until ReadFile or Regenerate opens it from BigFileName.
    ''' </summary>
    Private BigFile As FifaLibrary.FifaBigFile

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The paired archive name comes from i68Utilities.SetExtension with ".big"; the archive itself
    ''' is not opened until ReadFile or Regenerate runs.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Me.FileName = Filename
        BigFileName = i68Utilities.SetExtension(Filename, ".big")
    End Sub

    ''' <summary>
    ''' Starts from an archive that is already open. The index path is that archive's physical name
    ''' with a .bh extension, and BigFileSize starts as the archive's uncompressed size until
    ''' ReadFile finds a trailing size field.
    ''' </summary>
    Public Sub New(ByVal BigFile As FifaLibrary.FifaBigFile)
        Me.FileName = i68Utilities.SetExtension(BigFile.PhysicalName, ".bh")
        Me.BigFile = BigFile
        Me.BigFileName = BigFile.PhysicalName
        BigFileSize = BigFile.UncompressedSize
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Exposes the same hash that GetReference matches against each stored reference's Hash.
    ''' </summary>
    Public Function GetHash(ByVal fileName As String) As ULong
        Return FifaLibrary.FifaUtil.ComputeBhHash(fileName)
    End Function

    ''' <summary>
    ''' Finds a path by its hash rather than by name, so it works even when NamesList is empty; the
    ''' result and CurrentReference come from the ULong overload.
    ''' </summary>
    Public Function GetReference(ByVal fileName As String) As Boolean
        Dim hash As ULong = FifaLibrary.FifaUtil.ComputeBhHash(fileName)
        Return GetReferenceIndex(hash)
    End Function

    ''' <summary>
    ''' Linear scan of NamesList: the first equal name wins, and CurrentReference is set to its
    ''' position, or to -1 when nothing matches.
    ''' </summary>
    Public Function GetReferenceIndex(ByVal fileName As String) As Boolean

        Dim i As Integer

        ' Bounded by ReferencesCount, which only ReadFile sets, so after Regenerate alone this
        ' lookup finds nothing.
        For i = 0 To ReferencesCount - 1
            If NamesList(i) = fileName Then
                CurrentReference = i
                Return True
            End If
        Next

        CurrentReference = -1
        Return False


    End Function

    ''' <summary>
    ''' Same scan over ReferencesList comparing hashes; when hashes repeat, the lowest index is the
    ''' one found.
    ''' </summary>
    Public Function GetReferenceIndex(ByVal hash As ULong) As Boolean

        Dim i As Integer

        For i = 0 To ReferencesCount - 1
            If (ReferencesList(i).Hash = hash) Then
                CurrentReference = i
                Return True
            End If
        Next

        CurrentReference = -1
        Return False


    End Function

    ''' <summary>
    ''' Returns False when the index file is missing, its magic does not match, or any read throws.
    ''' The lists are appended to and never cleared, so a second call adds every entry again.
    ''' </summary>
    Public Function ReadFile() As Boolean

        Dim fs As FileStream = Nothing

        Try

            ' Valida existência de arquivo
            If Not File.Exists(FileName) Then Return False
            ' A manager built from the index name opens its archive here.
            If IsNothing(BigFile) Then BigFile = New FifaLibrary.FifaBigFile(BigFileName)

            Dim br As BinaryReader
            Dim current As Integer

            ' Lê magic
            Dim magic() As Char

            fs = New FileStream(FileName, FileMode.Open, FileAccess.Read)
            br = New BinaryReader(fs)

            magic = br.ReadChars(4)


            ' A mismatch in any of the four magic characters closes both readers and rejects the
            ' file.
            If (magic(0) <> "V"c OrElse magic(1) <> "i"c OrElse magic(2) <> "V"c OrElse magic(3) <> "4"c) Then
                br.Close()
                fs.Close()
                Return False
            End If


            ' The size field is read in the reader's native order while the count is byte-swapped,
            ' matching the order in which SaveFile and Regenerate write them.
            FileSize = br.ReadInt32
            ReferencesCount = FifaLibrary.FifaUtil.SwapEndian(br.ReadInt32)

            ' Pula endereço do primeiro arquivo externo
            FifaLibrary.FifaUtil.SwapEndian(br.ReadInt32)

            Dim f As FifaLibrary.BhFileReference

            current = 0
            Do
                f = New FifaLibrary.BhFileReference
                f.Load(br)
                ReferencesList.Add(f)
                ' Loads archive entry current so its header name can be paired with reference
                ' current; this relies on the index and the archive listing their entries in the
                ' same order.
                BigFile.LoadArchivedFile(current)
                NamesList.Add(BigFile.Headers(current).Name)
                current += 1
            Loop While current < ReferencesCount

            ' An optional trailing word, read only if at least four bytes remain, overrides the
            ' BigFileSize set by the constructor.
            If br.BaseStream.Position <= br.BaseStream.Length - 4 Then BigFileSize = FifaLibrary.FifaUtil.SwapEndian(br.ReadInt32)

            ' Fecha arquivos
            br.Close()
            fs.Close()

        Catch ex As Exception

            ' On any failure the stream is closed and False returned, but references appended
            ' before the failure stay in the lists.
            If Not IsNothing(fs) Then fs.Close()
            Return False

        End Try


        ' Finished
        Return True

    End Function

    ''' <summary>
    ''' Writes the new index next to the archive, as its physical name with .bh, not to FileName,
    ''' and leaves ReferencesList and NamesList untouched. It returns False only when building an
    ''' entry throws; errors while opening or writing the file are not caught and reach the caller.
    ''' </summary>
    Public Function Regenerate(ByVal regmode As i68FifaManager.RegenerationModes) As Boolean

        If IsNothing(BigFile) Then BigFile = New FifaLibrary.FifaBigFile(BigFileName)
        Dim filename As String = i68Utilities.SetExtension(BigFile.PhysicalName, ".bh")

        Dim size As Integer = BigFile.NFiles
        ' Offset of 16 plus 20 for each entry and one more, so 3 entries give 16 + 4 * 20 = 96.
        Dim fileInternalOffset As Integer = 16 + ((size + 1) * 20)

        ' With zero archive entries this declares an empty array, and the loop below does not run.
        Dim ListaReferenciasBhhnovo(size - 1) As FifaLibrary.BhFileReference

        Dim current As Integer

        For current = 0 To size - 1

            Try

                Dim Position As UInteger = BigFile.Headers(current).StartPosition
                Dim entrySize As Integer = BigFile.Headers(current).Size
                Dim Unused As Integer = 0
                Dim Name As String = BigFile.Headers(current).Name

                ListaReferenciasBhhnovo(current) = New FifaLibrary.BhFileReference(Position, entrySize, Unused, Name)

                ' In TakeCareOfExternalFiles mode, an entry that also exists as a loose file
                ' under GamePath (GamePath\Game before Fifa15) is hidden in the index.
                Dim provfilename As String = i68FifaManager.GamePath & If(i68FifaManager.GameVersion < i68FifaManager.GameVersions.Fifa15, "\Game\", "\") & i68Utilities.ReplaceSlashesWithBackSlashes(BigFile.Headers(current).Name)
                If regmode = i68FifaManager.RegenerationModes.TakeCareOfExternalFiles And File.Exists(provfilename) Then
                    ListaReferenciasBhhnovo(current).Hide()
                End If


            Catch ex As Exception
                ' A failure on any entry ends regeneration before the .bh file is opened, so the
                ' existing index on disk is left as it was.
                Return False
            End Try

        Next

        Dim fs As FileStream
        Dim bw As BinaryWriter

        ' BH Re-Creation

        fs = New FileStream(filename, FileMode.Create, FileAccess.Write)
        bw = New BinaryWriter(fs)

        ' An archive with no entries gets a one-byte file without the magic, for which ReadFile
        ' returns False.
        If size = 0 Then
            bw.Write(CType(&H0, Byte))
        Else

            bw.Write(CType(&H56, Byte))
            bw.Write(CType(&H69, Byte))
            bw.Write(CType(&H56, Byte))
            bw.Write(CType(&H34, Byte))
            ' The computed offset is written twice: in native order as the size field, and
            ' byte-swapped as the third header word.
            bw.Write(fileInternalOffset)
            bw.Write(FifaLibrary.FifaUtil.SwapEndian(size))
            bw.Write(FifaLibrary.FifaUtil.SwapEndian(fileInternalOffset))


            For current = 0 To size - 1
                ListaReferenciasBhhnovo(current).Save(bw)
            Next

        End If

        bw.Close()
        fs.Close()

        Return True

    End Function

    ''' <summary>
    ''' Writes ReferencesList back to FileName. It returns True without touching the file when
    ''' ReferencesCount is zero, and False if anything throws.
    ''' </summary>
    Public Function SaveFile() As Boolean

        Try

            ' Valida existência de arquivo
            If File.Exists(FileName) AndAlso (File.GetAttributes(FileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' Clears read-only by replacing every attribute with Archive, so any other
                ' attribute bits are dropped as well.
                File.SetAttributes(FileName, FileAttributes.Archive)
            End If

            If ReferencesCount = 0 Then Return True

            ' Abre arquivo
            Dim fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            Dim bw As New BinaryWriter(fs)

            ' Escreve Magic (VIV4)
            bw.Write(CType(&H56, Byte))
            bw.Write(CType(&H69, Byte))
            bw.Write(CType(&H56, Byte))
            bw.Write(CType(&H34, Byte))

            ' Escreve tamanho
            bw.Write(FileSize)

            ' Escreve número de arquivos
            bw.Write(FifaLibrary.FifaUtil.SwapEndian(ReferencesCount))

            ' Escreve endereço do primeiro arquivo externo
            bw.Write(FifaLibrary.FifaUtil.SwapEndian(FileSize))

            Dim i As Integer

            ' Unlike what ReadFile accepts, no trailing big-file size is written after the
            ' references.
            i = 0
            Do

                ReferencesList(i).Save(bw)
                i += 1

            Loop While i < ReferencesCount

            ' Fecha arquivo
            bw.Close()
            fs.Close()

        Catch ex As Exception

            Return False

        End Try

        ' Finished
        Return True

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Adds .bh only when the whole string contains no dot, so a dot in a folder name, as in
    ''' "C:\v1.0\index", leaves the name as given.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
            If InStr(_FileName, ".") = 0 Then _FileName = _FileName & ".bh"
        End Set
    End Property

    Private Property BigFileName() As String

    Private Property BigFileSize() As Integer

    ''' <summary>
    ''' Position found by the last lookup, or -1 after a miss; it is 0 before any lookup.
    ''' </summary>
    Public Property CurrentReference() As Integer

    Private Property FileSize() As Integer

    ''' <summary>
    ''' Set only by ReadFile, so lookups and SaveFile see zero entries until a read succeeds.
    ''' </summary>
    Private Property ReferencesCount() As Integer

    Public Property ReferencesList() As New List(Of FifaLibrary.BhFileReference)

    ''' <summary>
    ''' Parallel to ReferencesList: item i holds the archive name for reference i.
    ''' </summary>
    Public Property NamesList() As New List(Of String)

#End Region

End Class
