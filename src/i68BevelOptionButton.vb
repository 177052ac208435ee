' A Panel-based toggle button that paints its own bevelled border and centred text, and flips
' between a selected and an unselected state on each click. The BackColor setter drives most of
' the state: it copies the colour into BorderColor, which derives the LightColor and DarkColor
' used for the bevel. It also remembers every colour except the hover and grayed ones in
' StoredBackcolor, so that mouse-leave and Enable can restore it. Disable and Enable swap colours
' according to DisabledMode and save and restore IsMouseActive around the Enabled flag. Painting
' runs from OnPaintBackground: Draw3DBorder first, then DrawString.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing

<DefaultEvent("Click")>
<System.Drawing.ToolboxBitmap(GetType(Panel))>
Public Class i68BevelOptionButton
    Inherits Panel

    Private _BorderColor As Color
    ''' <summary>
    ''' Starts as None, but the constructor switches it to Solid.
    ''' </summary>
    Private _BorderStyle As ButtonBorderStyle = ButtonBorderStyle.None
    Private _BorderSize As Single
    Private _SelectedBackColor As Color
    ''' <summary>
    ''' Matches the BackColor the constructor sets, so the initial IsSelected = False leaves the
    ''' look unchanged.
    ''' </summary>
    Private _UnselectedBackColor As Color = SystemColors.Control
    Private _Text As String
    Private _IsRaised As Boolean
    Private _IsSelected As Boolean
    Private _IsMouseActive As Boolean
    Private _HoverBackColor As Color

#Region " Constructor & Friends "

    ''' <summary>
    ''' Styles are set before CustomizeLayout, so every property assignment below already runs with
    ''' them in place.
    ''' </summary>
    Public Sub New()
        Me.SetDefaultControlStyles()
        Me.CustomizeLayout()
    End Sub

    Private Sub SetDefaultControlStyles()

        'Here we set the default Control styles for this 'special' control
        ' Mono double-buffers on this style alone and its buffer covers what is drawn through
        ' Graphics.FromHwnd, so the style is left off there.
        Me.SetStyle(ControlStyles.DoubleBuffer, Type.GetType("Mono.Runtime") Is Nothing)
        ' With this style off, the background is painted in its own erase pass. All of this
        ' control's drawing hangs off OnPaintBackground.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, False)
        ' Resizing repaints the whole control, so the border follows the new ClientRectangle.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

    End Sub

    Private Sub CustomizeLayout()
        Me.SuspendLayout()

        'Here we set some defaul property's values...
        Me.BackColor = SystemColors.Control
        Me.BorderColor = Me.BackColor
        Me.HoverBackColor = Color.SkyBlue

        'Setup the storevariables to the actual property's value
        Me.StoredBackcolor = Me.BackColor
        Me.StoredForecolor = Me.ForeColor
        ' The IsMouseActive field is still False here, so hover tracking starts out remembered as
        ' off.
        Me.StoredIsMouseActive = Me.IsMouseActive
        Me.DisabledMode = DisabledModes.ForecolorOnly

        Me.BorderStyle = ButtonBorderStyle.Solid
        Me.BorderSize = 5
        Me.RaisedBorderSize = 1
        ' With BorderSize 5, Int(5 / 2) gives 2 for the selected-state border.
        Me.SelectedBorderSize = Int(BorderSize / 2)

        Me.IsRaised = False
        ' This goes through the setter, which assigns UnselectedBackColor to BackColor. That in
        ' turn updates StoredBackcolor and BorderColor.
        Me.IsSelected = False

        'get some colors for fake light and shadow-effect
        Me.LightColor = ControlPaint.Light(Me.BorderColor, 0.4)
        Me.DarkColor = ControlPaint.Dark(Me.BorderColor, 0.1)

        Me.ResumeLayout(False)

        If Me.DesignMode = True Then
            Me.Invalidate()
        End If
    End Sub

#End Region

#Region " Enable and Disable Methods "

    ''' <summary>
    ''' Enabled is switched back on before IsMouseActive is set, so the IsMouseActive setter records
    ''' the restored value again.
    ''' </summary>
    Public Sub Enable()
        Me.ForeColor = Me.StoredForecolor
        Me.BackColor = Me.StoredBackcolor
        MyBase.Enabled = True
        Me.IsMouseActive = Me.StoredIsMouseActive

    End Sub

    ''' <summary>
    ''' Chooses which of the two colours Disable replaces with a grayed one. The other is taken from
    ''' the stored colours.
    ''' </summary>
    Public Enum DisabledModes
        None
        BackcolorOnly
        ForecolorOnly
        Full
    End Enum

    ''' <summary>
    ''' Enabled goes False before IsMouseActive is cleared, so StoredIsMouseActive keeps its earlier
    ''' value for Enable to restore.
    ''' </summary>
    Public Sub Disable()
        Select Case Me.DisabledMode
            Case DisabledModes.BackcolorOnly
                ' The BackColor setter filters out GrayedBackcolor, so StoredBackcolor still holds
                ' the colour from before Disable.
                Me.BackColor = Me.GrayedBackcolor
                Me.ForeColor = Me.StoredForecolor

            Case DisabledModes.ForecolorOnly
                Me.BackColor = Me.StoredBackcolor
                ' The ForeColor setter skips GrayedForecolor, so StoredForecolor survives for
                ' Enable.
                Me.ForeColor = Me.GrayedForecolor

            Case DisabledModes.Full
                Me.BackColor = Me.GrayedBackcolor
                Me.ForeColor = Me.GrayedForecolor

            Case DisabledModes.None
                Me.BackColor = Me.StoredBackcolor
                Me.ForeColor = Me.StoredForecolor
        End Select

        MyBase.Enabled = False
        Me.IsMouseActive = False
    End Sub

    ''' <summary>
    ''' Set to ForecolorOnly by the constructor.
    ''' </summary>
    Public Property DisabledMode As DisabledModes

