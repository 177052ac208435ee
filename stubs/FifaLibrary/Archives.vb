' Stand-in for the FifaLibrary archive classes (EA BIG archives and their entries), which can't be had here.
Imports System.IO

Namespace FifaLibrary

    Public Class FifaBigFile
        Public Sub New(fileName As String)
            Throw New NotImplementedException()
        End Sub
        Public ReadOnly Property PhysicalName As String
        Public ReadOnly Property UncompressedSize As Integer
        Public ReadOnly Property NFiles As Integer
        Public ReadOnly Property Headers As New List(Of BigHeader)
        Public Sub LoadArchivedFile(index As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Function GetArchivedFile(name As String, wholePath As Boolean) As FifaFile
            Throw New NotImplementedException()
        End Function
        Public Function GetArchivedFiles(name As String, wholePath As Boolean) As FifaFile()
            Throw New NotImplementedException()
        End Function
        Public Function Delete(name As String) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Sub Save()
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class BigHeader
        Public Property Name As String
        Public Property StartPosition As UInteger
        Public Property Size As Integer
    End Class

    Public Class FifaFile
        Public Sub New(source As FifaFile)
            Throw New NotImplementedException()
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property UncompressedSize As Integer
        Public Function Export(path As String) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
