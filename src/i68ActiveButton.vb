' Implements a custom-drawn Windows Forms button that paints itself as a filled rectangle or
' ellipse with a two-tone 3D border and centered text. It also implements IButtonControl so a form
' can use it as an accept or cancel button. Painting starts in OnPaintBackground, which draws the
' background or image and then passes a shape path to DrawArea for the fill and to DrawBorder or
' Draw3DBorder for the edge; OnPaint adds the caption through DrawString. The helpers draw through
' a Graphics taken from the window handle rather than the one in the paint arguments. They read
' shared state (the hover flag, the raised and selected states and DisabledMode) to choose colors,
' and the BorderSize setter derives the three border widths they use.
Option Explicit On
Imports System.ComponentModel, System.Drawing.Drawing2D, System.Drawing.Imaging, System.Threading, System.Windows.Forms

Public Class i68ActiveButton
    Inherits Control
    Implements IButtonControl

#Region "Private Variables"

    ''' <summary>
    ''' Used only by PerformClick, whose synthetic click takes its X and Y from this rectangle.
    ''' </summary>
    Dim ButtonArea As RectangleF
    ''' <summary>
    ''' Set by OnMouseEnter and cleared by OnMouseLeave. The fill and border helpers switch to
    ''' HoverBackColor only when this flag and IsMouseActive are both true and the control is
    ''' enabled.
    ''' </summary>
    Dim IsMouseOn As Boolean = False
    ''' <summary>
    ''' The normal, selected and just-clicked border widths are derived together in the BorderSize
    ''' setter. RaisedBorderSize starts at 1 only until the constructor assigns BorderSize.
    ''' </summary>
    Dim NotSelectedBorderSize As Single
    Dim RaisedBorderSize As Single = 1.0F
    Dim SelectedBorderSize As Single
    ''' <summary>
    ''' _BorderStyle starts as None here, but the constructor sets it to Solid through the property.
    ''' </summary>
    Dim _BorderColor As Color, _BorderStyle As ButtonBorderStyle = ButtonBorderStyle.None, _BorderSize As Single, _ButtonColor As Color
    Dim _ButtonStyle As ButtonStyles
    Dim _FillStyle As FillTypes
    Dim _HoverBackColor As Color, _IsCheckable As Boolean, _IsMouseActive As Boolean
    Dim _IsRaised As Boolean, _IsSelected As Boolean

#End Region


#Region "Public Constructors"
    ''' <summary>
    ''' Runs the control-style setup first, then assigns BorderSize through its setter so the
    ''' derived widths exist before the first paint. ButtonColor is written straight to its field,
    ''' so BorderColor is not copied from it and keeps its default until assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultControlStyles()
        BorderStyle = ButtonBorderStyle.Solid
        BorderSize = 5
        Me._ButtonStyle = ButtonStyles.Rectangle
        Me._ButtonColor = SystemColors.Control
        Me._HoverBackColor = Color.SkyBlue
        ' With ForecolorOnly, a disabled button grays only its text; the fill and border keep
        ' their colors.
        Me.DisabledMode = DisabledModes.ForecolorOnly
    End Sub
#End Region

#Region "Public Events"
    ''' <summary>
    ''' Raised by PerformClickButtonArea, which PerformClick calls. Ordinary mouse clicks go through
    ''' OnClick and do not raise this event.
    ''' </summary>
    Public Event ClickButtonArea(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
#End Region

#Region "Events Handlers"
    ''' <summary>
    ''' Runs synchronously inside OnClick. Refresh paints the toggled raised state at once, and the
    ''' thread sleeps 250 ms so that state stays on screen. Clearing IsRaised then invalidates, so
    ''' the next paint restores the normal border.
    ''' </summary>
    Private Sub HandleOnRaisedTimerEnabled() Handles Me.OnRaisedTimerEnabled
        Me.Refresh()
        Thread.Sleep(250)
        IsRaised = False
    End Sub
#End Region

#Region "Public Enumerations"
    Public Enum ButtonStyles
        Ellipse = 0
        Rectangle = 1
    End Enum
    Public Enum FillTypes
        Solid = 0
        GradientLinear = 1
        GradientPath = 2
    End Enum
