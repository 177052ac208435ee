' Dialog that adds a string dropdown to the inherited dialog box. CustomizeLayout sizes the
' window, places the buttons and creates the combo box, the list constructor fills it, and the
' change handler keeps CurrentIndex in step.
Imports System.Windows.Forms

Public Class i68SelectionBox
    Inherits i68DialogBox
    Friend WithEvents cmbElements As ComboBox
    Dim ComboFont As System.Drawing.Font
    Overrides Sub CustomizeLayout()
        MyBase.CustomizeLayout()
        Dim scr = SystemInformation.WorkingArea

        Height = 250
        Width = 500
        ' Dividing by 2.5 places the window above center: with a 1040-pixel working area, (1040 -
        ' 250) / 2.5 = 316.
        Top = (scr.Height - Height) / 2.5
        Left = (scr.Width - Width) / 2

        btnOk.Top = Height - 76
        btnCancel.Top = Height - 76

        cmbElements = New ComboBox
        cmbElements.Height = 48
        cmbElements.Top = 80
        cmbElements.ForeColor = DarkColor
        ' With a width of 500, the combo is 400 pixels wide and starts at 50, leaving equal
        ' 50-pixel margins.
        cmbElements.Width = Width / 5 * 4
        cmbElements.Left = Width / 10
        cmbElements.Font = ComboFont
        Controls.Add(cmbElements)
    End Sub


    Sub New()
        MyBase.New()

    End Sub

    Sub New(title As String)
        MyBase.New(title)
    End Sub

    Sub New(title As String, elementlist As List(Of String))
        MyBase.new(title)
        For Each elem In elementlist
            cmbElements.Items.Add(elem)
        Next
        ' Selecting index 0 raises SelectedIndexChanged, so CurrentIndex starts at 0. The list
        ' must hold at least one item.
        cmbElements.SelectedIndex = 0
    End Sub
    Private Sub cmbElements_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbElements.SelectedIndexChanged
        CurrentIndex = cmbElements.SelectedIndex
    End Sub

    Public Property CurrentIndex As Integer

End Class
