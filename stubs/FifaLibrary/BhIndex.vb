' Stand-in for the FifaLibrary .bh index entry and hashing helpers, which can't be had here.
Imports System.IO

Namespace FifaLibrary

    Public Class BhFileReference
        Public Sub New()
        End Sub
        Public Sub New(startPosition As UInteger, size As Integer, unused As Integer, name As String)
            Throw New NotImplementedException()
        End Sub
        Public Property Hash As ULong
        Public Sub Load(r As BinaryReader)
            Throw New NotImplementedException()
        End Sub
        Public Sub Save(w As BinaryWriter)
            Throw New NotImplementedException()
        End Sub
        Public Sub Hide()
            Throw New NotImplementedException()
        End Sub
        Public Sub Restore(name As String)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class FifaUtil
        Public Shared Function SwapEndian(value As Integer) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function ComputeBhHash(name As String) As ULong
            Throw New NotImplementedException()
        End Function
        Public Shared Function ComputeLanguageHash(stringId As String) As Integer
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
