' A dark, semi-transparent panel that hosts one i68TrioButton child and exposes the child's active
' option and three option texts as its own properties, passing reads and writes straight through
' to it. CustomizeLayout creates the child, so it must run before OnResize or any property
' accessor, all of which use optionbutton. Focus and mouse events on the child paint the panel in
' hover colors and restore StoredBackcolor afterwards. The child's ActiveOptionChanged is
' re-raised by the panel. IsAnimationAllowed is shared by the child MouseEnter hook and
' OnMouseEnter, so that returning from a child skips one animation.
Imports System.ComponentModel
Public Class i68DarkActivePanel : Inherits i68Panel

    ''' <summary>
    ''' Stays Nothing until CustomizeLayout runs. The Handles clauses below attach to whatever
    ''' instance is assigned here.
    ''' </summary>
    Public WithEvents optionbutton As i68TrioButton

    Dim _ActiveOption As i68TrioButton.Options

    Dim _BackColorFirstOption, _BackColorSecondOption, _BackColorThirdOption, _
        _BorderColorFirstOption, _BorderColorSecondOption, _BorderColorThirdOption, _
        _ForeColorFirstOption, _ForeColorSecondOption, _ForeColorThirdOption As Color

    Dim _TextFirstOption, _TextSecondOption, _TextThirdOption As String

    ''' <summary>
    ''' Raised only from optionbutton_PropertyChanged, and the sender passed on is the child button,
    ''' not this panel.
    ''' </summary>
    Public Event ActiveOptionChanged(sender As Object, e As EventArgs)

    Public Overrides Sub CustomizeLayout()
        MyBase.CustomizeLayout()

        ' Property changes are batched between SuspendLayout and ResumeLayout(False), which
        ' resumes without forcing an immediate layout pass.
        SuspendLayout()

        ' An alpha of 100 out of 255 makes the default background partly see-through.
        BackColor = Color.FromArgb(100, 39, 40, 50)
        Opacity = 65
        BorderColor = Color.FromArgb(200, 49, 50, 60)
        BorderStyle = BorderStyles.Solid
        BorderSize = 1.0!
        TabStop = True

        IsFocusActive = True
        IsAnimationAllowed = True

        optionbutton = New i68TrioButton
        optionbutton.Parent = Me
        optionbutton.TextAlignment = ContentAlignment.MiddleCenter
        Controls.Add(optionbutton)
        ResumeLayout(False)
    End Sub

#Region " Designer Variables"

    Dim components As IContainer

#End Region

