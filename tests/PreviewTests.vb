Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms

''' <summary>U14: the file preview box, paged with its scroll bar.</summary>
<Collection("UI")>
Public Class PreviewTests
    ''' <summary>An 8x8 DXT1 texture of one RGB565 colour, as a whole .dds file.</summary>
    Private Shared Function Dds(rgb565 As UShort) As Byte()
        Using m As New MemoryStream, w As New BinaryWriter(m)
            w.Write(System.Text.Encoding.ASCII.GetBytes("DDS "))
            ' The first value is the header size, 124; the two 8s set the 8x8 size.
            For Each v In {124, &H81007, 8, 8, 32, 0, 1}
                w.Write(v)
            Next
            w.Write(New Byte(43) {})
            ' The pixel-format block begins with its own size, 32, and names DXT1; with the 20
            ' bytes after it the block is 32 bytes long.
            w.Write(32) : w.Write(4) : w.Write(System.Text.Encoding.ASCII.GetBytes("DXT1"))
            w.Write(New Byte(19) {})
            ' The header closes with 4 + 16 bytes, so after the DDS tag it totals 28 + 44 + 32 +
            ' 20 = 124 bytes, matching the size written first.
            w.Write(&H1000) : w.Write(New Byte(15) {})
            ' DXT1 stores each 4x4 pixel block in 8 bytes, so an 8x8 texture takes 4 blocks. Each
            ' block holds the colour, a zero second colour and all-zero indices, which pick the
            ' first colour for every pixel.
            For block = 1 To 4
                w.Write(rgb565) : w.Write(CUShort(0)) : w.Write(0)
            Next
            Return m.ToArray()
        End Using
    End Function

    ''' <summary>A tool's own preview of pictures alone, laid out as i68FifaShowviewBox lays out its own.</summary>
    Private Class PicturesBox
        Inherits i68ShowviewBox
        ''' <summary>
        ''' The files are analysed before layout, and there must be at least one, since
        ''' ElementList(0) becomes the current element.
        ''' </summary>
        Sub New(files As IEnumerable(Of String))
            For Each fileName In files
                AnalyzeFile(New FileInfo(fileName))
            Next
            ' The style is set after the files are analysed and before CustomizeLayout arranges
            ' the controls for it.
            DialogStyle = DialogStyles.ImagesOnly
            CustomizeLayout()
            CurrentElement = ElementList(0)
            ShowCurrentElement()
        End Sub
    End Class

    ''' <summary>
    ''' An 8x8 PNG of one solid colour.
    ''' </summary>
    Private Shared Sub Png(fileName As String, col As Color)
        Using png As New Bitmap(8, 8)
            Using g = Graphics.FromImage(png)
                g.Clear(col)
            End Using
            png.Save(fileName, ImageFormat.Png)
        End Using
    End Sub

    <Fact>
    Public Sub ShowviewBoxPagesThroughTextImagesTexturesAndPages()
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim Place = Function(name As String) Path.Combine(dir, name)
        File.WriteAllText(Place("notes.txt"), "plain notes")
        File.WriteAllText(Place("work.log"), "città è già", System.Text.Encoding.UTF8)
        Png(Place("flag.png"), Color.Red)
        ' &H1F fills only the five blue bits of RGB565, so ball.dds previews blue.
        File.WriteAllBytes(Place("ball.dds"), Dds(&H1F))
        Using w As New BinaryWriter(File.Create(Place("kit.rx3")))
            ' An RX3S tag and a count of 2, then each texture as its length followed by its bytes.
            w.Write(System.Text.Encoding.ASCII.GetBytes("RX3S")) : w.Write(2)
            ' &H7E0 is full green in RGB565 and &HF800 full red, so the two textures preview lime,
            ' then red.
            For Each tex In {Dds(&H7E0), Dds(&HF800)}
                w.Write(tex.Length) : w.Write(tex)
            Next
        End Using
        File.WriteAllText(Place("page.html"), "<html><body>news</body></html>")
        ' Range(7, 7) gives 7 to 13: seven more text files after the six kinds above.
        Dim more = Enumerable.Range(7, 7).Select(Function(i) i & ".txt").ToArray()
        For Each n In more
            File.WriteAllText(Place(n), n)
        Next
        Dim files = {"notes.txt", "work.log", "flag.png", "ball.dds", "kit.rx3", "page.html"}.Concat(more).
            Select(Function(n) New i68FifaFile With {.FileInfo = New FileInfo(Place(n))}).ToList()
        Dim box As New i68FifaShowviewBox("Preview", files)
        Dim result = Run(box, Sub()
            Dim text = box.Controls.OfType(Of i68RichTextBox)().Single()
            ' Only the exact Panel type is matched, so panels of derived types in the box are not
            ' picked.
            Dim picture = box.Controls.OfType(Of Panel)().Single(Function(p) p.GetType() Is GetType(Panel))
            Dim bar = box.Controls.OfType(Of HScrollBar)().Single()
            ' A click 6 pixels in from the right end of the bar steps to the next element.
            Dim NextElement = Sub() Click(bar, bar.Width - 6, bar.Height \ 2)
            Assert.Equal("plain notes", text.Text.Trim())
            Assert.True(text.Visible)
            NextElement()
            Assert.Equal("città è già", text.Text)
            ' Red flag.png, blue ball.dds, then one picture for each of the two textures in
            ' kit.rx3, so the rx3 takes two steps.
            For Each col In {Color.Red, Color.Blue, Color.Lime, Color.Red}
                NextElement()
                Assert.True(picture.Visible)
                Assert.True(Count(Grab(picture), col) > 1000)
            Next
            ' page.html shows in the web browser and hides the picture panel.
            NextElement()
            Dim browser = box.Controls.OfType(Of WebBrowser)().Single()
            Assert.True(browser.Visible)
            Assert.False(picture.Visible)
            For i = 7 To 13
                NextElement()
            Next
            ' Seven steps from the page land on 13.txt, the last file.
            Assert.Equal("13.txt", text.Text.Trim())
            ' The box's only button closes the dialog with OK.
            Click(box.Controls.OfType(Of i68Button)().Single())
                                  End Sub, AddressOf box.ShowDialog)
        Assert.Equal(DialogResult.OK, result)

        ' With pictures alone, the bar steps through the second and third, and its left end is the first.
        Png(Place("blue.png"), Color.Blue)
        Png(Place("lime.png"), Color.Lime)
        ' The flag, blue and lime pictures, in that order, shown by the PicturesBox above.
        Dim pictures As New PicturesBox({Place("flag.png"), Place("blue.png"), Place("lime.png")})
        Run(pictures, Sub()
            Dim picture = pictures.Controls.OfType(Of Panel)().Single(Function(p) p.GetType() Is GetType(Panel))
            Dim bar = pictures.Controls.OfType(Of HScrollBar)().Single()
            For Each col In {Color.Blue, Color.Lime}
                Click(bar, bar.Width - 6, bar.Height \ 2)
                Assert.True(Count(Grab(picture), col) > 1000)
            Next
            ' Two clicks near the left end go back from the third picture to the first.
            Click(bar, 6, bar.Height \ 2)
            Click(bar, 6, bar.Height \ 2)
            Assert.True(Count(Grab(picture), Color.Red) > 1000)
                               End Sub, AddressOf pictures.ShowDialog)
    End Sub
End Class
