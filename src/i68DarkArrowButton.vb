''' <summary>
''' Applies a dark preset to the arrow button: fixed 85 by 40 size, near-opaque dark background and
''' gray text that both lighten on hover, no border, centered text.
''' </summary>
<System.ComponentModel.DefaultEvent("Click")>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))>
Public Class i68DarkArrowButton
    Inherits i68ArrowButton

    Public Sub New()
        CustomizeLayout()
    End Sub

    Private Sub CustomizeLayout()
        Size = New Size(85, 40)
        ' Alpha 250 of 255 leaves the background almost opaque.
        BackColor = Color.FromArgb(250, 19, 20, 30)
        HoverBackColor = Color.FromArgb(250, 39, 40, 50)
        ForeColor = Color.FromArgb(130, 131, 141)
        HoverForeColor = Color.FromArgb(180, 181, 191)
        BorderStyle = BorderStyles.None

        IsFocusActive = True
        IsMouseActive = True
        TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        If DesignMode = True Then Invalidate()
    End Sub
End Class
