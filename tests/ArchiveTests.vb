Imports System.IO.Compression

Public Class ArchiveTests

    ''' <summary>
    ''' Builds a two-entry zip in folder, one entry under a kits subfolder and one at the root, so a
    ''' filtered extract can be told apart from a full one.
    ''' </summary>
    Private Shared Function MakeZip(folder As String) As String
        Dim zipPath = Path.Combine(folder, "pack.zip")
        Using zip = ZipFile.Open(zipPath, ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("kits/kit_1.txt").Open())
                w.Write("one")
            End Using
            Using w As New StreamWriter(zip.CreateEntry("readme.txt").Open())
                w.Write("two")
            End Using
        End Using
        Return zipPath
    End Function

    <Fact>
    Public Sub ListsAndExtractsZip()
        ' Each test works in its own fresh temp folder, so files left by earlier runs can't
        ' satisfy the File.Exists checks.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim rar As New i68RARManager(MakeZip(folder))
        ' On success GetFileList returns Nothing and fills FileList with the entry names in
        ' archive order, kept with forward slashes.
        Assert.Null(rar.GetFileList())
        Assert.Equal({"kits/kit_1.txt", "readme.txt"}, rar.FileList.ToArray())
        rar.TargetPath = Path.Combine(folder, "out")
        ' The filter "KIT_" picks kit_1.txt despite the different case and leaves readme.txt out;
        ' the entry keeps its kits subfolder under TargetPath.
        Assert.True(rar.ExtractFiles("KIT_"))
        Assert.True(File.Exists(Path.Combine(folder, "out", "kits", "kit_1.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "out", "readme.txt")))
        rar.TargetPath = Path.Combine(folder, "all")
        ' Without a filter, ExtractFiles returns Nothing on success rather than the True of the
        ' filtered call, and writes every entry.
        Assert.Null(rar.ExtractFiles())
        Assert.Equal("one", File.ReadAllText(Path.Combine(folder, "all", "kits", "kit_1.txt")))
        Assert.Equal("two", File.ReadAllText(Path.Combine(folder, "all", "readme.txt")))
        ' A missing archive reports its error instead of the Nothing of success.
        Dim missing As New i68RARManager(Path.Combine(folder, "missing.zip"))
        Assert.NotNull(missing.GetFileList())
        Assert.NotNull(missing.ExtractFiles())
    End Sub

    ' A tar whose second entry climbs out of the target folder: that entry is skipped.
    <Fact>
    Public Sub ExtractsTarAndSkipsEntriesOutsideTarget()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "norrinix-" & Guid.NewGuid().ToString("N"))).FullName
        Dim tarPath = Path.Combine(folder, "pack.tar")
        Using stream = File.Create(tarPath)
            Using tar = SharpCompress.Writers.WriterFactory.Open(stream, SharpCompress.Common.ArchiveType.Tar, New SharpCompress.Writers.WriterOptions(SharpCompress.Common.CompressionType.None))
                tar.Write("kits/kit_2.txt", New MemoryStream(Text.Encoding.UTF8.GetBytes("kit")), Nothing)
                ' The name starts with "..", so written under out it would land directly in
                ' folder.
                tar.Write("../escaped_kit.txt", New MemoryStream(Text.Encoding.UTF8.GetBytes("out")), Nothing)
            End Using
        End Using
        Dim rar As New i68RARManager(tarPath)
        rar.GetFileList()
        Assert.Equal({"kits/kit_2.txt", "../escaped_kit.txt"}, rar.FileList.ToArray())
        rar.TargetPath = Path.Combine(folder, "out")
        ' The filter "kit" matches both entries, yet the call still returns True with the escaping
        ' entry left unwritten.
        Assert.True(rar.ExtractFiles("kit"))
        Assert.Equal("kit", File.ReadAllText(Path.Combine(folder, "out", "kits", "kit_2.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "escaped_kit.txt")))
        rar.TargetPath = Path.Combine(folder, "all")
        ' A full extract into another folder also keeps the escaping entry out of folder.
        rar.ExtractFiles()
        Assert.Equal("kit", File.ReadAllText(Path.Combine(folder, "all", "kits", "kit_2.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "escaped_kit.txt")))
    End Sub

End Class
