Imports System.Drawing
Imports System.Windows.Forms

''' <summary>U11: the dialog base and the pick-from-list dialog, shown modally.</summary>
<Collection("UI")>
Public Class DialogTests
    ''' <summary>
    ''' Single throws if no button, or more than one, has the caption. So the caption must be unique
    ''' on the dialog.
    ''' </summary>
    Private Shared Function ButtonOf(dlg As Form, caption As String) As i68Button
        Return dlg.Controls.OfType(Of i68Button)().Single(Function(b) b.Text = caption)
    End Function

    <Fact>
    Public Sub DialogBoxReturnsTheClickedButton()
        Dim dlg As New i68DialogBox("Question")
        ' The action does the checks and the click while the dialog is shown. The result is the
        ' value returned by ShowDialog.
        Dim result = Run(dlg, Sub()
                                  Dim shot = Grab(dlg)
                                  ' The pixel at x = 1 must be the light colour and the one at
                                  ' width − 2 the dark colour. More than 1000 pixels must be dark.
                                  Assert.Equal(dlg.LightColor.ToArgb(), shot.GetPixel(1, 200).ToArgb())
                                  Assert.Equal(dlg.DarkColor.ToArgb(), shot.GetPixel(dlg.Width - 2, 200).ToArgb())
                                  Assert.True(Count(shot, dlg.DarkColor) > 1000)
                                  Click(ButtonOf(dlg, "Cancel"))
                              End Sub, AddressOf dlg.ShowDialog)
        Assert.Equal(DialogResult.Cancel, result)
        ' The dialog built without arguments still has an Ok button. Focusing it and pressing
        ' Return closes the dialog with OK.
        dlg = New i68DialogBox()
        result = Run(dlg, Sub()
                              Ui(Sub() ButtonOf(dlg, "Ok").Focus())
                              Press(KeyReturn)
                          End Sub, AddressOf dlg.ShowDialog)
        Assert.Equal(DialogResult.OK, result)
    End Sub

    <Fact>
    Public Sub SelectionBoxReturnsThePickedIndex()
        Dim dlg As New i68SelectionBox("Pick a team", New List(Of String) From {"Inter", "Milan", "Roma"})
        Dim result = Run(dlg, Sub()
                                  Dim combo = dlg.Controls.OfType(Of ComboBox)().Single()
                                  Assert.Equal("Inter", combo.Text)
                                  Ui(Sub() combo.Focus())
                                  ' Down moves the combo from Inter (index 0) to Milan.
                                  ' CurrentIndex already shows 1 before Ok is clicked, and it
                                  ' keeps that value after the dialog closes.
                                  Press(KeyDown)
                                  Assert.Equal(1, dlg.CurrentIndex)
                                  Click(ButtonOf(dlg, "Ok"))
                              End Sub, AddressOf dlg.ShowDialog)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(1, dlg.CurrentIndex)
    End Sub

    <Fact>
    Public Sub MessageBoxAnswersAsAskedInEachStyle()
        Dim question As New i68MessageBox(i68MessageBox.DialogStyles.QuestionYNC, "Save", "Save the changes?")
        Dim result = Run(question, Sub()
                                       Assert.True(Count(Grab(question), Color.FromArgb(250, 250, 250)) > 50)
                                       Click(ButtonOf(question, "No"))
                                   End Sub, AddressOf question.ShowMessage)
        Assert.Equal(DialogResult.No, result)

        Dim query As New i68MessageBox(i68MessageBox.DialogStyles.GenericInput, "Name", "File name?" & vbLf & "Letters and digits")
        Dim name As String = Nothing
        result = Run(query, Sub()
                                Dim prompt = query.Controls.OfType(Of i68Label)().Single(Function(l) l.Text.StartsWith("File"))
                                Dim box = query.Controls.OfType(Of i68MaskedTextBox)().Single()
                                ' The two-line prompt must be at least as tall as its preferred
                                ' height at its width, so that no line is cut off. The prompt,
                                ' input box and Ok button must be stacked without overlap.
                                Assert.True(prompt.Height >= prompt.GetPreferredSize(New Size(prompt.Width, 0)).Height)
                                Assert.True(prompt.Bottom < box.Top AndAlso box.Bottom < ButtonOf(query, "Ok").Top)
                                ' Of the three keys pressed, the expected name "a7" keeps only
                                ' two, in line with the letters-and-digits prompt.
                                For Each key In {&H61, &H2D, &H37}
                                    Press(key)
                                Next
                                Click(ButtonOf(query, "Ok"))
                            End Sub, Function() query.ShowFilenameQuery(name))
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("a7", name)

        ' The log uses LF-only line breaks, and the text shown must match it exactly.
        Dim log = Path.GetTempFileName()
        File.WriteAllText(log, "first line" & vbLf & "second line")
        Dim report As New i68MessageBox(i68MessageBox.DialogStyles.InfoReport, "Log")
        Dim shown = ""
        Run(report, Sub()
                        shown = report.Controls.OfType(Of i68RichTextBox)().Single().Text
                        Click(ButtonOf(report, "Ok"))
                    End Sub, Function() report.ShowFile(log))
        Assert.Equal("first line" & vbLf & "second line", shown)
        ' The value returned by ShowFile is not used, so the result is read from the form's
        ' DialogResult.
        Assert.Equal(DialogResult.OK, report.DialogResult)
    End Sub
End Class
