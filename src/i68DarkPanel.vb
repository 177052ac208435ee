''' <summary>
''' Dark panel variant that layers its own colors and a 1-pixel solid border over the base layout,
''' and lets Enter act as a click.
''' </summary>
Public Class i68DarkPanel
    Inherits i68Panel

    Public Sub New()
    End Sub

    Public Overrides Sub CustomizeLayout()
        MyBase.CustomizeLayout()
        ' SuspendLayout batches the property changes below, and ResumeLayout(False) ends the batch
        ' without forcing an immediate layout pass.
        SuspendLayout()
        BackColor = Color.FromArgb(100, 39, 40, 50)
        Opacity = 65.0F
        BorderColor = Color.FromArgb(200, 49, 50, 60)
        BorderStyle = BorderStyles.Solid
        BorderSize = 1
        TabStop = True
        IsFocusActive = True
        ResumeLayout(False)
    End Sub

    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)

        If e.KeyCode = Keys.Enter Then
            InvokeOnClick(Me, e)
        End If
    End Sub

End Class
