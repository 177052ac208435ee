''' <summary>
''' Applies the arrow button's dark preset to a plain button, adding grayed colors and a 10-point
''' Segoe UI font.
''' </summary>
<System.ComponentModel.DefaultEvent("Click")>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))>
Public Class i68DarkButton
    Inherits i68Button

    Public Sub New()
        CustomizeLayout()
    End Sub

    Private Sub CustomizeLayout()
        Size = New Size(85, 40)
        BackColor = Color.FromArgb(250, 19, 20, 30)
        ' Grayed colors keep the normal RGB values but drop alpha to 150, giving a more
        ' transparent version of the normal look.
        GrayedBackcolor = Color.FromArgb(150, 19, 20, 30)
        HoverBackColor = Color.FromArgb(250, 39, 40, 50)
        ForeColor = Color.FromArgb(255, 130, 131, 141)
        GrayedForecolor = Color.FromArgb(150, 130, 131, 141)
        HoverForeColor = Color.FromArgb(180, 181, 191)
        BorderStyle = BorderStyles.None

        IsFocusActive = True
        IsMouseActive = True
        Font = New Font("Segoe UI", 10)
        TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        If DesignMode = True Then Invalidate()
    End Sub
End Class
