Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms

<DefaultBindingProperty("Checked")> _
<DefaultProperty("Checked")> _
Public Class i68RadioButton
    Inherits i68Button

    'The actual control's state (Selected or not)
    Private _Checked As Boolean

    'The color used to fill the radio-circle when the control is checked
    Private _CheckedColor As Color = Color.Black

    'The dimension of the radio-circle
    Private _Diameter As Integer

#Region " Constructor & Friends "

    'This is the default constructor of the control
    Public Sub New()
        'Customize the control's design
        CustomizeLayout()
    End Sub

    'This procedure sets some important styles for the control
    'Call this method on the constructor before InitializeComponents (from MyBase.New())
    Private Sub SetDefaultControlStyles()

        'Here we set the default Control styles for this 'special' control
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.Selectable, True)

    End Sub

    'This procedure code contains what we want the control to look like on the beginning (on desing-time or runtime)
    'Better call this method on the constructor after InitializeComponents (from MyBase.New())
    Private Sub CustomizeLayout()
        Me.SuspendLayout()

        'Here we set some defaul property's values...
        Me.BackColor = Color.FromArgb(250, 19, 20, 30)
        Me.HoverBackColor = Color.FromArgb(250, 39, 40, 50)
        Me.ForeColor = Color.FromArgb(130, 131, 141)
        Me.HoverForeColor = Color.FromArgb(180, 181, 191)

        'Setup the storevariables to the actual property's value
        Me.StoredBackcolor = Me.BackColor
        Me.StoredForecolor = Me.ForeColor

        'get some colors for fake light and shadow-effect
        Me.LightColor = ControlPaint.Light(Me.BorderColor, 0.4)
        Me.DarkColor = ControlPaint.Dark(Me.BorderColor, 0.1)

        Me.BorderStyle = BorderStyles.None
        Me.Diameter = 30

        Me.TabStop = True
        Me.IsMouseActive = True

        ' False skips an immediate layout pass. Text is set after layout resumes.
        Me.ResumeLayout(False)
        Me.Text = ""

        If Me.DesignMode = True Then
            Me.Invalidate()
        End If
    End Sub

#End Region

#Region " Control-Painting Methods "

    Protected Sub DrawRadioCircle(ByVal pe As PaintEventArgs)

        pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' Integer division centres the circle vertically: Height 40 and Diameter 30 give v = 5.
        Dim v As Integer = (Height - Diameter) \ 2

        With pe.Graphics

            'backcolor-section
            Dim circleColor As Color
            ' The hover colour wins over the checked colour, so while the mouse is over an active
            ' button the fill does not show whether it is checked.
            If IsMouseOn = True And IsMouseActive Then
                circleColor = HoverForeColor
            Else
                If Checked = True Then
                    circleColor = CheckedColor
                Else : circleColor = ForeColor
                End If
            End If

            ' The circle starts 2 pixels from the left edge and shrinks by 1 pixel per side:
            ' Diameter 30 draws a 28-pixel circle at x = 3, y = v + 1.
            Dim fillRect As New RectangleF(2, v, Diameter, Diameter)
            fillRect.Inflate(-1, -1)

            Using fill As New SolidBrush(circleColor), edge As New Pen(ControlPaint.Dark(circleColor, 0.05), 2)
                .FillEllipse(fill, fillRect)
                .DrawEllipse(edge, fillRect)
            End Using

            'border-section
            Dim borderRect As New Rectangle(2, v, Diameter, Diameter)
            borderRect.Inflate(-1, -1)

            ' The two 180-degree arcs split the circle along a diagonal. Each half gets a thick
            ' pass and then a 1-pixel accent. The accent must come second or the thick pen covers
            ' it. A transparent border colour skips all four arcs.
            If Not BorderColor = Color.Transparent Then
                Using shadow As New Pen(ControlPaint.Dark(BorderColor, 0.5), BorderSize), border As New Pen(BorderColor, BorderSize),
                      accent As New Pen(ControlPaint.Dark(BorderColor, 0.05), 1), light As New Pen(ControlPaint.Light(BorderColor, 0.5), 1)
                    'shadow
                    .DrawArc(shadow, borderRect, 135, 180)
                    'boder
                    .DrawArc(border, borderRect, -45, 180)
                    'shadow
                    .DrawArc(accent, borderRect, -45, 180)
                    'light
                    .DrawArc(light, borderRect, 135, 180)
                End Using
            End If
        End With

    End Sub

    ''' <summary>
    ''' Draws on a Graphics taken from the window handle rather than the paint event's Graphics.
    ''' Text starts 5 pixels right of the circle, is centred vertically and is nudged down 1 pixel.
    ''' </summary>
    Protected Sub DrawString()

        Dim _Graphics As Graphics = Graphics.FromHwnd(MyBase.Handle)

        Dim strSize As SizeF = _Graphics.MeasureString(Me.Text, Me.Font)

        Dim v As Integer = (Me.Height - strSize.Height) \ 2

        ' The text always uses ForeColor, not the hover or checked colour.
        Dim TextBrush As New SolidBrush(ForeColor)
        _Graphics.DrawString(Me.Text, Me.Font, TextBrush, Diameter + 5, v + 1)

        TextBrush.Dispose()
        _Graphics.Dispose()

    End Sub

