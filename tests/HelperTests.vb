Imports System.Drawing
Imports System.Net
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO

' The helper jobs E17-E27 (except E19, in ArchiveTests), as a tool calls them.
Public Class HelperTests

    Private Shared Function NewFolder() As String
        ' Each call gets a unique folder under the temp directory; the N-format GUID has no
        ' dashes.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "norrinix-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ' Puts the cmd.exe stand-in (copied beside the tests) on the PATH, where Process.Start looks.
    Private Shared Sub UseCmdStandIn()
        ' The stubs folder is copied next to the test assembly, so it is found through the
        ' application base directory.
        Dim stubs = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stubs")
        Dim pathVar = Environment.GetEnvironmentVariable("PATH")
        ' The colon separator is the Unix PATH form; the prefix check keeps repeated calls from
        ' stacking the same folder.
        If Not pathVar.StartsWith(stubs & ":") Then Environment.SetEnvironmentVariable("PATH", stubs & ":" & pathVar)
    End Sub

    <Fact>
    Public Sub E17_IniKeysAreWrittenAndRead()
        ' FileName is a bare name, so the file lands in the current directory; the GUID keeps
        ' repeated runs apart.
        Dim ini As New i68INIManager With {.FileName = "norrinix-e17-" & Guid.NewGuid().ToString("N"), .SectionName = "StatusStrings", .KeyName = "Waiting"}
        Try
            ' Any result other than "0" counts as a successful write.
            Assert.NotEqual("0", ini.WriteKey("Pronto"))
            ini.SectionName = "Other"
            ' A key in a second section checks that the reads below still pick the right section.
            ini.WriteKey("Altro")
            ' Lower case on purpose: section names match regardless of case.
            ini.SectionName = "statusstrings"
            Assert.Equal("Pronto", ini.ReadKey())
            Assert.Equal("Pronto", ini.ReadUTF8Key("Waiting"))
            Assert.False(ini.KeyReadError)
            ini.KeyName = "Missing"
            ' A missing key reads as an empty string and sets KeyReadError.
            Assert.Equal("", ini.ReadKey())
            Assert.True(ini.KeyReadError)
            ini.KeyName = "Waiting"
            Assert.Equal("Pronto", ini.ReadKey())
            ' The flag stays set after a later good read; only ClearError resets it.
            Assert.True(ini.KeyReadError)
            ini.ClearError()
            Assert.False(ini.KeyReadError)
            ' A raw file with LF endings whose only section is [S]. ReadUTF8Key still finds
            ' Waiting, skips its leading spaces, and does not take NotWaiting, whose name merely
            ' contains the key and would give No.
            File.WriteAllText(ini.FileName, "[S]" & vbLf & "NotWaiting=No" & vbLf & "  Waiting=Pronto" & vbLf)
            Assert.Equal("Pronto", ini.ReadUTF8Key("Waiting"))
        Finally
            ' The ini is deleted even when an assertion fails.
            File.Delete(ini.FileName)
        End Try
    End Sub

    <Fact>
    Public Sub E18_LogIsWrittenAndTextIsRead()
        Dim folder = NewFolder()
        Dim log As New i68LOGManager(Path.Combine(folder, "run"))
        Assert.True(log.CreateFile("first"))
        ' The separator is a line of 50 asterisks, as the ReadLines check shows.
        Assert.True(log.WriteSeparator())
        ' Non-ASCII text must read back unchanged through the text manager.
        Assert.True(log.WriteLine("ünï"))
        Dim txt As New i68TXTManager(log.FileName)
        Assert.Equal({"first", New String("*"c, 50), "ünï"}, txt.ReadLines().ToArray())
        ' Both managers return the same whole-file text.
        Assert.Equal(txt.ReadFile(), log.ReadFile())
        ' CreateFile starts the file over, dropping the three earlier lines.
        Assert.True(log.CreateFile("again"))
        Assert.Equal({"again"}, txt.ReadLines().ToArray())
        ' A missing file reads as Nothing, not as an empty list.
        Assert.Null(New i68TXTManager(Path.Combine(folder, "missing")).ReadLines())
        ' Writing into a folder that does not exist returns False.
        Assert.False(New i68LOGManager(Path.Combine(folder, "no", "such.log")).WriteLine("x"))
    End Sub

    <Fact>
    Public Sub E20_ColoursComeFromNamesAndValues()
        Dim name = "Azzurro"
        ' name is passed by reference and comes back as "3" once Azzurro is recognised.
        Assert.Equal(Color.FromArgb(255, 0, 127, 235).ToArgb(), SetColorByName(name).ToArgb())
        Assert.Equal("3", name)
        ' An unknown name gives Color.Empty.
        Assert.True(SetColorByName("no colour").IsEmpty)
        ' navy resolves to the standard named colour 0, 0, 128.
        Assert.Equal(Color.FromArgb(255, 0, 0, 128).ToArgb(), SetColorByName("navy").ToArgb())
        Dim orange = Color.FromArgb(255, 255, 128, 0).ToArgb()
        ' #FF8000 splits into FF, 80 and 00, that is 255, 128 and 0.
        Assert.Equal(orange, SetColorbyValues("#FF8000").ToArgb())
        ' Three comma-separated values read as red, green and blue; spaces and leading zeros are
        ' accepted.
        Assert.Equal(orange, SetColorbyValues("255, 128, 000").ToArgb())
        Assert.Equal(Color.FromArgb(128, 255, 128, 0).ToArgb(), SetColorbyValues("128.255.128.000").ToArgb())
        ' A component above 255 gives Color.Empty, and so does a bare number with no separators.
        Assert.True(SetColorbyValues("300.000.000").IsEmpty)
        Assert.True(SetColorbyValues("12345").IsEmpty)
    End Sub

    <Fact>
    Public Sub E21_ProgramsAndConsoleCommandsRun()
        ' cmd.exe must resolve through the stubs folder before any DOS-style call below starts.
        UseCmdStandIn()
        Dim folder = NewFolder()
        ' Trim removes the newline echo adds and the space before > that the DOS-style commands
        ' leave in the text.
        Dim inFolder = Function(n As String) File.ReadAllText(Path.Combine(folder, n)).Trim()
        Assert.True(StartWindowsProcess("cmd.exe"))
        ' A program that does not exist makes the call return False.
        Assert.False(StartWindowsProcess(Path.Combine(folder, "no-such-program")))
        ' VB doubles quotes, so sh receives -c "echo two > '<folder>/two.txt'"; the single quotes
        ' protect spaces in the folder path.
        Assert.True(StartWindowsProcess("sh", "-c ""echo two > '" & folder & "/two.txt'"""))
        Assert.Equal("two", inFolder("two.txt"))
        ' In this form the folder comes second and becomes the working directory, as pwd shows.
        Assert.True(StartWindowsProcess("sh", folder, "-c ""pwd > three.txt"""))
        Assert.Equal(folder, inFolder("three.txt"))
        ' This form returns the Process itself, with the folder as the last argument, so the test
        ' waits for it before reading the file.
        Using p As Process = StartWindowsHiddenProcess("sh", "-c ""echo hidden > hidden.txt""", folder)
            Assert.True(p.WaitForExit(10000))
        End Using
        Assert.Equal("hidden", inFolder("hidden.txt"))
        ' A file name with a space, quoted inside the command, is written whole.
        Assert.True(ExecuteDosCommand("echo spaced > ""two words.txt""", folder))
        Assert.Equal("spaced", inFolder("two words.txt"))
        Using p As Process = StartDosProcess("echo one > ""dos 1.txt""", folder)
            Assert.True(p.WaitForExit(10000))
        End Using
        Assert.Equal("one", inFolder("dos 1.txt"))
        ' The file is read straight after the call with no wait, so the test relies on this form
        ' having finished the command when it returns.
        Assert.True(StartDosProcess("echo two > dos2.txt", folder, True))
        Assert.Equal("two", inFolder("dos2.txt"))
        Using host As New Form With {.Width = 500, .Height = 400}
            ' With a form passed as Object, the call still runs the command and returns True.
            Assert.True(StartDosProcess("echo three > dos3.txt", folder, CObj(host)))
        End Using
        Assert.Equal("three", inFolder("dos3.txt"))
    End Sub

    <Fact>
    Public Sub E22_FilesAndFoldersAreFound()
        Dim folder = NewFolder()
        ' kits sits two levels down, inside a, so the name search has to recurse.
        Directory.CreateDirectory(Path.Combine(folder, "a", "kits"))
        File.WriteAllText(Path.Combine(folder, "top.txt"), "1")
        File.WriteAllText(Path.Combine(folder, "a", "kits", "kit.txt"), "2")
        File.WriteAllText(Path.Combine(folder, "a", "kits", "kit.dat"), "3")
        Dim name = "A"
        ' The folder on disk is a, in lower case: the match ignores case, and name comes back by
        ' reference as the full path.
        Assert.True(SearchFolder(folder, name))
        Assert.Equal(Path.Combine(folder, "a"), name)
        ' A literal argument can't be written back, but the search still finds kits below a.
        Assert.True(SearchFolder(folder, "KITS"))
        Assert.False(SearchFolder(folder, "nowhere"))
        ' The search is recursive; kit.dat is left out by the pattern, and the names are sorted
        ' because the enumeration order is not fixed.
        Dim found = SearchFiles(folder, "*.txt", IO.SearchOption.AllDirectories).Select(Function(f) f.FullName).OrderBy(Function(f) f)
        Assert.Equal({Path.Combine(folder, "a", "kits", "kit.txt"), Path.Combine(folder, "top.txt")}, found)
        Dim docName = "norrinix-e22-" & Guid.NewGuid().ToString("N") & ".txt"
        Dim docPath = Path.Combine(SpecialDirectories.MyDocuments, docName)
        File.WriteAllText(docPath, "4")
        Try
            ' SearchSpecialFolders maps each found name to the folder holding it; the file put in
            ' My Documents maps to that folder.
            Assert.Equal(SpecialDirectories.MyDocuments, SearchSpecialFolders(docName)(docName))
        Finally
            File.Delete(docPath)
        End Try
    End Sub

    <Fact>
    Public Sub E23_AttributesAndExtensionsChange()
        Dim folder = NewFolder()
        Dim file1 = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "sub")).FullName, "a.txt")
        File.WriteAllText(file1, "x")
        File.SetAttributes(file1, FileAttributes.ReadOnly)
        Assert.True(IsReadOnly(file1))
        ' An immutable file in the subfolder can't change: the walk reports it.
        Process.Start("chattr", "+i " & file1).WaitForExit()
        Try
            Assert.False(RemoveReadOnlyAttribute(folder))
        Finally
            ' Immutability is lifted even if the assertion fails; otherwise the file could not be
            ' changed or removed afterwards.
            Process.Start("chattr", "-i " & file1).WaitForExit()
        End Try
        ' With the flag gone, the same walk succeeds and clears read-only.
        Assert.True(RemoveReadOnlyAttribute(folder))
        Assert.False(IsReadOnly(file1))
        Assert.True(SetHiddenAttribute(file1))
        Assert.True(RemoveSystemAttribute(folder))
        File.SetAttributes(file1, FileAttributes.ReadOnly)
        ' Read-only is set again first: RemoveHiddenAttribute clears it along with hidden, as the
        ' check after shows.
        Assert.True(RemoveHiddenAttribute(file1))
        Assert.False(IsReadOnly(file1))
        ' SetExtension gives back the path with .bak in place of .txt, in the same sub folder.
        Dim renamed As String = SetExtension(file1, ".bak")
        File.WriteAllText(renamed, "y")
        Assert.True(File.Exists(Path.Combine(folder, "sub", "a.bak")))
    End Sub

    <Fact>
    Public Sub E24_ImagesLoadFadeAndFit()
        Dim file1 = Path.Combine(NewFolder(), "pic.png")
        Using bmp As New Bitmap(4, 3)
            ' One pixel with partial alpha, 200, checks that transparency survives both the round
            ' trip and the fade.
            bmp.SetPixel(1, 2, Color.FromArgb(200, 10, 20, 30))
            bmp.Save(file1, Imaging.ImageFormat.Png)
        End Using
        Using img As Bitmap = LoadAndFreeImage(file1)
            ' The file is deleted while the bitmap is still in use, and its pixels are read
            ' afterwards.
            File.Delete(file1)
            Assert.Equal(New Size(4, 3), img.Size)
            Assert.Equal(Color.FromArgb(200, 10, 20, 30), img.GetPixel(1, 2))
            Using faded As Bitmap = SetImageOpacity(img, 0.5F)
                ' Opacity 0.5 on alpha 200 gives about 100; the range allows for rounding.
                Assert.InRange(faded.GetPixel(1, 2).A, 99, 101)
            End Using
        End Using
        ' A missing file gives Nothing rather than an exception.
        Assert.Null(LoadAndFreeImage(file1))
        ' Padding of 5 on each side: x and y become 0 + 5 = 5, the width 100 - 10 = 90 and the
        ' height 50 - 10 = 40.
        Assert.Equal(New Rectangle(5, 5, 90, 40), AdjustRect(New Rectangle(0, 0, 100, 50), New Padding(5)))
        ' The width is not clamped at zero: a zero-wide rectangle comes back -9 wide.
        Assert.Equal(-9, AdjustRect(New Rectangle(0, 0, 0, 50), New Padding(5)).Width)
    End Sub

    <Fact>
    Public Sub E25_SiteIsCheckedAndScraped()
        ' Port 0 makes the system pick a free port; the probe is stopped so HttpListener can take
        ' it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Dim server As New HttpListener()
        ' HttpListener prefixes must end in a slash, which url does.
        server.Prefixes.Add(url)
        server.Start()
        Dim serving As New Threading.Thread(
            Sub()
                Try
                    While server.IsListening
                        ' GetContext blocks until a request arrives; closing the server makes it
                        ' throw, and the empty Catch turns that into the end of the thread.
                        Dim ctx = server.GetContext()
                        If ctx.Request.Url.AbsolutePath = "/page" Then
                            Dim body = System.Text.Encoding.UTF8.GetBytes("<html><head><style>p {}</style><script>go()</script></head><body><P>Serie A</P><!-- note --></body></html>")
                            ctx.Response.ContentType = "text/html"
                            ctx.Response.ContentLength64 = body.Length
                            ' The length is set for HEAD too, but only other methods get the body.
                            If ctx.Request.HttpMethod <> "HEAD" Then ctx.Response.OutputStream.Write(body, 0, body.Length)
                        Else
                            ' Any other path answers 404, which IsSiteUp must report as down.
                            ctx.Response.StatusCode = 404
                        End If
                        ctx.Response.Close()
                    End While
                Catch ex As Exception
                End Try
            End Sub) With {.IsBackground = True}
        ' A background thread does not keep the test process alive if the serving loop never ends.
        serving.Start()
        Try
            Assert.True(IsSiteUp(url & "page", Nothing))
            Assert.False(IsSiteUp(url & "missing", Nothing))
            ' A Nothing address returns False rather than throwing.
            Assert.False(IsSiteUp(Nothing, Nothing))
            ' Only the visible text comes back: the style, the script and the comment are dropped,
            ' and the upper-case P tag is removed like any other.
            Assert.Equal("Serie A", ScrapeWebPage(url & "page"))
            Assert.Null(ScrapeWebPage(url & "missing"))
        Finally
            ' Closing the server also ends the serving thread through its Catch.
            server.Close()
        End Try
    End Sub

    <Fact>
    Public Sub E26_StringsAreShortenedSplitAndSlashed()
        ' Internazionale is cut to 7 letters plus a dot, 8 characters in all.
        Assert.Equal("Interna.", GetShorted("Internazionale", 8))
        ' Text within the limit comes back unchanged.
        Assert.Equal("Real Madrid", GetShorted("Real Madrid", 20))
        ' With several words the last is dropped and the first shortened: Internazi. Clube is 9 +
        ' 1 + 1 + 5 = 16 characters.
        Assert.Equal("Internazi. Clube", GetShorted("Internazionale Clube Milano", 16))
        ' Each run of digits becomes one number; the dot, the letters and the minus sign only
        ' separate them.
        Assert.Equal({1, 25, 3}, FindNumbers("v1.25b-3"))
        ' No digits gives a single 0, while Nothing gives Nothing.
        Assert.Equal({0}, FindNumbers("none"))
        Assert.Null(FindNumbers(Nothing))
        Assert.Equal("a/b/c", ReplaceBackSlashesWithSlashes("a\b/c"))
        ' The mixed input shows that each direction converts only the other kind of slash.
        Assert.Equal("a\b\c", ReplaceSlashesWithBackSlashes("a\b/c"))
    End Sub

    <Fact>
    Public Sub E27_DiskOsRegistryAndKnownFolders()
        Dim folder = NewFolder()
        File.WriteAllBytes(Path.Combine(folder, "a.bin"), New Byte(99) {})
        File.WriteAllBytes(Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "sub")).FullName, "b.bin"), New Byte(49) {})
        ' 100 bytes at the top plus 50 in sub make 150 recursively; with False subfolders are left
        ' out, giving 100.
        Assert.Equal(150L, GetFolderSize(folder))
        Assert.Equal(100L, GetFolderSize(folder, False))
        Assert.True(CheckFreeSpace(folder))

        ' A unique key under HKLM SOFTWARE, removed in Finally.
        Dim tree = "SOFTWARE\norriNix-e27-" & Guid.NewGuid().ToString("N")
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(tree)
            key.SetValue("Install Dir", "/games/fifa")
            ' An empty value name sets the key's default value.
            key.SetValue("", "default text")
        End Using
        Try
            Assert.Equal("/games/fifa", ReadRegistryKeyValue(tree, "Install Dir"))
            ' A missing value gives Nothing, but a missing key's default value gives an empty
            ' string.
            Assert.Null(ReadRegistryKeyValue(tree, "Missing"))
            Assert.Equal("default text", ReadRegistryKeyDefaultValue(tree))
            Assert.Equal("", ReadRegistryKeyDefaultValue(tree & "\missing"))
        Finally
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(tree)
        End Try

        ' The result follows the bitness of the process, not of the machine.
        Assert.Equal(If(Environment.Is64BitProcess, "64b", "32b"), GetOSRunningMode())
        Dim arch = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE")
        Try
            ' The variable is process-wide, so it is saved first and put back in Finally.
            Environment.SetEnvironmentVariable("PROCESSOR_ARCHITECTURE", "AMD64")
            Assert.Equal("64b", GetOSArchitectureLegacy())
            Environment.SetEnvironmentVariable("PROCESSOR_ARCHITECTURE", "x86")
            Assert.Equal("32b", GetOSArchitectureLegacy())
            Environment.SetEnvironmentVariable("PROCESSOR_ARCHITECTURE", Nothing)
            ' An unset variable counts as 32-bit.
            Assert.Equal("32b", GetOSArchitectureLegacy())
        Finally
            Environment.SetEnvironmentVariable("PROCESSOR_ARCHITECTURE", arch)
        End Try
        ' The system this runs on is not one that GetOSVersion names.
        Assert.Equal("Unknown OS", GetOSVersion())

        ' The known folders come from this machine's XDG user folders.
        Dim config = NewFolder()
        ' An XDG user-dirs file with $HOME-relative paths; GetKnownFolderPath expands $HOME from
        ' the environment.
        File.WriteAllText(Path.Combine(config, "user-dirs.dirs"), "XDG_DOWNLOAD_DIR=""$HOME/Scaricati""" & vbLf & "XDG_DOCUMENTS_DIR=""$HOME/Documenti""" & vbLf)
        Dim oldConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Try
            ' Pointing XDG_CONFIG_HOME at the temp folder makes the lookup read this file instead
            ' of the user's own.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
            Assert.Equal(Environment.GetEnvironmentVariable("HOME") & "/Scaricati", GetKnownFolderPath("downloads"))
            Assert.Equal(Environment.GetEnvironmentVariable("HOME") & "/Documenti", GetKnownFolderPath("documents"))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", oldConfig)
        End Try
        ' Downloads maps to its fixed id, while Pictures gives Guid.Empty.
        Assert.Equal(New Guid("374DE290-123F-4565-9164-39C4925E467B"), SearchKnownFolders("Downloads"))
        Assert.Equal(Guid.Empty, SearchKnownFolders("Pictures"))
        Assert.False(String.IsNullOrEmpty(GetDownloadsSpecialFolder()))
        ' With all arguments zero the call returns 0.
        Assert.Equal(0, SendMessage(0, 0, 0, 0))
    End Sub

End Class
