' Holds per-file data in settable properties with no logic of its own: a FileInfo, a FifaBigFile,
' three path strings and six Boolean flags.
Imports System.IO
Imports FifaLibrary

Public Class i68FifaFile
    Public Property FileInfo As FileInfo
    Public Property BigFile As FifaBigFile
    Public Property SourceFullName As String
    Public Property RelativeFifaName As String
    Public Property TargetFullName As String
    ''' <summary>
    ''' Nothing here keeps these six flags consistent, so any combination, including none, can be
    ''' set together.
    ''' </summary>
    Public Property IsEAFile As Boolean
    Public Property IsDBFile As Boolean
    Public Property IsLocalDBTableFile As Boolean
    Public Property IsMainDBTableFile As Boolean
    Public Property IsScriptFile As Boolean
    Public Property IsUnknownFile As Boolean
End Class