#End Region

#Region "Protected Overridden and Overloaded Methods"
    ''' <summary>
    ''' For non-rectangular shapes, assigning an image turns the border off, so OnPaintBackground
    ''' skips the ellipse outline. Rectangles keep their border style, and removing the image does
    ''' not bring the old style back.
    ''' </summary>
    Protected Overrides Sub OnBackgroundImageChanged(ByVal e As System.EventArgs)
        MyBase.OnBackgroundImageChanged(e)
        If ButtonStyle <> ButtonStyles.Rectangle Then
            If Not (IsNothing(BackgroundImage)) Then BorderStyle = ButtonBorderStyle.None
        End If
    End Sub
    ''' <summary>
    ''' The raised flag and the selected toggle change before MyBase.OnClick raises Click, so
    ''' subscribers read the new IsSelected. The private event then shows the raised frame for 250
    ''' ms before clearing it. When IsCheckable is true, each click toggles IsSelected.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Me._IsRaised = Not Me._IsRaised
        If Me._IsCheckable Then Me._IsSelected = Not Me._IsSelected
        MyBase.OnClick(e)
        RaiseEvent OnRaisedTimerEnabled()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Repaints only at run time so the designer does not redraw on hover; IsMouseOn is still
    ''' tracked in design mode.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        Me.IsMouseOn = True
        If Not Me.DesignMode Then Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Me.IsMouseOn = False
        If Not Me.DesignMode Then Invalidate()
    End Sub

    ''' <summary>
    ''' Paints only the caption, since shape and border are drawn in OnPaintBackground.
    ''' MyBase.OnPaint is not called, so Paint event subscribers are not invoked.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Me.Text <> "" Then DrawString()
    End Sub

    ''' <summary>
    ''' Three background cases: a disabled control with an image draws the image itself; a hovered
    ''' control with an image paints no background; any other case lets the base class paint
    ''' BackColor. The area path is built only when there is no image, so with an image DrawArea
    ''' fills an empty path and the picture stays uncovered.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gPath As GraphicsPath, gpEllipse1 As GraphicsPath, gpEllipse2 As GraphicsPath, myRect As Rectangle = i68ActiveButton.AdjustRect(Me.ClientRectangle, Me.Padding)
        Dim myH As IntPtr = Me.Handle, g As Graphics
        g = Graphics.FromHwnd(myH)
        If (g Is Nothing) Then
            Throw New System.ArgumentNullException("g")
        End If
        If (Not (IsNothing(Me.BackgroundImage)) And Me.Enabled = False) Then
            'Paint Backgroundimage
            DrawBackgroundImage(g, myRect, Me.BackgroundImage)
            g.Dispose()
        ElseIf (Not (IsNothing(Me.BackgroundImage)) And Me.IsMouseOn) Then
            g.Dispose()
        Else
            MyBase.OnPaintBackground(e)
            g.Dispose()
        End If
        'Paint Area
        gPath = New System.Drawing.Drawing2D.GraphicsPath()
        gpEllipse1 = New System.Drawing.Drawing2D.GraphicsPath()
        gpEllipse2 = New System.Drawing.Drawing2D.GraphicsPath()
        If IsNothing(Me.BackgroundImage) Then
            Select Case Me._ButtonStyle
                Case ButtonStyles.Ellipse
                    ' The ellipse is shrunk by BorderSize on each side, so BorderSize 5 on a
                    ' 100x40 padded rect gives a 90x30 ellipse at offset 5. The same shrunk rect
                    ' is reused for the border arcs below.
                    myRect.Inflate(-BorderSize, -BorderSize)
                    gPath.AddEllipse(myRect)
                Case ButtonStyles.Rectangle
                    gPath.AddRectangle(myRect)
            End Select
        End If
        ' DrawArea disposes gPath itself.
        DrawArea(gPath, myRect)
        Select Case Me._ButtonStyle
            Case ButtonStyles.Ellipse
                If (Me.BorderStyle = ButtonBorderStyle.Solid) Then
                    ' GDI+ measures angles clockwise from the positive x axis. The first path
                    ' therefore runs from 315 to 135 degrees (the lower-right half) and the second
                    ' from 135 to 315 (the upper-left half). DrawBorder strokes the first dark and
                    ' the second light.
                    gpEllipse1.AddArc(myRect, 315.0F, 45.0F)
                    gpEllipse1.AddArc(myRect, 0.0F, 135.0F)
                    gpEllipse2.AddArc(myRect, 135.0F, 180.0F)
                    DrawBorder(gpEllipse1, gpEllipse2, myRect)
                End If
            Case ButtonStyles.Rectangle
                ' Draw3DBorder computes its own padded client rect, so a rectangle border does not
                ' use myRect.
                If (Me.BorderStyle <> ButtonBorderStyle.None) Then Draw3DBorder()
        End Select
        gPath.Dispose()
        gpEllipse1.Dispose()
        gpEllipse2.Dispose()
    End Sub