#End Region

#Region " Control-Mode Properties "

    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value

            'Store the value of the control to the storevariable if the value differ to some system values
            If (Not (value = Me.HoverBackColor)) And (Not (value = Me.GrayedBackcolor)) Then
                Me.StoredBackcolor = value
            End If

            ' Every background change resets the border colour, which overrides any BorderColor
            ' assigned earlier. The bevel is therefore always shaded from the current background.
            Me.BorderColor = value

            'On design-time me.Invalidate is not automatic called so i called it...
            If Me.DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <DefaultValue(GetType(Color), "WindowFrame")>
    <Description("The border color used to paint the control.")>
    Public Overloads Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)

            _BorderColor = value

            'get some colors for fake light and shadow-effect
            Me.LightColor = ControlPaint.Light(value, 0.4)
            Me.DarkColor = ControlPaint.Dark(value, 0.1)

            If Me.DesignMode = True Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <Description("The dimension of the border.")>
    <DefaultValue(4)>
    Public Overloads Property BorderSize() As Single
        Get
            Return _BorderSize
        End Get
        Set(ByVal value As Single)
            _BorderSize = value

            ' Any value above 10 falls back to 2. For example, 12 becomes 2 and then gives a
            ' selected size of 1. Values of 10 or less are kept as given.
            If _BorderSize > 10 Then
                _BorderSize = 2
            End If

            ' Int rounds down, so 5 gives 2 and 3 gives 1. The selected state always draws the
            ' thinner border.
            Me.SelectedBorderSize = Int(_BorderSize / 2)

            If Me.DesignMode = True Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <Description("The style of the border.")>
    <DefaultValue(5)>
    Public Overridable Property BorderStyle() As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As ButtonBorderStyle)
            _BorderStyle = value

            If Me.DesignMode = True Then
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value

            'Store the value of the control to the storevariable if the value differ to some system values
            If (Not (MyBase.ForeColor = Me.GrayedForecolor)) Then
                Me.StoredForecolor = value
            End If

            'On design-time me.Invalidate is not automatic called so i called it...
            If Me.DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property

    <Category("Appearance"),
        Description("The color used when mouse is over the control."),
        DefaultValue(GetType(Color), "WindowFrame")>
    Public Property HoverBackColor() As Color
        Get
            Return Me._HoverBackColor
        End Get
        Set(ByVal value As Color)
            Me._HoverBackColor = value
            If Me.DesignMode = True Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Layout")>
    <Description("Definisce se il controllo deve reagire o no al passaggio del mouse")>
    Public Shadows Property IsMouseActive() As Boolean
        Get
            Return Me._IsMouseActive
        End Get
        Set(ByVal value As Boolean)

            ' Turning hover on re-syncs the border and bevel colours to the current background.
            If value = True Then
                Me.BorderColor = Me.BackColor
            End If

            Me._IsMouseActive = value
            ' The value is remembered only while enabled. The False that Disable writes therefore
            ' never reaches StoredIsMouseActive.
            If MyBase.Enabled = True Then
                Me.StoredIsMouseActive = value
            End If

            If Me.DesignMode = True Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Private Property IsRaised() As Boolean
        Get
            Return _IsRaised
        End Get
        Set(ByVal value As Boolean)
            _IsRaised = value
            Me.Invalidate()
        End Set
    End Property

    <Category("Layout")>
    <Description("Imposta lo stato 'premuto' del pulsante")>
    <DefaultValue(False)>
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            _IsSelected = value

            ' Routing through BackColor also updates StoredBackcolor, so the colour that
            ' mouse-leave restores follows the selection.
            If IsSelected = True Then
                Me.BackColor = Me.SelectedBackColor
            Else : Me.BackColor = Me.UnselectedBackColor
            End If

            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    <Description("The backcolor used to paint the control when it is selected.")>
    <DefaultValue(GetType(Color), "WindowFrame")>
    Public Property SelectedBackColor() As Color
        Get
            Return _SelectedBackColor
        End Get
        Set(ByVal value As Color)
            _SelectedBackColor = value

            ' The new colour is applied right away only when it belongs to the current state.
            ' Otherwise it waits until IsSelected changes.
            If IsSelected = True Then
                Me.BackColor = value
            End If

            'On design-time me.Invalidate is not automatic called so i called it...
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <Description("The backcolor used to paint the control when it is selected.")>
    <DefaultValue(GetType(Color), "WindowFrame")>
    Public Property UnselectedBackColor() As Color
        Get
            Return _UnselectedBackColor
        End Get
        Set(ByVal value As Color)
            _UnselectedBackColor = value

            If IsSelected = False Then
                Me.BackColor = value
            End If

            'On design-time me.Invalidate is not automatic called so i called it...
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")>
    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Description("The text of the button.")>
    Public Overrides Property Text() As String
        Get
            ' A Nothing text reads as empty, so OnPaintBackground skips drawing the string.
            Return If(_Text, "")
        End Get
        Set(ByVal value As String)
            Me._Text = value

            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " Control-Painting Methods "

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' The base call fills the background first, so the border and text are drawn on top of it.
        MyBase.OnPaintBackground(e)

        '1[First we draw the border style]
        Draw3DBorder()

        '2[Second we draw the text (if any)]
        If Me.Text <> "" Then
            DrawString()
        End If

    End Sub

