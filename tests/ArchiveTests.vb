Imports System.IO.Compression

Public Class ArchiveTests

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
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim rar As New i68RARManager(MakeZip(folder))
        rar.GetFileList()
        Assert.Equal({"kits/kit_1.txt", "readme.txt"}, rar.FileList.ToArray())
        rar.TargetPath = Directory.CreateDirectory(Path.Combine(folder, "out")).FullName
        Assert.True(rar.ExtractFiles("KIT_"))
        Assert.True(File.Exists(Path.Combine(folder, "out", "kits", "kit_1.txt")))
        Assert.False(File.Exists(Path.Combine(folder, "out", "readme.txt")))
        rar.ExtractFiles()
        Assert.Equal("two", File.ReadAllText(Path.Combine(folder, "out", "readme.txt")))
    End Sub

End Class
