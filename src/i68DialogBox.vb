' Builds a borderless, always-on-top Windows Forms dialog with a blue diagonal gradient
' background, a framed edge, an optional centered title label and Ok and Cancel buttons. Each
' constructor stores the title and then runs CustomizeLayout. That method sets size and position,
' creates fonts, derives the palette and builds the controls in that order, since the controls
' read both fonts and colors. OnPaintBackground fills the client area with the gradient and then
' draws the border over it. Either button, by click or Enter key, sets DialogResult and closes the
' form.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Public Class i68DialogBox
	Inherits Form

    Dim colorWhite As Color = Color.FromArgb(255, 250, 250, 250)
    Dim colorRed As Color = Color.FromArgb(255, 215, 65, 55)
    Dim colorYellow As Color = Color.FromArgb(255, 225, 155, 60)
    Dim colorGreen As Color = Color.FromArgb(255, 70, 200, 115)
    Dim colorBlue As Color = Color.FromArgb(255, 75, 145, 230)

    ''' <summary>
    ''' Derived in SetColors from the blue constant; LightColor and DarkColor feed the gradient, the
    ''' border edges and the button and title colors.
    ''' </summary>
    Public MasterColor As Color
    Public LightColor As Color
    Public DarkColor As Color

    Dim FontSize As Integer
    Dim ButtonsFont As Font
    Dim TitleFont As Font

    Public Sub New()
        Me.SuspendLayout()
        ' An empty title still makes SetControls build a label, but CustomizeLayout leaves it off
        ' the form.
        Title = ""
        CustomizeLayout()
        Me.ResumeLayout()
    End Sub

    Public Sub New(title As String)

        Me.SuspendLayout()
        ' Title must be set before CustomizeLayout, because SetControls reads it to build the
        ' label.
        Me.Title = title
        CustomizeLayout()
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Overridable, so a subclass can replace the whole layout; it runs from both constructors
    ''' between SuspendLayout and ResumeLayout.
    ''' </summary>
    Public Overridable Sub CustomizeLayout()

        Me.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        BorderStyle = ButtonBorderStyle.Solid
        BorderSize = 4

        Dim workingArea As Rectangle = SystemInformation.WorkingArea

        Me.Height = 400
        Me.Width = 500
        ' Dividing by 2.5 rather than 2 puts the dialog above the vertical middle: with a
        ' 1040-pixel working area, (1040 - 400) / 2.5 = 256.
        Me.Top = CInt((workingArea.Height - Me.Height) / 2.5)
        Me.Left = CInt((workingArea.Width - Me.Width) / 2)

        ' Fonts and colors must exist before SetControls, which copies them into the label and
        ' buttons.
        SetFonts()
        SetColors()
        SetControls()

        Me.Controls.Add(btnOk)
        Me.Controls.Add(btnCancel)

        ' Only a non-empty title adds the label, though SetControls creates it for any title that
        ' is not Nothing.
        If Title <> "" Then
            Me.Controls.Add(lblTitle)
        End If
    End Sub

    Private Sub DrawArea(ByVal g As Graphics, ByVal rectangle As Rectangle)
        ' A zero width or height is bumped to 1 because LinearGradientBrush rejects an empty
        ' rectangle.
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        Dim MyBrush As New LinearGradientBrush(rectangle, LightColor, DarkColor, LinearGradientMode.ForwardDiagonal)
        Dim Mypath As New GraphicsPath

        Mypath.AddRectangle(rectangle)
        g.FillPath(MyBrush, Mypath)
  
        MyBrush.Dispose()
        Mypath.Dispose()
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics, ByVal rectangle As Rectangle)

        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        ' The border is drawn through a Graphics created from the window handle and disposed
        ' below, not through the one passed in.
        g = Graphics.FromHwnd(Me.Handle)

        Dim PE As New PaintEventArgs(g, rectangle)
        ' Left and top edges use LightColor and right and bottom use DarkColor, all at the current
        ' BorderSize and BorderStyle, giving a raised look.
        ControlPaint.DrawBorder(PE.Graphics, PE.ClipRectangle, _
                                LightColor, _BorderSize, _
                                _BorderStyle, LightColor, _BorderSize, _
                                _BorderStyle, DarkColor, _BorderSize, _
                                _BorderStyle, DarkColor, _BorderSize, _
                                _BorderStyle)
       
        g.Dispose()
        PE.Dispose()
    End Sub

    Sub SetColors()
        MasterColor = colorBlue
        Me.BackColor = MasterColor
        ' Light lightens the master color by 55 percent and Dark darkens it by 35 percent.
        LightColor = ControlPaint.Light(MasterColor, 0.55)
        DarkColor = ControlPaint.Dark(MasterColor, 0.35)
    End Sub

    Sub SetControls()
        If Not IsNothing(Title) Then
            lblTitle = New i68Label
            lblTitle.Text = Title
            lblTitle.Font = TitleFont
            ' For the 500-pixel form this gives a 450-pixel label, and the Left below centers it
            ' at 25.
            lblTitle.Width = Me.Width - Me.Width * 0.1
            lblTitle.Top = 24
            lblTitle.Left = (Me.Width - lblTitle.Width) / 2
            lblTitle.TextAlign = ContentAlignment.MiddleCenter
            lblTitle.BorderStyle = Windows.Forms.BorderStyle.None
            lblTitle.ShadowOffsets = New Point(2, 3)
            lblTitle.ShadowColor = colorWhite
            lblTitle.ForeColor = DarkColor
            lblTitle.BackColor = LightColor
            lblTitle.IsMouseActive = False
        End If

        btnOk = New i68Button
        btnOk.Height = 48
        ' With a 400-pixel form the 48-pixel buttons span 324 to 372, leaving 28 pixels below
        ' them.
        btnOk.Top = Me.Height - 76
        btnOk.Font = ButtonsFont
        btnOk.Text = "Ok"
        btnOk.BackColor = MasterColor
        btnOk.BorderColor = DarkColor
        btnOk.HoverBackColor = LightColor
        btnOk.ForeColor = DarkColor
        btnOk.HoverForeColor = DarkColor
        btnOk.IsMouseActive = True
        ' Each button is one fifth of the width, 100 pixels; Ok starts at 100 and Cancel at 300,
        ' leaving equal 100-pixel gaps at the sides and between them.
        btnOk.Width = CInt(Me.Width / 5)
        btnOk.Left = CInt(Me.Width / 5 * 1)

        btnCancel = New i68Button
        btnCancel.Height = 48
        btnCancel.Top = Me.Height - 76
        btnCancel.Font = ButtonsFont
        btnCancel.Text = "Cancel"
        btnCancel.BackColor = MasterColor
        btnCancel.BorderColor = DarkColor
        btnCancel.HoverBackColor = LightColor
        btnCancel.ForeColor = DarkColor
        btnCancel.HoverForeColor = DarkColor
        btnCancel.IsMouseActive = True
        btnCancel.Width = CInt(Me.Width / 5)
        btnCancel.Left = CInt(Me.Width / 5 * 3)

    End Sub

    Sub SetFonts()

        Dim fontName As String

        ' Get Font Name
        fontName = "Segoe UI"

        'Create Fonts
        TitleFont = New Font(fontName, 10, FontStyle.Bold)
        ButtonsFont = New Font(fontName, 10, FontStyle.Bold)

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close(DialogResult)
    End Sub

    Private Sub btnCancel_KeyUp(sender As Object, e As KeyEventArgs) Handles btnCancel.KeyUp
        ' Releasing Enter on a focused button has the same effect as clicking it.
        If e.KeyCode = Keys.Enter = True Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close(DialogResult)
        End If
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close(DialogResult)
    End Sub

    Private Sub btnOk_KeyUp(sender As Object, e As KeyEventArgs) Handles btnOk.KeyUp
        If e.KeyCode = Keys.Enter = True Then
            Me.DialogResult = DialogResult.OK
            Me.Close(DialogResult)
        End If
    End Sub

    Public Overloads Sub Close(dialogresult As DialogResult)
        MyBase.Close()
    End Sub

    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' The gradient is filled first so the border drawn next stays on top of it.
        DrawArea(e.Graphics, Me.ClientRectangle)
        DrawBorder(e.Graphics, Me.ClientRectangle)
    End Sub

    Private _BorderStyle As ButtonBorderStyle
    Private _BorderSize As Single

#Region " Options "
    Public Property BorderSize() As Single
        Get
            Return _BorderSize
        End Get
        Set(ByVal value As Single)
            _BorderSize = value
            ' Any size above 10 is replaced by 2, so the border width stays at most 10;
            ' CustomizeLayout sets 4.
            If _BorderSize > 10.0F Then
                _BorderSize = 2
            End If
            ' Outside design mode a change shows only at the next repaint.
            If DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Overridable Overloads Property BorderStyle() As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(ByVal value As ButtonBorderStyle)
            _BorderStyle = value
            If DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read by SetControls and CustomizeLayout: Nothing skips the label, and an empty string
    ''' creates it without adding it.
    ''' </summary>
    Public Property Title As String

#End Region
End Class
