Imports System.ComponentModel
Imports System.Windows.Forms.Design
''' <summary>
''' Masked text box that draws its own border on the parent, recolours the text when disabled, and
''' limits typed keys to letters and/or digits.
''' </summary>
Public Class i68MaskedTextBox
    Inherits MaskedTextBox
    ''' <summary>
    ''' The base constructor runs before CustomizeLayout, so ForeColor already holds its default
    ''' when BorderColor and the stored colour copy it.
    ''' </summary>
    Sub New()
        MyBase.New()

        ' Initialize any internal states after base new
        ' Set Layout defaults
        CustomizeLayout()

    End Sub

#Region " Border Handling "
    ' use this list to control the distance between each border line (yessireeee)
    ' This enum list is used with the Class Property "BorderMode".
    ' Change BorderStyles (BorderMode) to one of the following:
    ' FixedSingle = 1, Fixed3D = 2, FixedEnlarged = 4, FixedDouble = 3, FixedBold = 5, FixedPadded = 6, InsetSingle = 7
    ' FixedPadded = 6: this is great.. a raised single line with a large inset area.. LOL
    Public Enum BorderStyles
        FixedSingle = 1
        Fixed3D = 2
        FixedEnlarged = 4
        FixedDouble = 3
        FixedBold = 5
        FixedPadded = 6
        InsetSingle = 7
        None = 0
    End Enum
    ''' <summary>
    ''' Starts as None (0) until the constructor sets FixedSingle.
    ''' </summary>
    Private _BorderMode As BorderStyles
    ''' <summary>
    ''' Colour given back to the text when the control is re-enabled.
    ''' </summary>
    Private StoredForecolor As Color
    ''' <summary>
    ''' True only for modes whose border is drawn here; the WM_PAINT branch draws nothing while it
    ''' is False.
    ''' </summary>
    Private HavetoDrawBorder As Boolean

    Public Property BorderColor As Color

    ' Default color mode is the standardized gray/disabled value assigned in VB.NET
    '
    ' DisabledColor is a color value that will be assigned to the text when ControlColorMode is
    ' set to that value.
    '
    ' DisabledColorMode can be set to a value:
    '   0 = Default standardized color gray/disabled
    '   1 = The current forecolor of the control
    '   2 = The value assigned to DisabledColor
    '
    ' Enable ( Control.Enabled property ) determines the state of the control.
    ' When Enabled = true, then this control is operating in its standard mode
    ' When Enabled = false, then this control will use the above Properties to
    '   determine what changes will be made to the control.
    '
    ' BackColor property (control): determines the background color of the control
    ' ForeColor property (control): determines the text color of the control
    ' NOTE: BackColor and ForeColor will always determine the Enabled state
    '       so, if those colors are set to a disabled/gray general color -- then they will
    '       be accepted as the disabled/gray colors and handled accoringly.. No special handling
    '       is required -- so disable this control simply by setting ForeColor and BackColor to
    '       a gray/disabled colors.

    Public Enum DisabledModeColor
        StandardGray = 0
        CurrentForecolor = 1
        CurrentDisabledColor = 2
    End Enum

    ''' <summary>
    ''' Held as an Integer and compared against DisabledModeColor values, so any other number
    ''' matches no case and leaves the colour alone.
    ''' </summary>
    Public Property DisabledColorMode As Integer
    Public Property DisabledColor As Color

    Protected Sub CustomizeLayout()
        ' Assign default values
        Me.Enabled = True
        ' BorderColor copies ForeColor only once here; later ForeColor changes do not move it.
        Me.BorderColor = Me.ForeColor
        Me.DisabledColor = Color.SkyBlue
        Me.DisabledColorMode = DisabledModeColor.CurrentForecolor
        Me.BorderMode = BorderStyles.FixedSingle
        Me.BeepOnError = True
        Me.StoreForecolor()
        Me.Refresh()

    End Sub
    Protected Sub StoreForecolor()
        StoredForecolor = Me.ForeColor
    End Sub
    ''' <summary>
    ''' Mono's X11 driver never sends WM_ENABLE, so there a change of Enabled is passed to WndProc
    ''' as one, before the base raises EnabledChanged.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Me.WndProc(Message.Create(IntPtr.Zero, &HA, IntPtr.Zero, IntPtr.Zero))
        MyBase.OnEnabledChanged(e)
    End Sub

    ''' <summary>
    ''' &amp;HA is WM_ENABLE and &amp;HF is WM_PAINT; every other message goes straight to the base
    ''' class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Listen for operating system messages

        Select Case m.Msg
            Case &HA
                ' set forecolor based on "enabled" property of control
                If Me.Enabled = True Then
                    Me.ForeColor = StoredForecolor
                Else
                    Select Case Me.DisabledColorMode
                        Case DisabledModeColor.StandardGray
                            ' Use standard disabled colors
                            ' no need to do anything
                        Case DisabledModeColor.CurrentForecolor
                            ' do not change color.. leave as is
                            Exit Sub
                        Case DisabledModeColor.CurrentDisabledColor
                            ' MyBase leaves StoredForecolor alone, so enabling gives its colour back
                            MyBase.ForeColor = DisabledColor
                            Exit Sub
                    End Select
                End If
            Case &HF
                ' Draw the border around the control on the parent.
                ' This is handled here so that you can redefine colors in the main form
                ' without having to present this code to the user.

                ' Only have to do this if the border is not defined by our owner drawing
                ' if so, then there is no need to use the border section because
                ' the lines are drawn by the user control.
                If HavetoDrawBorder = True Then
                    Dim g As Graphics
                    ' The border is drawn outside the control's own area, so it uses the parent's
                    ' surface and parent coordinates (Location); the parent needs free pixels
                    ' around the control.
                    g = Me.Parent.CreateGraphics
                    Dim baseRect As Rectangle
                    Dim boldRect As Rectangle
                    Dim doubleInnerRect As Rectangle
                    Dim enlargedLineRect As Rectangle
                    Dim enlargedBandRect As Rectangle
                    Dim doubleOuterRect As Rectangle
                    Select Case Me.BorderMode
                        Case BorderStyles.FixedSingle
                            ' At Location (10,20) and size 100x20 this gives (9,19,102,22), a
                            ' one-pixel line just outside each edge.
                            baseRect = New Rectangle(Me.Location.X - 1, Me.Location.Y - 1, Me.Width + 2, Me.Height + 2)
                            ControlPaint.DrawBorder(g, baseRect, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid)
                        Case BorderStyles.FixedEnlarged
                            enlargedBandRect = New Rectangle(Me.Location.X - 3, Me.Location.Y - 2, Me.Width + 5, Me.Height + 4)
                            ' A three-pixel band in the control's BackColor widens the field
                            ' visually before the outer line is drawn one pixel further out.
                            ControlPaint.DrawBorder(g, enlargedBandRect, Me.BackColor, 3, ButtonBorderStyle.Solid, Me.BackColor, 3, ButtonBorderStyle.Solid, Me.BackColor, 3, ButtonBorderStyle.Solid, Me.BackColor, 3, ButtonBorderStyle.Solid)
                            enlargedLineRect = New Rectangle(Me.Location.X - 4, Me.Location.Y - 3, Me.Width + 7, Me.Height + 6)
                            ControlPaint.DrawBorder(g, enlargedLineRect, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid)
                        Case BorderStyles.FixedDouble
                            doubleInnerRect = New Rectangle(Me.Location.X - 1, Me.Location.Y - 1, Me.Width + 2, Me.Height + 2)
                            ControlPaint.DrawBorder(g, doubleInnerRect, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid)
                            doubleOuterRect = New Rectangle(Me.Location.X - 3, Me.Location.Y - 3, Me.Width + 6, Me.Height + 6)
                            ControlPaint.DrawBorder(g, doubleOuterRect, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid)
                        Case BorderStyles.FixedBold
                            ' FixedBold = 5: a bold border around the control
                            boldRect = New Rectangle(Me.Location.X - 3, Me.Location.Y - 3, Me.Width + 6, Me.Height + 6)
                            ' Three pixels wide from X-3 to X-1, so the bold border touches the
                            ' control with no gap.
                            ControlPaint.DrawBorder(g, boldRect, Me.BorderColor, 3, ButtonBorderStyle.Solid, Me.BorderColor, 3, ButtonBorderStyle.Solid, Me.BorderColor, 3, ButtonBorderStyle.Solid, Me.BorderColor, 3, ButtonBorderStyle.Solid)
                        Case BorderStyles.FixedPadded
                            Dim paddedRect As Rectangle
                            ' FixedPadded = 6: a single line with a padded border
                            paddedRect = New Rectangle(Me.Location.X - 3, Me.Location.Y - 3, Me.Width + 6, Me.Height + 6)
                            ' Same rectangle as FixedBold but only one pixel wide, leaving a
                            ' two-pixel gap of parent background.
                            ControlPaint.DrawBorder(g, paddedRect, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid, Me.BorderColor, 1, ButtonBorderStyle.Solid)
                        Case BorderStyles.InsetSingle
                            Dim insetRect As Rectangle
                            ' InsetSingle = 7: a single inset line
                            insetRect = New Rectangle(Me.Location.X - 1, Me.Location.Y - 1, Me.Width + 2, Me.Height + 2)
                            ControlPaint.DrawBorder(g, insetRect, Me.BorderColor, 1, ButtonBorderStyle.Inset, Me.BorderColor, 1, ButtonBorderStyle.Inset, Me.BorderColor, 1, ButtonBorderStyle.Inset, Me.BorderColor, 1, ButtonBorderStyle.Inset)
                    End Select
                    ' The Graphics comes from CreateGraphics, so it is disposed here on every
                    ' paint.
                    g.Dispose()
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    Public Enum MaskStyles
        AlphanumericsOnly = 0
        AlphabeticsOnly = 1
        NumericsOnly = 2
    End Enum

    Public Property MaskStyle As MaskStyles

    ''' <summary>
    ''' Rejected keys beep and are rewritten to Chr(0) rather than passed on. Only ASCII letters and
    ''' digits pass, so space and punctuation are rejected. MaskStyle defaults to 0,
    ''' AlphanumericsOnly.
    ''' </summary>
    Private Sub i68MaskedTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        Select Case Me.MaskStyle
            Case MaskStyles.AlphanumericsOnly
                Select Case keyAscii
                    Case 8, 24 ' allow backspace and ctrl+X
                    Case Asc("0") To Asc("9")
                    Case Asc("A") To Asc("Z")
                    Case Asc("a") To Asc("z")
                    Case Else
                        Beep()
                        keyAscii = 0
                End Select
            Case MaskStyles.AlphabeticsOnly
                Select Case keyAscii
                    Case 8, 24 ' allow backspace and ctrl+X
                    Case Asc("A") To Asc("Z")
                    Case Asc("a") To Asc("z")
                    Case Else
                        Beep()
                        keyAscii = 0
                End Select
            Case MaskStyles.NumericsOnly
                Select Case keyAscii
                    Case 8, 24 ' allow backspace and ctrl+X
                    Case Asc("0") To Asc("9")
                    Case Else
                        Beep()
                        keyAscii = 0
                End Select
        End Select
        e.KeyChar = Chr(keyAscii)
    End Sub
#End Region

    ' BorderStyle: bodge the value of BorderStyle to eliminate undesirable compile ...
    ' warning about not using it.
    Public Overloads Property BorderMode() As BorderStyles
        'Hides the BorderStyle Property of BorderStyle
        Get
            Return _BorderMode
        End Get
        Set(ByVal Value As BorderStyles)
            ' Each mode pairs the base BorderStyle with whether the WM_PAINT branch must draw
            ' lines itself.
            Select Case Value
                Case BorderStyles.Fixed3D
                    ' Use default border unless the border style specified by these
                    ' settings would be the system default anyway.
                    BorderStyle = BorderStyle.Fixed3D
                    HavetoDrawBorder = False
                Case BorderStyles.FixedDouble
                    ' borderstyle.none with a wide margin
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedBold
                    ' borderstyle None and draw a bold border inside the default borderstyle
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedPadded
                    ' borderstyle None and draw a bold border inside the default borderstyle
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedSingle, BorderStyles.FixedEnlarged, BorderStyles.InsetSingle
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.None
                    ' no borders
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = False

            End Select
            ' The mode is stored for every value, including those with no case above.
            _BorderMode = Value
            ' Outside the designer the new border appears at the next paint.
            If Me.DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property

#Region " Color and Background Handling "
    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As Color)
            ' Keeping StoredForecolor in step means re-enabling restores the most recent colour
            ' set, not the one from construction.
            MyBase.ForeColor = value
            Me.StoreForecolor()
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the designer and IntelliSense so borders are chosen through BorderMode, which
    ''' also sets HavetoDrawBorder.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Overloads Property BorderStyle As System.Windows.Forms.BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(value As System.Windows.Forms.BorderStyle)
            MyBase.BorderStyle = value
        End Set
    End Property
#End Region

End Class
