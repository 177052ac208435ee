' Stand-in for the FifaLibrary image classes (DDS textures and RX3 containers), which can't be had
' here. DDS decoding is done by the Pfim package.
' An .rx3 file of this stand-in is its own simple container of DDS textures, all little-endian:
'   4 bytes  "RX3S"
'   Int32    number of textures
'   then per texture: Int32 length, followed by that many bytes of a complete .dds file.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace FifaLibrary

    Public Class DdsFile
        Private ReadOnly Data As Byte()

        Public Sub New(fileName As String)
            Data = File.ReadAllBytes(fileName)
        End Sub

        Public Function GetBitmap() As Bitmap
            Return Decode(Data)
        End Function

        ''' <summary>Decodes a whole .dds file into a bitmap of the same pixel layout.</summary>
        Friend Shared Function Decode(dds As Byte()) As Bitmap
            Using image = Global.Pfim.Pfim.FromStream(New MemoryStream(dds), New Global.Pfim.PfimConfig())
                Dim format As PixelFormat
                Select Case image.Format
                    Case Global.Pfim.ImageFormat.Rgba32 : format = PixelFormat.Format32bppArgb
                    Case Global.Pfim.ImageFormat.Rgb24 : format = PixelFormat.Format24bppRgb
                    Case Global.Pfim.ImageFormat.R5g6b5 : format = PixelFormat.Format16bppRgb565
                    Case Global.Pfim.ImageFormat.R5g5b5 : format = PixelFormat.Format16bppRgb555
                    Case Global.Pfim.ImageFormat.R5g5b5a1 : format = PixelFormat.Format16bppArgb1555
                    Case Else : Throw New NotSupportedException("DDS pixel format " & image.Format.ToString())
                End Select
                Dim bmp As New Bitmap(image.Width, image.Height, format)
                Dim bits = bmp.LockBits(New Rectangle(0, 0, image.Width, image.Height), ImageLockMode.WriteOnly, format)
                Dim rowBytes = Math.Min(image.Stride, bits.Stride)
                For y = 0 To image.Height - 1
                    Marshal.Copy(image.Data, y * image.Stride, bits.Scan0 + y * bits.Stride, rowBytes)
                Next
                bmp.UnlockBits(bits)
                Return bmp
            End Using
        End Function
    End Class

    Public Class Rx3File
        ''' <summary>The .dds files held, in order; Nothing when the file holds none.</summary>
        Public Property Images As List(Of Byte())

        Public Sub Load(fileName As String)
            Images = Nothing
            Using r As New BinaryReader(File.OpenRead(fileName))
                If New String(r.ReadChars(4)) <> "RX3S" Then Throw New InvalidDataException("Not an RX3 container: " & fileName)
                Dim count = r.ReadInt32()
                If count = 0 Then Return
                Images = New List(Of Byte())
                For i = 1 To count
                    Images.Add(r.ReadBytes(r.ReadInt32()))
                Next
            End Using
        End Sub

        Public Function GetBitmaps(index As Integer) As Bitmap
            Return DdsFile.Decode(Images(index))
        End Function
    End Class

End Namespace