#Region " Designer Function"

    ''' <summary>
    ''' MyBase.Dispose sits in Finally so the base cleanup still runs if disposing components
    ''' throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

#Region " Events "
    Private Sub OnChildMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' A pointer moving from a child back onto the panel raises the panel's MouseEnter.
        ' Clearing the flag here makes that entry skip the opacity boost and the animation.
        IsAnimationAllowed = False
    End Sub
    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        Dim childControl As Control

        ' This runs on every layout pass and attaches OnChildMouseEnter to each child's MouseEnter,
        ' once: the handler of an earlier pass is removed first.
        For Each childControl In Me.Controls
            RemoveHandler childControl.MouseEnter, New EventHandler(AddressOf OnChildMouseEnter)
            AddHandler childControl.MouseEnter, New EventHandler(AddressOf OnChildMouseEnter) 'RESET `ANIMATIONALLOWED
        Next childControl
    End Sub


    'Events
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        If (Enabled And IsMouseActive) Then
            If (IsAnimationAllowed) Then
                ' With a background image and Opacity 65, as set in CustomizeLayout,
                ' SetImageOpacity receives 90.
                If Not IsNothing(BackgroundImage) And Opacity < 100 Then
                    BackgroundImage = SetImageOpacity(Opacity + 25)
                End If
            End If
            If AnimationFocus <> Animations.None Then
                StoredAnimation = AnimationFocus
                ' When the flag was cleared by a child, no timer starts and the flag is simply
                ' re-armed, so the suppression lasts for exactly one entry.
                If IsAnimationAllowed Then animationTimer.Enabled = True Else IsAnimationAllowed = True
            End If
        End If
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnResize(eventargs As EventArgs)
        MyBase.OnResize(eventargs)

        ' Repositioning is skipped while the animation timer runs, so a resize cannot override the
        ' animation's placement. With Height 100 and a 30-pixel button, Top becomes 60.
        If Not animationTimer.Enabled Then
            optionbutton.Top = (Height - optionbutton.Height) - 10
            optionbutton.Left = 11
        End If
    End Sub
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)
        If e.KeyCode = Keys.Enter Then
            ' Enter is treated as a click on the panel, and the key event args are passed as the
            ' click's EventArgs.
            InvokeOnClick(Me, e)
        End If
    End Sub
    Private Sub optionbutton_PropertyChanged(sender As Object, e As EventArgs) Handles optionbutton.ActiveOptionChanged
        RaiseEvent ActiveOptionChanged(sender, e)
    End Sub
    Protected Sub controls_OnEnter(ByVal sender As Object, ByVal e As EventArgs) Handles optionbutton.Enter
        If Me.Enabled And IsFocusActive Then
            Me.BackColor = Me.HoverBackColor
            ' Because BackColor was just set to HoverBackColor, SolidColor changes only when the
            ' hover color equals the border color.
            If Me.BackColor = Me.BorderColor Then Me.SolidColor = HoverBackColor

            ' Hover uses stronger light and dark shades (0.8 and 0.2) than the resting ones (0.4
            ' and 0.1) applied on leave.
            Me.LightColor = ControlPaint.Light(Me.HoverBackColor, 0.8F)
            Me.DarkColor = ControlPaint.Dark(Me.HoverBackColor, 0.2F)
        End If
    End Sub
    Protected Sub controls_OnLeave(ByVal sender As Object, ByVal e As EventArgs) Handles optionbutton.Leave
        If IsFocusActive Then
            ' Leaving restores the stored color whether or not the panel is enabled, and it always
            ' resets SolidColor to the border color.
            Me.BackColor = Me.StoredBackcolor
            Me.SolidColor = Me.BorderColor

            Me.LightColor = ControlPaint.Light(Me.BackColor, 0.4F)
            Me.DarkColor = ControlPaint.Dark(Me.BackColor, 0.1F)
        End If
    End Sub
    Protected Sub controls_OnMouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles optionbutton.MouseEnter
        If Me.Enabled And IsMouseActive Then
            Me.BackColor = Me.HoverBackColor
            If Me.BackColor = Me.BorderColor Then Me.SolidColor = HoverBackColor

            Me.LightColor = ControlPaint.Light(Me.HoverBackColor, 0.8F)
            Me.DarkColor = ControlPaint.Dark(Me.HoverBackColor, 0.2F)
        End If
        ' IsMouseOn is tracked even when the panel is disabled or mouse effects are off.
        IsMouseOn = True
    End Sub
    Protected Sub controls_OnMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles optionbutton.MouseLeave
        If IsMouseActive Then
            Me.BackColor = Me.StoredBackcolor
            Me.SolidColor = Me.BorderColor

            Me.LightColor = ControlPaint.Light(Me.BackColor, 0.4F)
            Me.DarkColor = ControlPaint.Dark(Me.BackColor, 0.1F)
        End If
        IsMouseOn = False
    End Sub

#End Region

#Region " Properties "
    <Category("Controller")> _
    <Description("The current active option for the button.")> _
    <DefaultValue(GetType(i68TrioButton.Options), "First")> _
    Public Property ActiveOption() As i68TrioButton.Options
        Get
            Return optionbutton.ActiveOption
        End Get

        Set(ByVal _value As i68TrioButton.Options)
            ' Assigning an equal value returns early, so the child is not written to again.
            If optionbutton.ActiveOption = _value Then Return
            optionbutton.ActiveOption = _value
        End Set
    End Property
    <Category("Appearance")> _
    <Description("The text associated to the first option of the button.")> _
    <DefaultValue(GetType(String), "First Option Active")> _
    Public Property TextFirstOption() As String
        Get
            Return optionbutton.TextFirstOption
        End Get

        Set(ByVal _value As String)
            If optionbutton.TextFirstOption = _value Then Return
            optionbutton.TextFirstOption = _value
        End Set
    End Property
    <Category("Appearance")> _
    <Description("The text associated to the second option of the button.")> _
    <DefaultValue(GetType(String), "Second Option Active")> _
    Public Property TextSecondOption() As String
        Get
            Return optionbutton.TextSecondOption
        End Get

        Set(ByVal _value As String)
            If optionbutton.TextSecondOption = _value Then Return
            optionbutton.TextSecondOption = _value
        End Set
    End Property
    <Category("Appearance")> _
    <Description("The text associated to the third option of the button.")> _
    <DefaultValue(GetType(String), "Third Option Active")> _
    Public Property TextThirdOption() As String
        Get
            Return optionbutton.TextThirdOption
        End Get

        Set(ByVal _value As String)
            If optionbutton.TextThirdOption = _value Then Return
            optionbutton.TextThirdOption = _value
        End Set
    End Property
    ''' <summary>
    ''' Auto-implemented and held on the panel itself, unlike the forwarding properties above.
    ''' </summary>
    <Category("Controller")>
    <Description("The currently loaded object number.")>
    <DefaultValue(GetType(i68TrioButton.Options), "0")>
    Public Property CurrentObject() As Integer
    <Category("Controller")>
    <Description("The number of loadable objects.")>
    <DefaultValue(GetType(i68TrioButton.Options), "1")>
    Public Property ObjectsCount() As Integer
#End Region

End Class
