' Stand-in for the FifaLibrary .bh index entry and hashing helpers, which can't be had here.
' An entry is 20 bytes: start position, size and an unused field (32-bit each), then the 64-bit
' name hash. The hashes are this stand-in's own: ComputeBhHash is the first 8 bytes of the MD5 of
' the lower-cased name with "\" read as "/"; ComputeLanguageHash is the first 4 bytes of the MD5 of
' the text, cleared to 31 bits so that it fits an Int32. A hidden entry has hash 0.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace FifaLibrary

    Public Class BhFileReference
        Private StartPosition As UInteger
        Private Size As Integer
        Private Unused As Integer

        Public Sub New()
        End Sub

        Public Sub New(startPosition As UInteger, size As Integer, unused As Integer, name As String)
            Me.StartPosition = startPosition
            Me.Size = size
            Me.Unused = unused
            Hash = FifaUtil.ComputeBhHash(name)
        End Sub

        Public Property Hash As ULong

        Public Sub Load(r As BinaryReader)
            StartPosition = r.ReadUInt32()
            Size = r.ReadInt32()
            Unused = r.ReadInt32()
            Hash = r.ReadUInt64()
        End Sub

        Public Sub Save(w As BinaryWriter)
            w.Write(StartPosition)
            w.Write(Size)
            w.Write(Unused)
            w.Write(Hash)
        End Sub

        ''' <summary>The entry then matches no name, so the game takes the loose file.</summary>
        Public Sub Hide()
            Hash = 0
        End Sub

        Public Sub Restore(name As String)
            Hash = FifaUtil.ComputeBhHash(name)
        End Sub
    End Class

    Public Class FifaUtil
        Public Shared Function SwapEndian(value As Integer) As Integer
            Dim b = BitConverter.GetBytes(value)
            Array.Reverse(b)
            Return BitConverter.ToInt32(b, 0)
        End Function

        Public Shared Function ComputeBhHash(name As String) As ULong
            Return BitConverter.ToUInt64(Digest(name.Replace("\"c, "/"c).ToLowerInvariant()), 0)
        End Function

        Public Shared Function ComputeLanguageHash(stringId As String) As Integer
            Return BitConverter.ToInt32(Digest(stringId), 0) And &H7FFFFFFF
        End Function

        Private Shared Function Digest(text As String) As Byte()
            Using h = MD5.Create()
                Return h.ComputeHash(Encoding.UTF8.GetBytes(text))
            End Using
        End Function
    End Class

End Namespace
