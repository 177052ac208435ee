' Stand-in for the FifaLibrary archive classes (EA BIG archives and their entries), which can't be had here.
' It reads and writes BIG archives uncompressed: the magic "BIGF" or "BIG4", the archive size
' (little-endian uint32), the entry count and the header length (big-endian uint32), then for each
' entry its offset and size (big-endian uint32) and its NUL-terminated name, then the data.
' Entry names match with "/" or "\" alike and ignoring case.
Imports System.IO
Imports System.Text

Namespace FifaLibrary

    Public Class FifaBigFile
        Private ReadOnly Magic As Byte()

        Public Sub New(fileName As String)
            PhysicalName = fileName
            Using r As New BinaryReader(System.IO.File.OpenRead(fileName))
                Magic = r.ReadBytes(4)
                Dim m = Encoding.ASCII.GetString(Magic)
                If m <> "BIGF" AndAlso m <> "BIG4" Then Throw New InvalidDataException("Not a BIG archive: " & fileName)
                UncompressedSize = r.ReadInt32()
                Dim count = FifaUtil.SwapEndian(r.ReadInt32())
                r.ReadInt32()
                For i = 1 To count
                    Dim h As New BigHeader With {.StartPosition = CUInt(FifaUtil.SwapEndian(r.ReadInt32())), .Size = FifaUtil.SwapEndian(r.ReadInt32())}
                    Dim name As New List(Of Byte)
                    Dim b = r.ReadByte()
                    While b <> 0
                        name.Add(b)
                        b = r.ReadByte()
                    End While
                    h.Name = Encoding.UTF8.GetString(name.ToArray())
                    Headers.Add(h)
                Next
            End Using
        End Sub

        Public ReadOnly Property PhysicalName As String
        Public ReadOnly Property UncompressedSize As Integer
        Public ReadOnly Property Headers As New List(Of BigHeader)

        Public ReadOnly Property NFiles As Integer
            Get
                Return Headers.Count
            End Get
        End Property

        ''' <summary>Reads the data of entry index from the archive on disk, once.</summary>
        Public Sub LoadArchivedFile(index As Integer)
            Dim h = Headers(index)
            If h.Data IsNot Nothing Then Return
            Using fs = System.IO.File.OpenRead(PhysicalName)
                fs.Position = h.StartPosition
                Dim data(h.Size - 1) As Byte
                Dim read = 0
                While read < h.Size
                    Dim n = fs.Read(data, read, h.Size - read)
                    If n = 0 Then Throw New EndOfStreamException("Entry past the end of " & PhysicalName)
                    read += n
                End While
                h.Data = data
            End Using
        End Sub

        ''' <summary>wholePath True matches the whole relative path, False only the file name.</summary>
        Public Function GetArchivedFile(name As String, wholePath As Boolean) As FifaFile
            Return GetArchivedFiles(name, wholePath).FirstOrDefault()
        End Function

        Public Function GetArchivedFiles(name As String, wholePath As Boolean) As FifaFile()
            Dim found As New List(Of FifaFile)
            For i = 0 To Headers.Count - 1
                If Matches(Headers(i).Name, name, wholePath) Then
                    LoadArchivedFile(i)
                    found.Add(New FifaFile(Headers(i).Name, Headers(i).Data))
                End If
            Next
            Return found.ToArray()
        End Function

        ''' <summary>Removes the entry with that relative path from the list; Save writes the change.</summary>
        Public Function Delete(name As String) As Boolean
            Dim i = Headers.FindIndex(Function(h) Matches(h.Name, name, True))
            If i < 0 Then Return False
            Headers.RemoveAt(i)
            Return True
        End Function

        ''' <summary>Rewrites the archive from the current entries.</summary>
        Public Sub Save()
            For i = 0 To Headers.Count - 1
                LoadArchivedFile(i)
            Next
            Dim names = Headers.Select(Function(h) Encoding.UTF8.GetBytes(h.Name)).ToList()
            Dim headerLength = 16 + names.Sum(Function(n) n.Length + 9)
            Dim ms As New MemoryStream()
            Using w As New BinaryWriter(ms)
                w.Write(Magic)
                w.Write(headerLength + Headers.Sum(Function(h) h.Size))
                w.Write(FifaUtil.SwapEndian(Headers.Count))
                w.Write(FifaUtil.SwapEndian(headerLength))
                Dim offset = headerLength
                For i = 0 To Headers.Count - 1
                    Headers(i).StartPosition = CUInt(offset)
                    w.Write(FifaUtil.SwapEndian(offset))
                    w.Write(FifaUtil.SwapEndian(Headers(i).Size))
                    w.Write(names(i))
                    w.Write(CByte(0))
                    offset += Headers(i).Size
                Next
                For Each h In Headers
                    w.Write(h.Data)
                Next
                w.Flush()
                _UncompressedSize = CInt(ms.Length)
                System.IO.File.WriteAllBytes(PhysicalName, ms.ToArray())
            End Using
        End Sub

        Private Shared Function Matches(entryName As String, name As String, wholePath As Boolean) As Boolean
            If name Is Nothing Then Return False
            Dim a = entryName.Replace("\"c, "/"c)
            Dim b = name.Replace("\"c, "/"c)
            If Not wholePath Then
                a = a.Substring(a.LastIndexOf("/"c) + 1)
                b = b.Substring(b.LastIndexOf("/"c) + 1)
            End If
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class BigHeader
        Public Property Name As String
        Public Property StartPosition As UInteger
        Public Property Size As Integer
        Friend Data As Byte()
    End Class

    Public Class FifaFile
        Private ReadOnly Data As Byte()

        Friend Sub New(name As String, data As Byte())
            Me.Name = name
            Me.Data = data
        End Sub

        ''' <summary>A copy of source; a copy of Nothing holds no entry and exports nothing.</summary>
        Public Sub New(source As FifaFile)
            If source Is Nothing Then Return
            Name = source.Name
            Data = source.Data
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property UncompressedSize As Integer
            Get
                Return If(Data Is Nothing, 0, Data.Length)
            End Get
        End Property

        ''' <summary>Writes the entry to folder\Name, making the folders; False when there is no entry.</summary>
        Public Function Export(path As String) As Boolean
            If Data Is Nothing Then Return False
            Dim target = System.IO.Path.Combine(path, Name.Replace("\"c, "/"c).Replace("/"c, System.IO.Path.DirectorySeparatorChar))
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target))
            System.IO.File.WriteAllBytes(target, Data)
            Return True
        End Function
    End Class

End Namespace