#End Region

#Region " Control-Behavior Methods "

    Private Event RaisedTimerEnabled()

    ''' <summary>
    ''' RaiseEvent calls this handler synchronously inside OnClick. Refresh paints the raised border
    ''' at once, the calling thread then waits 250 ms, and clearing IsRaised invalidates to bring
    ''' back the normal border.
    ''' </summary>
    Private Sub HandleIsRaisedTime() Handles Me.RaisedTimerEnabled
        Refresh()

        System.Threading.Thread.Sleep(250)

        Me.IsRaised = False
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' Toggling goes through the IsSelected setter, so BackColor switches to SelectedBackColor
        ' or UnselectedBackColor here.
        IsSelected = Not IsSelected
        ' The flash handler always resets IsRaised to False, so this normally sets it to True for
        ' the flash.
        Me.IsRaised = Not Me.IsRaised
        ' Click subscribers run after the selection has already changed.
        MyBase.OnClick(e)

        RaiseEvent RaisedTimerEnabled()

        'Check if the mouse is over the control...
        If IsMouseActive And IsMouseOn Then
            'if true the background is 'filled' with the hover backcolor
            Me.BackColor = Me.HoverBackColor
        End If

        Me.Invalidate()

    End Sub

    Private LightColor As Color
    Private DarkColor As Color
    Private GrayedBackcolor As Color = System.Drawing.Color.Gray
    ''' <summary>
    ''' Field initialisers run in declaration order, so GrayedBackcolor is already Gray when this
    ''' lightens it.
    ''' </summary>
    Private GrayedForecolor As Color = ControlPaint.Light(GrayedBackcolor, 0.8)
    Private SelectedBorderSize As Single
    Private RaisedBorderSize As Single
    Private StoredBackcolor As Color
    Private StoredForecolor As Color
    Private StoredIsMouseActive As Boolean
    ''' <summary>
    ''' Set on every enter and leave, whether or not IsMouseActive is on.
    ''' </summary>
    Private IsMouseOn As Boolean

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        If IsMouseActive = True Then

            'fake Hover-effect
            Me.BackColor = Me.HoverBackColor
            ' Assigning BackColor above already derived the bevel colours from the hover colour.
            ' These lines replace them with a stronger contrast of 0.42 and 0.62.
            Me.LightColor = ControlPaint.Light(Me.HoverBackColor, 0.42)
            Me.DarkColor = ControlPaint.Dark(Me.HoverBackColor, 0.62)
            Me.Invalidate()

        End If
        Me.IsMouseOn = True
        MyBase.OnMouseEnter(e)

    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        If IsMouseActive = True Then

            ' A disabled control returns to gray instead of the stored background.
            If MyBase.Enabled = True Then
                Me.BackColor = Me.StoredBackcolor
            Else : Me.BackColor = Me.GrayedBackcolor
            End If

            ' Recomputed with the same 0.4 and 0.1 factors the BorderColor setter uses, which
            ' undoes the hover contrast.
            Me.LightColor = ControlPaint.Light(Me.BackColor, 0.4)
            Me.DarkColor = ControlPaint.Dark(Me.BackColor, 0.1)
            Me.Invalidate()
        End If
        Me.IsMouseOn = False
        MyBase.OnMouseLeave(e)

    End Sub

