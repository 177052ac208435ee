''' <summary>
''' Builds a showview box from one or more files by passing each file's FileInfo to the inherited
''' AnalyzeFile, then setting the title and customizing the layout. If ElementList then holds any
''' element, the first one becomes current and is shown. Layout stays suspended throughout, so the
''' control lays out once at the end.
''' </summary>
Public Class i68FifaShowviewBox
    Inherits i68ShowviewBox

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(title As String, file As i68FifaFile)
        MyBase.New()
        Me.SuspendLayout()

        AnalyzeFile(file.FileInfo)
        Me.Title = title

        CustomizeLayout()

        If ElementList.Count > 0 Then
            CurrentElement = ElementList.Item(0)
            ShowCurrentElement()
        End If

        Me.ResumeLayout()

    End Sub

    Public Sub New(title As String, filelist As List(Of i68FifaFile))
        MyBase.New()
        Me.SuspendLayout()

        For Each file As i68FifaFile In filelist
            AnalyzeFile(file.FileInfo)
        Next
        Me.Title = title

        CustomizeLayout()

        If ElementList.Count > 0 Then
            CurrentElement = ElementList.Item(0)
            ShowCurrentElement()
        End If

        Me.ResumeLayout()
    End Sub

#End Region 'Constructors

End Class