#End Region

#Region " Helper-Methods "

    ''' <summary>
    ''' TabStop follows Checked, so once a button is checked it holds the tab stop. Only siblings in
    ''' the same Parent are cleared, and with no Parent nothing happens.
    ''' </summary>
    Private Sub PerformAutoUpdates()
        'set the correct granted TabStop 
        TabStop = Checked

        If Checked = True Then

            Dim container As Control = Parent

            'make sure that there other radiobuttons in the current Parent to update
            If container IsNot Nothing Then
                Dim ctrlcoll As Control.ControlCollection = container.Controls

                'loop trough all radiobuttons in the current Parent (maybe a GroupBox?)
                For i As Integer = 0 To ctrlcoll.Count - 1

                    Dim radiocontrol As Control = ctrlcoll(i)
                    If TypeOf radiocontrol Is i68RadioButton Then

                        Dim radiobutton As i68RadioButton = DirectCast(radiocontrol, i68RadioButton)
                        ' Setting a sibling to False does not call back into PerformAutoUpdates,
                        ' because the Checked setter only runs it for True.
                        If radiobutton IsNot Me And radiobutton.Checked = True Then
                            'the state will update automatically (no recursion detected...)
                            radiobutton.Checked = False
                        End If
                    End If
                Next
            End If
        End If

    End Sub

#End Region

#Region " Control-Mode Properties "

    Public Overrides Property ForeColor() As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value

            ' While checked, StoredForecolor follows CheckedColor instead. Hover and grayed
            ' colours are never stored, so a restore returns the last real colour.
            If Not Me.Checked Then
                'Store the value of the control to the storevariable if the value differ to some system values
                If (Not (value = Me.HoverForeColor)) And (Not (value = Me.GrayedForecolor)) Then
                    Me.StoredForecolor = value
                End If

                'On design-time me.Invalidate is not automatically called so i called it...
                If Me.DesignMode Then
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

#End Region

#Region " Control-Behavior Methods "

    Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        MyBase.OnPreviewKeyDown(e)

        'check if the user pressed the Enter key
        If e.KeyCode = Keys.Enter Then
            ' Enter only acts on an unchecked button. The Checked setter already clears the
            ' siblings.
            If Not Me.Checked Then
                'check the radiobutton 
                Me.Checked = True

                'make sure that all other radiobuttons (of the parent control) WILL be unchecked...
                Me.PerformAutoUpdates()

            End If
        End If

    End Sub

#End Region

#Region " Control-Painting "

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        '1[First we draw the Radio-Button]
        DrawRadioCircle(e)

        '2[Second we draw the text (if any)]
        If Me.Text <> "" Then
            DrawString()
        End If

    End Sub

#End Region

#Region " Design-Time Properties "

    <Category("Behavior"), Description("the state of the radiobutton")> _
    <DefaultValue(4)> _
    Public Property Checked() As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            ' The field is set before PerformAutoUpdates runs, because that method reads Checked
            ' to decide whether to clear siblings.
            _Checked = value

            If Checked = True Then 'make sure that there're other radiobuttons 
                'in the current Parent to update if true
                Me.PerformAutoUpdates()
            End If

            ' Invalidates on every assignment, even when the value did not change.
            Me.Invalidate()

        End Set
    End Property

    <Category("Appearance")> _
    <Description("The color used for the circle when the button is selected.")> _
    <DefaultValue(GetType(Color), "color.black")> _
    Public Property CheckedColor() As Color
        Get
            Return _CheckedColor
        End Get
        Set(ByVal value As Color)
            _CheckedColor = value

            'Store the value of the control to the storevariable if the value differ to some system values
            If Me.Checked Then
                If (Not (value = Me.HoverForeColor)) And (Not (value = Me.GrayedForecolor)) Then
                    Me.StoredForecolor = value
                End If
            End If

            'On design-time me.Invalidate is not automatic called so i called it...
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("The dimension of the 'radio' area.")> _
    <DefaultValue(20)> _
    Public Property Diameter() As Integer
        Get
            Return _Diameter
        End Get
        Set(ByVal value As Integer)
            _Diameter = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Hide inherited properties"

    ''' <summary>
    ''' Hidden from the property grid, because the text position is fixed at Diameter + 5.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Overrides Property TextAlignment() As Drawing.ContentAlignment

#End Region

End Class
