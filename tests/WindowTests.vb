Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms

''' <summary>U15: the base window, inherited as a tool's main window inherits it.</summary>
<Collection("UI")>
Public Class WindowTests
    ''' <summary>
    ''' Subclasses the base window to reach its protected status, style and language members from
    ''' the test.
    ''' </summary>
    Private Class ToolForm
        Inherits i68FifaForm
        Public ReadOnly Texts As New List(Of String)

        Sub New(languageFile As String)
            LanguageReader.FileName = languageFile
            ' Records every text the status label takes, so short-lived texts can be checked in
            ' order.
            AddHandler lblStatus.TextChanged, Sub() Texts.Add(lblStatus.Text)
        End Sub

        ''' <summary>
        ''' The work name is set before the state, because the Working status text is looked up from
        ''' it.
        ''' </summary>
        Sub Start(app As AppStates, Optional name As WorkNames = WorkNames.GenericElaboration)
            CurrentWorkName = name
            AppStatus = app
        End Sub

        Sub Finish(work As WorkStates)
            WorkStatus = work
        End Sub

        Sub Restyle(style As FormStyles)
            FormStyle = style
            ' Assigning the style alone is not enough here; SetFormStyle is what applies it.
            SetFormStyle()
        End Sub

        ReadOnly Property LanguageFile As String
            Get
                Return LanguageReader.FileName
            End Get
        End Property

        ReadOnly Property ExitButton As i68DarkButton
            Get
                Return btnExit
            End Get
        End Property

        ReadOnly Property Status As i68Label
            Get
                Return lblStatus
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ToolWindowFollowsItsStatus()
        ' A unique file name keeps runs from sharing the file. The Finally block deletes it.
        Dim languageFile = "norrinix-u15-" & Guid.NewGuid().ToString("N")
        Dim tool As New ToolForm(languageFile)
        ' Maps the Waiting state to "Pronto!" and the DataMerging work to "Unione in corso".
        File.WriteAllText(tool.LanguageFile, "[StatusStrings]" & vbLf & "Waiting=Pronto!" & vbLf &
                          "[WorksStrings]" & vbLf & "DataMerging=Unione in corso" & vbLf)
        Dim languages As New List(Of Object)
        Dim onLanguage As i68FifaForm.ApplicationLanguageChangedEventHandler = Sub(s, e) languages.Add(s)
        AddHandler i68FifaForm.ApplicationLanguageChanged, onLanguage
        Try
            Run(tool, Sub()
                Ui(Sub() tool.Start(i68FifaForm.AppStates.Waiting))
                Assert.Equal("Pronto!", tool.Status.Text)
                Assert.True(tool.CanExitApp)
                Assert.Equal(Cursors.Default, tool.Cursor)

                Ui(Sub() tool.Start(i68FifaForm.AppStates.Working, i68FifaForm.WorkNames.DataMerging))
                Assert.Equal("Unione in corso", tool.Status.Text)
                Assert.False(tool.CanExitApp)
                Assert.Equal(Cursors.WaitCursor, tool.Cursor)
                Dim hidden = False
                ' Polls for one second in 50 ms steps and expects the status label to be hidden at
                ' least once while work is running.
                For i = 1 To 20
                    If Not tool.Status.Visible Then hidden = True
                    Thread.Sleep(50)
                Next
                Assert.True(hidden)

                tool.Texts.Clear()
                Ui(Sub() tool.Finish(i68FifaForm.WorkStates.Failed))
                ' The failure text has no entry in the file, so its key is shown before the status
                ' returns to the Waiting text.
                Assert.Equal({"OperationFailed", "Pronto!"}, tool.Texts)
                Assert.True(tool.CanExitApp)
                Thread.Sleep(400)
                Assert.True(tool.Status.Visible)

                ' Work started during a result's pause keeps its busy state after the pause.
                Ui(Sub() tool.Start(i68FifaForm.AppStates.Working))
                Ui(Sub()
                       ' BeginInvoke queues the Loading start so that it runs just after Finish,
                       ' during the result's pause.
                       tool.BeginInvoke(Sub() tool.Start(i68FifaForm.AppStates.Loading))
                       tool.Finish(i68FifaForm.WorkStates.Completed)
                   End Sub)
                Assert.False(tool.CanExitApp)
                Assert.Equal(Cursors.WaitCursor, tool.Cursor)
                Ui(Sub() tool.Finish(i68FifaForm.WorkStates.Completed))
                Assert.True(tool.CanExitApp)

                i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Ita
                ' Changing the shared language raises the shared event once, with the language as
                ' its sender.
                Assert.Equal({CObj(i68FifaForm.AppLanguages.Ita)}, languages)

                Ui(Sub() tool.Restyle(i68FifaForm.FormStyles.Compact))
                Assert.Equal(New Size(640, 384), tool.Size)
                Assert.Equal(New Point(548, 336), tool.ExitButton.Location)

                Dim start = Ui(Function() tool.Location)
                ' Dragging inside the window by (40, 30) must move the window by the same offset.
                Drag(tool, New Point(300, 200), New Point(340, 230))
                Assert.Equal(New Point(start.X + 40, start.Y + 30), Ui(Function() tool.Location))
                   End Sub)
        Finally
            ' The handler and the language are shared, so they are restored to keep later tests
            ' unaffected.
            RemoveHandler i68FifaForm.ApplicationLanguageChanged, onLanguage
            i68FifaForm.CurrentLanguage = i68FifaForm.AppLanguages.Eng
            File.Delete(tool.LanguageFile)
        End Try
    End Sub
End Class
