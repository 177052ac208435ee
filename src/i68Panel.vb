' A WinForms panel that paints its own beveled, solid, dashed or dotted border, switches to a
' hover color when the mouse enters or it gains focus, and can fade its background image by a
' percentage opacity. The border shades are held in SolidColor, LightColor and DarkColor. The
' BorderColor and BackColor setters and the enter and leave handlers recompute them, and
' DrawBorder reads them from OnPaintBackground. The enter handlers and the Enter key store an
' animation in StoredAnimation and enable a 20 ms timer. Its ticks call MakeAnimation to push the
' control 2 pixels three times and then back three times. The constructor must create the timer
' before CustomizeLayout, which sets the timer's interval.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Shows the standard Panel icon in the designer toolbox; the class extends Panel, so it still
''' hosts child controls.
''' </summary>
<ToolboxBitmap(GetType(Panel))>
Public Class i68Panel
    Inherits Panel
    'Enumerations
    Public Enum BorderStyles
        ''' <summary>
        ''' Selects how DrawBorder paints the edge: None skips drawing, Solid, the System values,
        ''' Dotted and Dashed map to ControlPaint's ButtonBorderStyle in SolidColor, and the Simple
        ''' values draw solid lines in LightColor and DarkColor on opposite sides.
        ''' </summary>
        None = 0
        Solid
        SystemInset
        SystemOutset
        Dotted
        Dashed
        SimpleInset
        SimpleOutset
    End Enum
    ''' <summary>
    ''' Motion applied by MakeAnimation for one cycle: Deflate moves the named edges inward, Inflate
    ''' moves them outward and Move shifts the whole control; in Deflate and Inflate the edges not
    ''' named stay put, while the "all" values move all four.
    ''' </summary>
    Public Enum Animations
        None
        DeflateLeft
        DeflateRight
        DeflateTop
        DeflateBottom
        DeflateTopLeft
        DeflateTopRight
        DeflateBottomLeft
        DeflateBottomRight
        Deflateall
        InflateLeft
        InflateRight
        InflateTop
        InflateBottom
        InflateTopLeft
        InflateTopRight
        InflateBottomLeft
        InflateBottomRight
        Inflateall
        MoveLeft
        MoveRight
        MoveTop
        MoveBottom
        MoveTopLeft
        MoveTopRight
        MoveBottomLeft
        MoveBottomRight
    End Enum
    'Objects
    Protected Friend WithEvents animationTimer As System.Windows.Forms.Timer
    'Backing Fields
    Private _AnimationClick As Animations
    Private _AnimationFocus As Animations
    Private _BorderColor As Color
    Private _BorderSize As Single
    Private _BorderStyle As ButtonBorderStyle
    ''' <summary>
    ''' Color used by OnEnter and OnMouseEnter; it also decides which BackColor assignments are
    ''' remembered in StoredBackcolor.
    ''' </summary>
    Private _HoverBackColor As Color = SystemColors.WindowFrame
    Private _Image As Image
    Private _IsFocusActive As Boolean
    Private _IsMouseActive As Boolean
    ''' <summary>
    ''' Percentage where 100 means the image is drawn unfaded; SetImageOpacity divides it by 100 to
    ''' get the alpha scale.
    ''' </summary>
    Private _Opacity As Single = 100
    'Protected fields
    Protected Friend SolidColor, LightColor, DarkColor As Color
    ''' <summary>
    ''' Step counter for the timer: it advances by 2 from 0, so ticks at 0, 2 and 4 move outward,
    ''' ticks at 6, 8 and 10 move back, and 12 ends the cycle.
    ''' </summary>
    Protected Friend animationCounter As Integer
    ''' <summary>
    ''' The resting BackColor that OnLeave and OnMouseLeave restore after the hover color was
    ''' applied.
    ''' </summary>
    Protected Friend StoredBackcolor As Color
    ''' <summary>
    ''' The animation the timer is playing, set by the enter handlers or the Enter key.
    ''' </summary>
    Protected Friend StoredAnimation As Animations
    ''' <summary>
    ''' IsMouseOn tracks whether the pointer is over the control.
    ''' </summary>
    Protected Friend IsMouseOn, IsAnimationAllowed As Boolean
    'Private Methods
    Private Sub SetDefaultControlStyles()
        ' UserPaint, AllPaintingInWmPaint and double buffering draw background and border together
        ' off screen; ResizeRedraw repaints the border on resize, and Selectable lets the panel
        ' take focus so OnEnter, OnLeave and OnPreviewKeyDown reach it.
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.Selectable, True)
    End Sub
    Public Overridable Sub CustomizeLayout()
        Me.SuspendLayout()
        ' BackColor is set while BorderStyle is still at its zero value, None, so the setter
        ' leaves BorderColor alone here.
        BackColor = SystemColors.Control
        StoredBackcolor = BackColor
        ' These shades come from BorderColor as it stands now; the BorderStyle assignment below
        ' copies BackColor into BorderColor, which recomputes all three.
        SolidColor = BorderColor
        LightColor = ControlPaint.Light(BorderColor, 0.4)
        DarkColor = ControlPaint.Dark(BorderColor, 0.1)
        If Not IsNothing(BackImage) Then
            BackgroundImage = BackImage
        End If
        BorderStyle = BorderStyles.SimpleOutset
        BorderSize = 2
        TabStop = True
        ' Turning IsMouseActive on copies BackColor into BorderColor once more, so hover reaction
        ' is on by default.
        IsMouseActive = True
        ' Each tick moves the control 2 pixels, so a full cycle takes 7 ticks (six moves and one
        ' stop), about 140 ms.
        animationTimer.Interval = 20
        animationCounter = 0
        If DesignMode Then
            Invalidate()
        End If
        ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Paints the border inside ClientRectangle with ControlPaint.DrawBorder, whose color, width
    ''' and style arguments go left, top, right, bottom.
    ''' </summary>
    Protected Sub DrawBorder(ByVal g As Graphics)
        Dim rect As Rectangle = ClientRectangle
        ' A collapsed client area is widened to 1 pixel so ControlPaint receives a non-empty
        ' rectangle.
        If ClientRectangle.Width = 0 Then
            rect.Width += 1
        End If
        If ClientRectangle.Height = 0 Then
            rect.Height += 1
        End If
        ' The border is drawn with the Graphics passed to OnPaintBackground, so a double-buffered
        ' paint keeps it.
        Dim paintEvent As PaintEventArgs = New PaintEventArgs(g, rect)
        Select Case BorderStyle
            Case BorderStyles.None
            Case BorderStyles.Solid
                ' BorderSize is a Single converted with CInt, which rounds half to even, so 2.5
                ' gives a 2-pixel border and 3.5 a 4-pixel one.
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                 SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                 SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                 SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid)
            Case BorderStyles.SystemInset
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset)
            Case BorderStyles.SystemOutset
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset,
                        SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset)
            Case BorderStyles.Dashed
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed,
                       SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed,
                       SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed,
                       SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed)
            Case BorderStyles.Dotted
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted,
                      SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted,
                      SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted,
                      SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted)
            ' Dark on the left and top with light on the right and bottom gives a sunken look;
            ' SimpleOutset swaps them for a raised one.
            Case BorderStyles.SimpleInset
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle,
                      DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                      DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                      LightColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                      LightColor, CInt(BorderSize), ButtonBorderStyle.Solid)
            Case BorderStyles.SimpleOutset
                ControlPaint.DrawBorder(paintEvent.Graphics, paintEvent.ClipRectangle,
                     LightColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                     LightColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                     DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid,
                     DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid)
        End Select
        paintEvent.Dispose()
    End Sub
    ''' <summary>
    ''' Applies one step of StoredAnimation of n pixels; the timer calls it with 2 and then -2, so
    ''' each case undoes itself. Example: DeflateLeft at X=10, width 100 gives X 12, width 98,
    ''' keeping the right edge at 110; three steps reach X 16, width 94, and three -2 steps restore
    ''' 10 and 100.
    ''' </summary>
    Private Sub MakeAnimation(ByVal n As Integer)
        Select Case StoredAnimation
            Case Animations.DeflateBottom
                Size += New Size(0, -n)
            Case Animations.DeflateLeft
                Size += New Size(-n, 0)
                Location = New Point(Location.X + n, Location.Y)
            Case Animations.DeflateRight
                Size += New Size(-n, 0)
            Case Animations.DeflateTop
                Size += New Size(0, -n)
                Location = New Point(Location.X, Location.Y + n)
            Case Animations.DeflateTopLeft
                Size += New Size(-n, -n)
                Location = New Point(Location.X + n, Location.Y + n)
            Case Animations.DeflateTopRight
                Size += New Size(-n, -n)
                Location = New Point(Location.X, Location.Y + n)
            Case Animations.DeflateBottomLeft
                Size += New Size(-n, -n)
                Location = New Point(Location.X + n, Location.Y)
            Case Animations.DeflateBottomRight
                Size += New Size(-n, -n)
            Case Animations.Deflateall
                ' Both dimensions shrink by 2n while Location moves by n, so the center stays
                ' fixed; 100x60 at (10,10) with n=2 becomes 96x56 at (12,12).
                Size += New Size(-n * 2, -n * 2)
                Location = New Point(Location.X + n, Location.Y + n)
            Case Animations.InflateLeft
                Size += New Size(n, 0)
                Location = New Point(Location.X - n, Location.Y)
            Case Animations.InflateRight
                Size += New Size(n, 0)
            Case Animations.InflateTop
                Size += New Size(0, n)
                Location = New Point(Location.X, Location.Y - n)
            Case Animations.InflateBottom
                Size += New Size(0, n)
            Case Animations.InflateTopLeft
                Size += New Size(n, n)
                Location = New Point(Location.X - n, Location.Y - n)
            Case Animations.InflateTopRight
                Size += New Size(n, n)
                Location = New Point(Location.X, Location.Y - n)
            Case Animations.InflateBottomLeft
                Size += New Size(n, n)
                Location = New Point(Location.X - n, Location.Y)
            Case Animations.InflateBottomRight
                Size += New Size(n, n)
            Case Animations.Inflateall
                Size += New Size(n * 2, n * 2)
                Location = New Point(Location.X - n, Location.Y - n)
            ' Move cases change Location only and leave Size untouched.
            Case Animations.MoveBottomLeft
                Location = New Point(Location.X - n, Location.Y + n)
            Case Animations.MoveBottomRight
                Location = New Point(Location.X + n, Location.Y + n)
            Case Animations.MoveTopLeft
                Location = New Point(Location.X - n, Location.Y - n)
            Case Animations.MoveTopRight
                Location = New Point(Location.X + n, Location.Y - n)
            Case Animations.MoveLeft
                Location = New Point(Location.X - n, Location.Y)
            Case Animations.MoveRight
                Location = New Point(Location.X + n, Location.Y)
            Case Animations.MoveTop
                Location = New Point(Location.X, Location.Y - n)
            Case Animations.MoveBottom
                Location = New Point(Location.X, Location.Y + n)
        End Select
    End Sub
    'Public functions
    Public Function SetImageOpacity(ByVal newopacity) As Drawing.Image
        ' newopacity is untyped, so the division is late-bound; an exception or a missing
        ' BackImage yields Nothing, which callers assign straight to BackgroundImage.
        Try
            If Not IsNothing(BackImage) Then
                Dim newpic As New Drawing.Bitmap(BackImage.Width, BackImage.Height)
                Using g As Drawing.Graphics = Drawing.Graphics.FromImage(newpic)
                    Dim mcxMatrixPic As New Drawing.Imaging.ColorMatrix()
                    mcxMatrixPic.Matrix33 = CType(newopacity / 100, Single)
                    Dim iaAttributesPic As New Drawing.Imaging.ImageAttributes()
                    iaAttributesPic.SetColorMatrix(mcxMatrixPic, Drawing.Imaging.ColorMatrixFlag.[Default], Drawing.Imaging.ColorAdjustType.Bitmap)
                    g.DrawImage(BackImage, New Drawing.Rectangle(0, 0, newpic.Width, newpic.Height), 0, 0, BackImage.Width, BackImage.Height, Drawing.GraphicsUnit.Pixel, iaAttributesPic)
                End Using
                Return newpic
            Else
                Return Nothing 'Opacity not applicable
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    'Constructors
    Public Sub New()
        ' The timer must exist before CustomizeLayout sets its Interval; assigning the WithEvents
        ' field also hooks animationTimer_Tick.
        animationTimer = New System.Windows.Forms.Timer()
        ' Set before CustomizeLayout so the Enter-key animation is enabled by default.
        Me.IsClickEnabled = True
        SetDefaultControlStyles()
        CustomizeLayout()
    End Sub
    'Overridden events and procedures
    Protected Overrides Sub OnEnter(e As EventArgs)
        ' Switches to HoverBackColor and rebuilds the bevel shades with stronger factors (0.8
        ' light, 0.2 dark) than the 0.4 and 0.1 used at rest.
        If Enabled And IsFocusActive Then
            BackColor = HoverBackColor
            ' For the Simple and System styles the BackColor setter has already copied the hover
            ' color into BorderColor, so this holds; for the other styles it holds only when
            ' BorderColor already equals HoverBackColor.
            If BackColor = BorderColor Then SolidColor = HoverBackColor
            LightColor = ControlPaint.Light(HoverBackColor, 0.8)
            DarkColor = ControlPaint.Dark(HoverBackColor, 0.2)
            If AnimationFocus <> Animations.None Then
                StoredAnimation = AnimationFocus
                animationTimer.Enabled = True
                ' Here the image is brightened only when a focus animation is set, since this
                ' check sits inside that branch; Opacity + 25 lifts 50 to 75.
                If Not IsNothing(BackgroundImage) And Opacity < 100 Then
                    BackgroundImage = SetImageOpacity(Opacity + 25)
                End If
            End If
            Me.Invalidate()
        End If
        MyBase.OnEnter(e)
    End Sub
    ''' <summary>
    ''' Assigning StoredBackcolor through the BackColor setter also resets BorderColor for the
    ''' Simple and System styles, and the shades return to the rest factors.
    ''' </summary>
    Protected Overrides Sub OnLeave(e As EventArgs)
        If IsFocusActive Then
            BackColor = StoredBackcolor
            SolidColor = BorderColor
            LightColor = ControlPaint.Light(BackColor, 0.4)
            DarkColor = ControlPaint.Dark(BackColor, 0.1)
            If Not IsNothing(BackgroundImage) And Opacity < 100 Then
                ' Rebuilding from the unfaded BackImage at plain Opacity undoes the +25
                ' brightening.
                BackgroundImage = SetImageOpacity(Opacity)
            End If
            Invalidate()
        End If
        MyBase.OnLeave(e)
    End Sub
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        If Enabled And IsMouseActive Then
            BackColor = HoverBackColor
            If BackColor = BorderColor Then SolidColor = HoverBackColor
            LightColor = ControlPaint.Light(HoverBackColor, 0.8)
            DarkColor = ControlPaint.Dark(HoverBackColor, 0.2)
            'Animation ?
            If AnimationFocus <> Animations.None Then
                StoredAnimation = AnimationFocus
                animationTimer.Enabled = True
            End If
            'Image Opacity
            If Not IsNothing(BackgroundImage) And Opacity < 100 Then
                BackgroundImage = SetImageOpacity(Opacity + 25)
            End If
            Invalidate()
        End If
        ' Recorded even when IsMouseActive is off, so it follows the pointer regardless of hover
        ' styling.
        IsMouseOn = True
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        If IsMouseActive Then
            BackColor = StoredBackcolor
            SolidColor = BorderColor
            LightColor = ControlPaint.Light(BackColor, 0.4)
            DarkColor = ControlPaint.Dark(BackColor, 0.1)
            If Not IsNothing(BackgroundImage) And Opacity < 100 Then
                BackgroundImage = SetImageOpacity(Opacity)
            End If
            Invalidate()
        End If
        IsMouseOn = False
        MyBase.OnMouseLeave(e)
    End Sub
    ''' <summary>
    ''' The base paints BackColor and BackgroundImage first, so the border lands on top of them and
    ''' beneath any child controls.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        If BorderStyle <> BorderStyles.None Then
            DrawBorder(e.Graphics)
        End If
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As PreviewKeyDownEventArgs)
        ' Enter plays AnimationClick when IsClickEnabled is set; it only starts the timer and does
        ' not raise Click.
        If e.KeyCode = Keys.Enter Then
            If IsClickEnabled Then
                If AnimationClick <> Animations.None Then
                    StoredAnimation = AnimationClick
                    animationTimer.Enabled = True
                End If
            End If
        End If
        MyBase.OnPreviewKeyDown(e)
    End Sub
    'Events
    Private Sub animationTimer_Tick(sender As Object, e As EventArgs) Handles animationTimer.Tick
        ' Values 0, 2 and 4 run outward steps and 6, 8 and 10 run the inverse; 12, or any value in
        ' neither list such as 5, stops the timer and resets to 0. The counter is not reset when
        ' an animation starts, so a start during a running cycle continues from the current step
        ' with the new StoredAnimation.
        Select Case animationCounter
            Case 0, 1, 2, 3, 4
                MakeAnimation(2)
                animationCounter += 2
            Case 6, 7, 8, 9, 10
                MakeAnimation(-2)
                animationCounter += 2
            Case Else
                animationTimer.Enabled = False
                animationCounter = 0
        End Select
    End Sub
    'Public Properties
    <Category("Behavior"), Description("The animation performed when focus fired the control."),
    DefaultValue(GetType(Animations), "None")>
    Public Property AnimationFocus() As Animations
        Get
            Return _AnimationFocus
        End Get
        Set(value As Animations)
            ' Only the field changes; the value takes effect the next time a focus or mouse enter
            ' starts the timer.
            If _AnimationFocus <> value Then
                _AnimationFocus = value
            End If
        End Set
    End Property
    <Category("Behavior"), Description("The animation performed when focus fired the control."),
    DefaultValue(GetType(Animations), "None")>
    Public Property AnimationClick() As Animations
        Get
            Return _AnimationClick
        End Get
        Set(value As Animations)
            If _AnimationClick <> value Then
                _AnimationClick = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Besides setting the base color, it remembers non-hover colors as the rest color and, for the
    ''' inset and outset styles, makes the border follow the back color.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
            ' Skipping the hover color keeps the hover handlers from overwriting the rest color
            ' that the leave handlers restore; a BackColor deliberately set equal to
            ' HoverBackColor is therefore not remembered.
            If value <> HoverBackColor Then
                StoredBackcolor = value
            End If
            If BorderStyle = BorderStyles.SimpleInset Or
               BorderStyle = BorderStyles.SimpleOutset Or
               BorderStyle = BorderStyles.SystemInset Or
               BorderStyle = BorderStyles.SystemOutset Then
                BorderColor = value
                SolidColor = value
            End If
            ' Refresh repaints at once so the designer shows the new shades immediately.
            If DesignMode Then
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' _Image keeps the unfaded original and BackgroundImage gets the faded copy when Opacity
    ''' differs from 100, so SetImageOpacity starts from the source each time.
    ''' </summary>
    Public Property BackImage() As Image
        Get
            Return _Image
        End Get
        Set(value As Image)
            _Image = value
            If Opacity <> 100 Then
                value = SetImageOpacity(Opacity)
            End If
            BackgroundImage = value
            Me.Invalidate()
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(Color), "WindowFrame"), Description("The border color used to paint the control.")>
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            ' Every assignment recomputes the painted shades, so the hover handlers set their own
            ' shades after any step that triggers this setter.
            _BorderColor = value
            SolidColor = value
            LightColor = ControlPaint.Light(value, 0.4)
            DarkColor = ControlPaint.Dark(value, 0.1)
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(3), Description("The dimension of the border.")>
    Public Property BorderSize() As Single
        Get
            Return _BorderSize
        End Get
        Set(ByVal value As Single)
            _BorderSize = value
            If value <= 10 Then
                _BorderSize = value
            End If
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(BorderStyles.SimpleOutset), Description("The style of the border.")>
    Public Overridable Property BorderStyle() As BorderStyles
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            ' An inset or outset style copies BackColor into BorderColor, since those styles are
            ' shaded from the back color.
            _BorderStyle = value
            If value = BorderStyles.SimpleInset Or
               value = BorderStyles.SimpleOutset Or
               value = BorderStyles.SystemInset Or
               value = BorderStyles.SystemOutset Then
                BorderColor = BackColor
                SolidColor = BackColor
            End If
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(Color), "WindowFrame"), Description("The color used when mouse is over the control.")>
    Public Property HoverBackColor() As Color
        Get
            Return _HoverBackColor
        End Get
        Set(ByVal value As Color)
            ' Only stored; it is read on the next focus or mouse enter.
            _HoverBackColor = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Layout"), DefaultValue(False), Description("Definisce se il controllo deve reagire quando riceve il focus")>
    Public Property IsFocusActive() As Boolean
        Get
            Return _IsFocusActive
        End Get
        Set(ByVal value As Boolean)
            ' Turning the reaction on resets BorderColor to BackColor, which also recomputes the
            ' rest shades.
            If value = True Then
                BorderColor = BackColor
            End If
            _IsFocusActive = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Layout"), DefaultValue(True), Description("Definisce se il controllo deve reagire o no al passaggio del mouse")>
    Public Property IsMouseActive() As Boolean
        Get
            Return _IsMouseActive
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                BorderColor = BackColor
            End If
            _IsMouseActive = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance"), DefaultValue(100), Description("Definisce l'opacità dell'immagine di sfondo")>
    Public Property Opacity() As Single
        Get
            Return _Opacity
        End Get
        Set(ByVal value As Single)
            ' Values above 100 are clamped to 100. The faded image is rebuilt only when the value
            ' actually changes, and _Opacity starts at its default of 100.
            If value > 100 Then value = 100
            If value <> _Opacity Then
                _Opacity = value
                ' Without a BackImage, SetImageOpacity returns Nothing, so changing Opacity then
                ' clears BackgroundImage.
                BackgroundImage = SetImageOpacity(Opacity)
            End If
        End Set
    End Property
#Region "Hide base properties"
    ''' <summary>
    ''' Read by OnPreviewKeyDown; the constructor sets it to True to match its DefaultValue.
    ''' </summary>
    <DefaultValue(GetType(Boolean), "True"), Category("Behavior"), Description("Set if the click event is enabled or not.")>
    Public Property IsClickEnabled As Boolean
    ''' <summary>
    ''' Hidden from the property grid so BackImage, which keeps the original for fading, is the
    ''' image edited at design time.
    ''' </summary>
    <Browsable(False)>
    Public Overrides Property BackgroundImage As Image
        ' Kept in the base control, whose own image is what Mono paints.
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property
#End Region
End Class
