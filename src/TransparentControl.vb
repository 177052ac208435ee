''' <summary>
''' Base control that paints itself, double-buffered, and accepts Color.Transparent as its
''' BackColor.
''' </summary>
Friend Class TransparentControl
    Inherits Control

    Public Sub New()

        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

End Class