#End Region

#Region " Control-Painting Methods "

    Protected Sub Draw3DBorder()
        Dim ClientRect As Rectangle = Me.ClientRectangle

        ' A zero width or height is widened to 1 so the rectangle passed to DrawBorder is never
        ' empty.
        If Me.ClientRectangle.Width = 0 Then
            ClientRect.Width += 1
        End If
        If Me.ClientRectangle.Height = 0 Then
            ClientRect.Height += 1
        End If
        ' Draws straight onto the window handle rather than the PaintEventArgs of the paint pass.
        ' The Graphics is disposed at the end.
        Dim MyGraphics As Graphics = Graphics.FromHwnd(Me.Handle)
        Dim pe As New PaintEventArgs(MyGraphics, ClientRect)

        ' The raised state takes precedence over selection. With the defaults, the widths are 1
        ' when raised, 2 when selected and 5 otherwise.
        If Me.IsRaised = False Then

            If Me.IsSelected = False Then
                ' DrawBorder takes left, top, right, bottom in that order. Left and top get
                ' LightColor and right and bottom get DarkColor, so the light appears to come from
                ' the upper left.
                ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle, LightColor, BorderSize,
                BorderStyle, LightColor, BorderSize,
                BorderStyle, DarkColor, BorderSize,
                BorderStyle, DarkColor, BorderSize, BorderStyle)
            Else

                ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle, LightColor, SelectedBorderSize,
                BorderStyle, LightColor, SelectedBorderSize,
                BorderStyle, DarkColor, SelectedBorderSize,
                BorderStyle, DarkColor, SelectedBorderSize, BorderStyle)

            End If
        Else
            ControlPaint.DrawBorder(pe.Graphics, pe.ClipRectangle, LightColor, RaisedBorderSize,
                BorderStyle, LightColor, RaisedBorderSize,
                BorderStyle, DarkColor, RaisedBorderSize,
                BorderStyle, DarkColor, RaisedBorderSize, BorderStyle)
        End If

        MyGraphics.Dispose()
        pe.Dispose()

    End Sub

    Protected Sub DrawString()

        Dim _Graphics As Graphics = Graphics.FromHwnd(MyBase.Handle)

        Dim strSize As SizeF = _Graphics.MeasureString(Me.Text, Me.Font)

        Dim h, v As Integer

        ' The text is centred in the control. For example, a width of 100 and a text width of 40
        ' gives h = 30, and the vertical offset works the same way with the heights.
        h = (Me.Width - strSize.Width) \ 2

        v = (Me.Height - strSize.Height) \ 2

        ' Uses the current ForeColor, so any grayed colour set by Disable shows in the text.
        Dim TextBrush As New SolidBrush(ForeColor)
        _Graphics.DrawString(Me.Text, Me.Font, TextBrush, h, v)

        TextBrush.Dispose()
        _Graphics.Dispose()

    End Sub

#End Region


End Class