#End Region

#Region "Public Properties"

    <Category("Appearance"), Description("The border color used to paint the control."), DefaultValue(GetType(Color), "WindowFrame")> Overloads Property BorderColor() As Color
        Get
            Return Me._BorderColor
        End Get
        Set(ByVal value As Color)
            Me._BorderColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Values above 10 are clamped to 10, and there is no lower bound. BorderSize 5 gives widths of
    ''' 5 normal, Int(2.5) = 2 selected and Max(1, Int(1)) = 1 raised; 12 is clamped to 10 and gives
    ''' 10, 5 and 2.
    ''' </summary>
    <Category("Appearance"), Description("The dimension of the border."), DefaultValue(4)> Property BorderSize() As Single
        Get
            Return Me._BorderSize
        End Get
        Set(ByVal value As Single)
            If value <= 10.0F Then
                Me._BorderSize = value
            Else
                Me._BorderSize = 10.0F
            End If
            Me.NotSelectedBorderSize = BorderSize
            Me.SelectedBorderSize = Int((Me._BorderSize / 2))
            Me.RaisedBorderSize = Math.Max(1.0F, Int((Me._BorderSize / 5)))
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The setter invalidates only in design mode, so at run time a new style appears at the next
    ''' repaint triggered elsewhere.
    ''' </summary>
    <Category("Appearance"), Description("The style of the border."), DefaultValue(5)> Overridable Shadows Property BorderStyle() As ButtonBorderStyle
        Get
            Return Me._BorderStyle
        End Get
        Set(ByVal value As ButtonBorderStyle)
            Me._BorderStyle = value
            If Me.DesignMode Then Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Setting the button color also sets BorderColor to the same value, so assign BorderColor
    ''' afterwards to get a different edge color.
    ''' </summary>
    <Category("Appearance"), Description("The solid color used to paint the control."), DefaultValue(GetType(Color), "WindowFrame")> Property ButtonColor() As Color
        Get
            Return Me._ButtonColor
        End Get
        Set(ByVal value As Color)
            Me._ButtonColor = value
            Me.BorderColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Any non-rectangular style forces a Solid border, because OnPaintBackground draws the ellipse
    ''' outline only for Solid.
    ''' </summary>
    <Category("Appearance"), Description("The style (shape) of the button."), DefaultValue(1)> Property ButtonStyle() As ButtonStyles
        Get
            Return Me._ButtonStyle
        End Get
        Set(ByVal value As ButtonStyles)
            Me._ButtonStyle = value
            If value <> ButtonStyles.Rectangle Then BorderStyle = ButtonBorderStyle.Solid
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description("The fill style of the button area."), DefaultValue(0)> Property FillStyle() As FillTypes
        Get
            Return Me._FillStyle
        End Get
        Set(ByVal value As FillTypes)
            Me._FillStyle = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description("The color used when mouse is over the control."), DefaultValue(GetType(Color), "WindowFrame")> Property HoverBackColor() As Color
        Get
            Return Me._HoverBackColor
        End Get
        Set(ByVal value As Color)
            Me._HoverBackColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' When true, each click toggles IsSelected in OnClick.
    ''' </summary>
    <Category("Layout"), Description("Definisce se il controllo è selezionabile"), DefaultValue(False)> Property IsCheckable() As Boolean
        Get
            Return Me._IsCheckable
        End Get
        Set(ByVal value As Boolean)
            Me._IsCheckable = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Enables the HoverBackColor substitution in the fill and border helpers; the caption color
    ''' does not change on hover.
    ''' </summary>
    <Category("Layout"), Description("Definisce se il controllo deve reagire o no al passaggio del mouse"), DefaultValue(False)> Property IsMouseActive() As Boolean
        Get
            Return Me._IsMouseActive
        End Get
        Set(ByVal value As Boolean)
            Me._IsMouseActive = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' True only during the 250 ms pause after a click, when borders are drawn with
    ''' RaisedBorderSize.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Private Property IsRaised() As Boolean
        Get
            Return Me._IsRaised
        End Get
        Set(ByVal value As Boolean)
            Me._IsRaised = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' A selected button draws its border with SelectedBorderSize, half the normal width rounded
    ''' down. The raised state takes precedence over it.
    ''' </summary>
    <Category("Layout"), Description("Imposta lo stato 'premuto' del pulsante"), DefaultValue(False)> Property IsSelected() As Boolean
        Get
            Return Me._IsSelected
        End Get
        Set(ByVal value As Boolean)
            Me._IsSelected = value
            Invalidate()
        End Set
    End Property

#End Region

#Region "Public Enumerations"
    Enum DisabledModes
        None
        ButtoncolorOnly
        ForecolorOnly
        Full
    End Enum


#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Chooses what grays out when the control is disabled: None grays nothing, ButtoncolorOnly the
    ''' fill and border, ForecolorOnly the caption, and Full all three.
    ''' </summary>
    Property DisabledMode As DisabledModes
#End Region

#Region "Private Events"
    Private Event OnRaisedTimerEnabled()

#End Region
#Region "Implements System.Windows.Forms.IButtonControl"
    Property DialogResult As DialogResult Implements IButtonControl.DialogResult
        Get
            Return Me._DialogResult
        End Get
        Set(ByVal Value As DialogResult)
            ' Values outside the DialogResult enumeration are ignored, and the previous value is
            ' kept.
            If System.Enum.IsDefined(GetType(DialogResult), Value) Then
                Me._DialogResult = Value
            End If
        End Set
    End Property
    Private _DialogResult As DialogResult
    ReadOnly Property IsDefault As Boolean
        Get
            Return Me._IsDefault
        End Get
    End Property
    Private _IsDefault As Boolean
    ''' <summary>
    ''' Stores the flag the form passes when this button becomes or stops being its default, then
    ''' repaints.
    ''' </summary>
    Sub NotifyDefault(ByVal value As Boolean) Implements IButtonControl.NotifyDefault
        If Me._IsDefault <> value Then Me._IsDefault = value
        Invalidate()
    End Sub
    Sub PerformClick() Implements IButtonControl.PerformClick
        ' Does nothing when CanSelect is false, for example when the control is disabled or
        ' hidden. It bypasses OnClick, so the raised and selected states stay unchanged.
        If Me.CanSelect Then Me.PerformClickButtonArea(Me, New MouseEventArgs(MouseButtons.Left, 1, Me.ButtonArea.X, Me.ButtonArea.Y, 0))
    End Sub
    'Helper method, invoke the others
    Private Sub PerformClickButtonArea(ByVal Sender As Object, ByVal e As MouseEventArgs)
        ' A DialogResult other than None is copied to the hosting form, which closes a modal
        ' dialog. FindForm must return a form for this line to succeed.
        If Me._DialogResult <> DialogResult.None Then
            Me.FindForm.DialogResult = _DialogResult
        End If
        RaiseEvent ClickButtonArea(Sender, e)
    End Sub
#End Region

#Region "Protected Methods"


    Private Sub SetDefaultControlStyles()
        ' Mono double-buffers on this style alone and its buffer covers what is drawn through
        ' Graphics.FromHwnd, so the style is left off there.
        SetStyle(ControlStyles.DoubleBuffer, Type.GetType("Mono.Runtime") Is Nothing)
        ' With AllPaintingInWmPaint off, background erase messages call OnPaintBackground
        ' separately from OnPaint. ResizeRedraw repaints on every resize, and
        ' SupportsTransparentBackColor allows a BackColor with alpha.
        SetStyle(ControlStyles.AllPaintingInWmPaint, False)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

#End Region

#Region "My Methods"

    ''' <summary>
    ''' Aggiorna il rettangolo secondo il padding definito
    ''' </summary>
    ''' <param name="BaseRect">Rettangolo di riferimento</param>
    ''' <param name="Pad">Padding da applicare</param>
    ''' <returns>Il rettangolo con padding adjustement</returns>
    Private Shared Function AdjustRect(ByVal BaseRect As Rectangle, ByVal Pad As Padding) As Rectangle
        ' A zero width or height becomes 1 before padding is removed. A 100x40 client rect with
        ' padding 5 on every side gives a 90x30 rect at (5, 5); padding larger than the size gives
        ' negative dimensions.
        If BaseRect.Width = 0 Then BaseRect.Width += 1
        If BaseRect.Height = 0 Then BaseRect.Height += 1
        BaseRect.Width -= Pad.Horizontal
        BaseRect.Height -= Pad.Vertical
        BaseRect.Offset(Pad.Left, Pad.Top)
        Return BaseRect
    End Function

    ''' <summary>
    ''' Aggiorna il rettangolo secondo il padding definito
    ''' </summary>
    ''' <param name="BaseRect">Rettangolo di riferimento</param>
    ''' <param name="Pad">Padding da applicare</param>
    ''' <returns>Il rettangolo con padding adjustement</returns>
    Private Shared Function AdjustRectF(ByVal BaseRect As RectangleF, ByVal Pad As Padding) As RectangleF
        ' Same steps as AdjustRect, for floating-point rectangles.
        If BaseRect.Width = 0.0F Then BaseRect.Width += 1.0F
        If BaseRect.Height = 0.0F Then BaseRect.Height += 1.0F
        BaseRect.Width -= Pad.Horizontal
        BaseRect.Height -= Pad.Vertical
        BaseRect.Offset(Pad.Left, Pad.Top)
        Return BaseRect
    End Function

    ''' <summary>
    ''' Returns where the image is placed inside bounds for the given layout. With Tile, or with no
    ''' image, bounds is returned unchanged.
    ''' </summary>
    Friend Shared Function CalculateBackgroundImageRectangle(ByVal bounds As Rectangle, ByVal backgroundImage As Image, ByVal imageLayout As ImageLayout) As Rectangle
        Dim result As Rectangle = bounds
        If (backgroundImage IsNot Nothing) Then
            Dim imageSize As Size
            Select Case imageLayout
                Case ImageLayout.None
                    ' None keeps the bounds' location and the image's own size, so a larger image
                    ' extends past bounds.
                    result.Size = backgroundImage.Size
                Case ImageLayout.Center
                    result.Size = backgroundImage.Size
                    Dim boundsSize As Size = bounds.Size
                    If (boundsSize.Width > result.Width) Then
                        ' Center offsets are measured from 0 rather than from bounds.X or
                        ' bounds.Y. On an axis where the image is larger than bounds, the position
                        ' is left as it was.
                        result.X = (CInt((((boundsSize.Width - result.Width) / 2))))
                    End If
                    If (boundsSize.Height > result.Height) Then
                        result.Y = (CInt((((boundsSize.Height - result.Height) / 2))))
                    End If
                    Exit Select
                Case ImageLayout.Stretch
                    result.Size = bounds.Size
                    Exit Select
                Case ImageLayout.Zoom
                    imageSize = backgroundImage.Size
                    Dim scalex As Single = (CSng(bounds.Width) / CSng(imageSize.Width))
                    Dim scaley As Single = (CSng(bounds.Height) / CSng(imageSize.Height))
                    ' The smaller scale wins so the whole image fits. Bounds 200x100 with a 50x50
                    ' image give scalex 4 and scaley 2, so the height is 100. The width is
                    ' CInt(100.5) = 100, because CInt rounds halves to even, and X becomes (200 -
                    ' 100) / 2 = 50.
                    If (scalex >= scaley) Then
                        result.Height = bounds.Height
                        result.Width = (CInt(((imageSize.Width * scaley + 0.5))))
                        If (bounds.X >= 0) Then
                            result.X = (CInt((((bounds.Width - result.Width) / 2))))
                        End If
                    Else
                        result.Width = bounds.Width
                        result.Height = (CInt(((imageSize.Height * scalex + 0.5))))
                        If (bounds.Y >= 0) Then
                            result.Y = (CInt((((bounds.Height - result.Height) / 2))))
                        End If
                    End If
                    Exit Select
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Sets Enabled and repaints so the DisabledMode colors take effect.
    ''' </summary>
    Sub Disable()
        Me.Enabled = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' Computes its own padded rect and Graphics rather than taking them from OnPaintBackground.
    ''' The top and left edges get the lightened color and the bottom and right edges the darkened
    ''' one.
    ''' </summary>
    Protected Sub Draw3DBorder()
        Dim myRect As Rectangle, myH As IntPtr, myG As Graphics, myPEA As PaintEventArgs, colLight As Color, colDark As Color, colBorder As Color

        myRect = Me.ClientRectangle

        myRect = i68ActiveButton.AdjustRect(myRect, Me.Padding)

        myH = Me.Handle
        myG = Graphics.FromHwnd(myH)
        myPEA = New PaintEventArgs(myG, myRect)

        With Me
            colBorder = .BorderColor
            If .Enabled Then
                If .IsMouseActive = True Then
                    If .IsMouseOn Then
                        colBorder = .HoverBackColor
                    End If
                End If
            Else
                ' When disabled under ButtoncolorOnly or Full, the edge is derived from gray;
                ' hover has no effect while disabled.
                If (Me.DisabledMode = DisabledModes.ButtoncolorOnly) Or (Me.DisabledMode = DisabledModes.Full) Then colBorder = Color.Gray
            End If

            ' Both shades come from one base color, so a single BorderColor yields the light and
            ' dark pair.
            colLight = ControlPaint.Light(colBorder, 0.35F)
            colDark = ControlPaint.Dark(colBorder, 0.1F)
            ' The width follows the raised state first, then the selected state.
            If .IsRaised = False Then
                If .IsSelected = False Then
                    ControlPaint.DrawBorder(myPEA.Graphics, myPEA.ClipRectangle, colLight, NotSelectedBorderSize, ._BorderStyle, colLight, NotSelectedBorderSize, ._BorderStyle, colDark, NotSelectedBorderSize, ._BorderStyle, colDark, NotSelectedBorderSize, ._BorderStyle)
                Else
                    ControlPaint.DrawBorder(myPEA.Graphics, myPEA.ClipRectangle, colLight, SelectedBorderSize, ._BorderStyle, colLight, SelectedBorderSize, ._BorderStyle, colDark, SelectedBorderSize, ._BorderStyle, colDark, SelectedBorderSize, ._BorderStyle)
                End If
            Else
                ControlPaint.DrawBorder(myPEA.Graphics, myPEA.ClipRectangle, colLight, RaisedBorderSize, ._BorderStyle, colLight, RaisedBorderSize, ._BorderStyle, colDark, RaisedBorderSize, ._BorderStyle, colDark, RaisedBorderSize, ._BorderStyle)
            End If
        End With
        myG.Dispose()
        myPEA.Dispose()
    End Sub

    ''' <summary>
    ''' With the Solid fill style, fills gpA with ButtonColor, replaced by HoverBackColor while
    ''' hovered and by gray when disabled under ButtoncolorOnly or Full. gpA is disposed here, so
    ''' callers must not reuse the path.
    ''' </summary>
    Protected Sub DrawArea(ByVal gpA As GraphicsPath, ByVal myRect As Rectangle)
        Dim myH As IntPtr = Me.Handle, myG As Graphics = Graphics.FromHwnd(myH), myPEA As New PaintEventArgs(myG, myRect), colBrush As Color = Me.ButtonColor

        ' Anti-aliasing smooths the curved edge of the ellipse.
        myPEA.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Me.Enabled = True Then
            If Me.IsMouseActive = True Then
                If Me.IsMouseOn Then colBrush = Me.HoverBackColor
            End If
        Else
            If (Me.DisabledMode = DisabledModes.ButtoncolorOnly) Or (Me.DisabledMode = DisabledModes.Full) Then colBrush = Color.Gray
        End If

        Select Case Me.FillStyle
            Case FillTypes.Solid
                Using br As New SolidBrush(colBrush)
                    myPEA.Graphics.FillPath(br, gpA)
                End Using
            Case FillTypes.GradientLinear
            Case FillTypes.GradientPath
        End Select

        myPEA.Dispose()
        myG.Dispose()
        gpA.Dispose()

    End Sub

    ''' <summary>
    ''' Fills myRect with BackColor and then draws the image by layout. The layout rect is computed
    ''' from the whole ClientRectangle, not from myRect.
    ''' </summary>
    Protected Sub DrawBackgroundImage(ByVal g As Graphics, ByVal myRect As Rectangle, ByVal BackgroundImage As Image)

        If BackgroundImageLayout <> ImageLayout.Tile Then
            Dim layoutRectangle As Rectangle = CalculateBackgroundImageRectangle(ClientRectangle, BackgroundImage, BackgroundImageLayout)

            ' Right-to-left with layout None moves the image to the right edge: a 40-wide image in
            ' a 100-wide rect shifts by 60.
            If (RightToLeft = RightToLeft.Yes) AndAlso (BackgroundImageLayout = ImageLayout.None) Then
                layoutRectangle.X += (myRect.Width - layoutRectangle.Width)
            End If

            Using b As SolidBrush = New SolidBrush(BackColor)
                g.FillRectangle(b, myRect)
            End Using

            ' When the image spills outside myRect, each branch draws only the overlapping part
            ' and returns before the Dispose at the end.
            If (Not myRect.Contains(layoutRectangle)) Then
                If BackgroundImageLayout = ImageLayout.Stretch OrElse BackgroundImageLayout = ImageLayout.Zoom Then
                    ' Stretch and Zoom draw the whole image scaled into the clipped rectangle.
                    layoutRectangle.Intersect(myRect)
                    g.DrawImage(BackgroundImage, layoutRectangle)
                    Return

                ElseIf BackgroundImageLayout = ImageLayout.None Then
                    ' None shifts the layout by the rect's origin, then draws the image's top-left
                    ' portion unscaled, at the size of the overlap.
                    layoutRectangle.Offset(myRect.Location)
                    Dim r As Rectangle = layoutRectangle
                    r.Intersect(myRect)
                    Dim r2 As Rectangle = New Rectangle(Point.Empty, r.Size)
                    g.DrawImage(BackgroundImage, r, r2.X, r2.Y, r2.Width, r2.Height, GraphicsUnit.Pixel)
                    Return
                Else
                    'Center, Normal

                    Dim wrapRectangle As Rectangle = layoutRectangle
                    ' The source offset is how far the overlap starts inside the layout rect.
                    ' Layout (-10, -5, 120x50) against myRect (0, 0, 100x40) overlaps at (0, 0,
                    ' 100x40) and reads the image from (10, 5).
                    wrapRectangle.Intersect(myRect)

                    ' the wrapping is not affected by scale or mirroring
                    ' get a rectangle that has the image unscaled and unmirrored in the wrap rectangles space
                    Dim translatedWrapPoint As Point = New Point(wrapRectangle.X - layoutRectangle.X, wrapRectangle.Y - layoutRectangle.Y)
                    Dim r2 As Rectangle = New Rectangle(translatedWrapPoint, wrapRectangle.Size)
                    g.DrawImage(BackgroundImage, wrapRectangle, r2.X, r2.Y, r2.Width, r2.Height, GraphicsUnit.Pixel)
                    Return
                End If
            Else
                ' When the layout fits, the whole image is drawn into it. TileFlipXY mirrors the
                ' image at its edges, so scaled drawing samples mirrored pixels at the border.
                Dim imageAttr As ImageAttributes = New ImageAttributes()
                imageAttr.SetWrapMode(WrapMode.TileFlipXY)
                g.DrawImage(BackgroundImage, layoutRectangle, 0, 0, BackgroundImage.Width, BackgroundImage.Height, GraphicsUnit.Pixel, imageAttr)
                imageAttr.Dispose()
            End If
        Else
            ' Tile fills myRect with the image repeated from the Graphics origin.
            Using texture As TextureBrush = New TextureBrush(BackgroundImage, WrapMode.Tile)
                g.FillRectangle(texture, myRect)
            End Using
        End If

        ' Disposes the Graphics the caller passed in, but only on the contained and tile paths.
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Strokes gpB1 with the darkened color and gpB2 with the lightened one, using the same hover
    ''' and disabled color rules as DrawArea. Both paths are disposed here.
    ''' </summary>
    Protected Sub DrawBorder(ByVal gpB1 As GraphicsPath, ByVal gpB2 As GraphicsPath, ByVal myRect As Rectangle)
        Dim myH As IntPtr = Me.Handle, myG As Graphics = Graphics.FromHwnd(myH), myPEA As New PaintEventArgs(myG, myRect), colBorder As Color, colLight As Color

        myPEA.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        colBorder = Me.BorderColor

        If Me.Enabled = True Then
            If Me.IsMouseActive = True Then
                If Me.IsMouseOn Then
                    colBorder = Me.HoverBackColor
                End If
            End If
        Else
            If (Me.DisabledMode = DisabledModes.ButtoncolorOnly) Or (Me.DisabledMode = DisabledModes.Full) Then colBorder = Color.Gray
        End If

        colLight = ControlPaint.Light(colBorder, 0.35)
        colBorder = ControlPaint.Dark(colBorder, 0.1)
        Dim pen1 As Pen, pen2 As Pen

        ' As in Draw3DBorder, the raised state picks the width before the selected state.
        If Me.IsRaised = False Then
            If Me.IsSelected = False Then
                pen1 = New Pen(colLight, NotSelectedBorderSize)
                pen2 = New Pen(colBorder, NotSelectedBorderSize)
            Else
                pen1 = New Pen(colLight, SelectedBorderSize)
                pen2 = New Pen(colBorder, SelectedBorderSize)
            End If

        Else
            pen1 = New Pen(colLight, RaisedBorderSize)
            pen2 = New Pen(colBorder, RaisedBorderSize)
        End If

        pen1.Alignment = Drawing2D.PenAlignment.Inset
        pen2.Alignment = Drawing2D.PenAlignment.Inset
        myPEA.Graphics.DrawPath(pen2, gpB1)
        myPEA.Graphics.DrawPath(pen1, gpB2)
        pen1.Dispose()
        pen2.Dispose()
        myPEA.Dispose()
        myG.Dispose()
        gpB1.Dispose()
        gpB2.Dispose()
    End Sub

    ''' <summary>
    ''' Centers the caption in the full control size, ignoring Padding. A width of 100 and a
    ''' measured text width of 40.5 give CLng(59.5) = 60, then 60 \ 2 = 30.
    ''' </summary>
    Protected Sub DrawString()
        Dim myTextColor As Color = Me.ForeColor

        If Me.Enabled = False Then
            ' When disabled under ForecolorOnly or Full, the text is drawn in a pale gray.
            If (Me.DisabledMode = DisabledModes.ForecolorOnly) Or (Me.DisabledMode = DisabledModes.Full) Then myTextColor = ControlPaint.Light(Color.Gray, 0.8)
        End If

        Dim myWidth As Integer, myHeight As Integer
        Dim myH As IntPtr = Me.Handle, myG As Graphics = Graphics.FromHwnd(myH)
        Dim myMesSize As SizeF = myG.MeasureString(Me.Text, Me.Font)

        myWidth = CLng(Me.Width - myMesSize.Width) \ 2
        myHeight = CLng(Me.Height - myMesSize.Height) \ 2

        Dim myBrush As New SolidBrush(myTextColor)
        myG.DrawString(Me.Text, Me.Font, myBrush, myWidth, myHeight)
        myBrush.Dispose()

        myG.Dispose()
    End Sub
    ''' <summary>
    ''' Sets Enabled and repaints so the normal colors return.
    ''' </summary>
    Sub Enable()
        Me.Enabled = True
        Invalidate()
    End Sub


#End Region

End Class
