' Stand-in for the FifaLibrary image classes (DDS textures and RX3 containers), which can't be had here.
Imports System.Drawing

Namespace FifaLibrary

    Public Class DdsFile
        Public Sub New(fileName As String)
            Throw New NotImplementedException()
        End Sub
        Public Function GetBitmap() As Bitmap
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Rx3File
        Public Property Images As List(Of Bitmap)
        Public Sub Load(fileName As String)
            Throw New NotImplementedException()
        End Sub
        Public Function GetBitmaps(index As Integer) As Bitmap
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
