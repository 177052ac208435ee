' Two WinForms controls that do their own drawing. The label subclass paints its text over a
' stepped, fading shadow and swaps colours for hover, checked and disabled states. It can also
' blink its visibility from a background thread. Every colour change passes through
' SetDrawingColor into the myDrawing* fields, which OnPaint and OnPaintBackground read. The text
' box subclass paints one of several borders onto its parent's surface just outside its own bounds
' on each WM_PAINT. On WM_ENABLE it swaps its foreground colour, restoring the colour saved by the
' ForeColor setter when it is enabled again.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

''' <summary> i68Label </summary>
Public Class i68Label
    Inherits Label

#Region "Enums"
    Private Enum LabelStyles
        NoStyle
        OrangeActiveSyle
        SegoeWin8Style
    End Enum
#End Region

#Region "Fields"
    Private _Checked As Boolean
    Private _CheckedBackColor As Color = Color.Transparent
    Private _CheckedForeColor As Color = Color.LimeGreen
    Private _IsFlashing As Boolean = False
    Private _TextAlign As ContentAlignment = ContentAlignment.TopCenter
    Private TextAlignFormat As New StringFormat
    ''' <summary>
    ''' Colour actually used for the text. It is set by SetDrawingColor, OnMouseHover and the
    ''' disabled branch of OnPaint, and it is read only when painting.
    ''' </summary>
    Private myDrawingColor As Color = Color.White
    ''' <summary>
    ''' Background used by OnPaintBackground, but only when BackColor itself is not Transparent.
    ''' </summary>
    Private myDrawingBackColor As Color = Color.Transparent
    Private myDrawingShadowColor As Color
    ''' <summary>
    ''' Shared with the flashing thread, which polls it on each pass. Clearing it is the only way
    ''' that thread is asked to stop.
    ''' </summary>
    Private isFlashingEnabled As Boolean
    ''' <summary>
    ''' The most recent flashing thread. An older thread sees it is no longer this one and leaves
    ''' its loop.
    ''' </summary>
    Private myThread As Threading.Thread
#End Region


#Region "Constructor"
    ''' <summary>
    ''' IsCheckable is set first so that CustomizeLayout's CheckedBackcolor assignment skips its
    ''' checked branch and leaves BackColor alone.
    ''' </summary>
    Public Sub New()
        IsCheckable = False
        IsMouseActive = True
        FlashingInterval = 250
        ShadowColor = Color.Black
        ShadowOffsets = New Point(3, 3)
        CustomizeLayout()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' A non-transparent BackColor is copied into the hover and checked back colours only while
    ''' they are still Transparent. Colours the user has already chosen are kept.
    ''' </summary>
    Protected Overrides Sub OnBackColorChanged(e As EventArgs)
        If BackColor <> Color.Transparent And HoverBackcolor = Color.Transparent Then HoverBackcolor = BackColor
        If BackColor <> Color.Transparent And CheckedBackcolor = Color.Transparent Then CheckedBackcolor = BackColor

        SetDrawingColor()
        Invalidate()
    End Sub
    Protected Overrides Sub OnForeColorChanged(e As EventArgs)
        SetDrawingColor()
        Invalidate()
    End Sub
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Enabling again brings back the normal colours that OnPaint replaced with gray.
        SetDrawingColor()
    End Sub
    ''' <summary>
    ''' Each click on a checkable label flips Checked, which repaints and raises CheckedChanged.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        If IsCheckable Then Checked = Not Checked

    End Sub
    ''' <summary>
    ''' The hover colours stay in place until OnMouseLeave calls SetDrawingColor again.
    ''' </summary>
    Protected Overrides Sub OnMouseHover(e As EventArgs)
        MyBase.OnMouseHover(e)
        If IsMouseActive Then
            myDrawingColor = HoverForeColor
            myDrawingBackColor = HoverBackcolor
            Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        If IsMouseActive Then
            SetDrawingColor()
            Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnPaint(pevent As System.Windows.Forms.PaintEventArgs)
        If Enabled Then
            ' Resyncs only while the drawing colour still equals ForeColor. A hover colour from
            ' OnMouseHover therefore survives repaints, while a checked label still drawn in
            ' ForeColor picks up CheckedForeColor.
            If IsCheckable = True And myDrawingColor = ForeColor Then
                SetDrawingColor()
            End If
            myDrawingShadowColor = ShadowColor
        Else
            ' These overwrite the drawing colours, and the normal colours return when
            ' SetDrawingColor runs again, as it does on enabling.
            myDrawingColor = Color.LightGray
            myDrawingShadowColor = Color.DarkGray
        End If

        Dim Recta As Rectangle = ClientRectangle
        ' If both offsets are zero or negative, offset is at most 0 and the loop below draws no
        ' shadow.
        Dim offset As Integer = Math.Max(ShadowOffsets.X, ShadowOffsets.Y)
        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' Recta is reused, so the moves add up. With (4,2) the offset is 4 and each pass moves by
        ' (1,2), so the layers end at (4,8).
        For i As Integer = 1 To offset
            ' With ShadowOffsets (3,3), offset is 3, each pass moves the rectangle by (1,1),
            ' and the alpha runs 67, 33, 0, so the layer nearest the text is the darkest and
            ' the last one cannot be seen.
            ' A zero offset leaves the shadow unmoved along its axis.
            Recta.Offset(If(ShadowOffsets.X = 0, 0, offset / ShadowOffsets.X), If(ShadowOffsets.Y = 0, 0, offset / ShadowOffsets.Y))
            pevent.Graphics.DrawString(Text, Font, New SolidBrush(Color.FromArgb(100 - 100 * i / offset, myDrawingShadowColor)), Recta, TextAlignFormat)
        Next

        ' The text itself is drawn last, over all the shadow layers, at the unshifted client
        ' rectangle.
        pevent.Graphics.DrawString(Text, Font, New SolidBrush(myDrawingColor), ClientRectangle, TextAlignFormat)
    End Sub
    Protected Overrides Sub OnPaintBackground(pevent As System.Windows.Forms.PaintEventArgs)
        ' When BackColor is Transparent, the base draws the parent through, so the hover and
        ' checked back colours never show.
        If BackColor = Color.Transparent Then
            MyBase.OnPaintBackground(pevent)
        Else
            With pevent.Graphics
                Using brush As New SolidBrush(myDrawingBackColor)
                    .FillRectangle(brush, New Rectangle(0, 0, Width, Height))
                End Using
            End With
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Each assignment here runs the matching property logic. Setting ForeColor runs
    ''' OnForeColorChanged and therefore SetDrawingColor.
    ''' </summary>
    Private Sub CustomizeLayout()
        AutoSize = False
        ForeColor = Color.White
        CheckedForeColor = Color.DarkOrange
        HoverForeColor = Color.LimeGreen
        BackColor = Color.Transparent
        CheckedBackcolor = Color.Transparent
        HoverBackcolor = Color.Transparent
        Font = New Font("Segoe UI", 12)
    End Sub

    Public Sub DisableFlashing()
        isFlashingEnabled = False
    End Sub

    Public Sub EnableFlashing()
        ' A second call while flashing is already on does nothing, so at most one loop is active
        ' at a time.
        If Not isFlashingEnabled Then
            isFlashingEnabled = True
            myThread = New Threading.Thread(AddressOf MakeFlashing)
            ' As a background thread it does not keep the process alive after the forms close.
            myThread.IsBackground = True
            myThread.Start()
        End If
    End Sub
    Private Sub MakeFlashing()
        ' After DisableFlashing the loop stops on its next pass, up to FlashingInterval later, and
        ' also once EnableFlashing has started a newer thread. The label is shown and hidden on its
        ' own thread, through Invoke, once its window exists.
        ' A window closed meanwhile makes Invoke throw, and the flashing ends there.
        Try
            Do While isFlashingEnabled AndAlso myThread Is Threading.Thread.CurrentThread
                If IsHandleCreated Then Invoke(New MethodInvoker(Sub()
                                                                     Visible = Not Visible
                                                                     Refresh()
                                                                 End Sub))
                Threading.Thread.Sleep(FlashingInterval)
            Loop
            ' Leaves the label visible once flashing stops, even if the last toggle had hidden it.
            If Not Visible AndAlso IsHandleCreated Then
                Invoke(New MethodInvoker(Sub()
                                             Visible = True
                                             Refresh()
                                         End Sub))
            End If
        Catch ex As InvalidOperationException
        End Try
    End Sub
    ''' <summary>
    ''' Turning AutoSize on makes the label take its text's size. The shadow room is then added and
    ''' the size is frozen. A 80x25 text size with offsets (3,3) becomes 84x29.
    ''' </summary>
    Public Sub Resize()
        AutoSize = True
        Dim newSize As New Size(Size.Width + ShadowOffsets.X + 1, Size.Height + ShadowOffsets.Y + 1)
        AutoSize = False
        Size = newSize
        Refresh()
    End Sub
    ''' <summary>
    ''' The vertical part of ContentAlignment (Top, Middle, Bottom) maps to LineAlignment as Near,
    ''' Center, Far. The horizontal part (Left, Center, Right) maps to Alignment the same way.
    ''' </summary>
    Public Sub SetAlignement()
        ' Mono's Label constructor sets TextAlign before the field initializers have run.
        If TextAlignFormat Is Nothing Then Exit Sub
        Select Case _TextAlign
            Case System.Drawing.ContentAlignment.TopLeft
                TextAlignFormat.Alignment = StringAlignment.Near
                TextAlignFormat.LineAlignment = StringAlignment.Near
            Case System.Drawing.ContentAlignment.TopCenter
                TextAlignFormat.Alignment = StringAlignment.Center
                TextAlignFormat.LineAlignment = StringAlignment.Near
            Case System.Drawing.ContentAlignment.TopRight
                TextAlignFormat.Alignment = StringAlignment.Far
                TextAlignFormat.LineAlignment = StringAlignment.Near
            Case System.Drawing.ContentAlignment.MiddleLeft
                TextAlignFormat.Alignment = StringAlignment.Near
                TextAlignFormat.LineAlignment = StringAlignment.Center
            Case System.Drawing.ContentAlignment.MiddleCenter
                TextAlignFormat.Alignment = StringAlignment.Center
                TextAlignFormat.LineAlignment = StringAlignment.Center
            Case System.Drawing.ContentAlignment.MiddleRight
                TextAlignFormat.Alignment = StringAlignment.Far
                TextAlignFormat.LineAlignment = StringAlignment.Center
            Case System.Drawing.ContentAlignment.BottomLeft
                TextAlignFormat.Alignment = StringAlignment.Near
                TextAlignFormat.LineAlignment = StringAlignment.Far
            Case System.Drawing.ContentAlignment.BottomCenter
                TextAlignFormat.Alignment = StringAlignment.Center
                TextAlignFormat.LineAlignment = StringAlignment.Far
            Case System.Drawing.ContentAlignment.BottomRight
                TextAlignFormat.Alignment = StringAlignment.Far
                TextAlignFormat.LineAlignment = StringAlignment.Far
        End Select
    End Sub
    Private Sub SetDefaultControlStyles()
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, False)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub
    ''' <summary>
    ''' The checked colours apply only when the label is both checkable and checked. In every other
    ''' case the plain ForeColor and BackColor are used.
    ''' </summary>
    Public Sub SetDrawingColor()
        If IsCheckable Then
            If Checked Then
                myDrawingColor = CheckedForeColor
                myDrawingBackColor = CheckedBackcolor
            Else
                myDrawingColor = ForeColor
                myDrawingBackColor = BackColor
            End If
        Else
            myDrawingColor = ForeColor
            myDrawingBackColor = BackColor
        End If
    End Sub
#End Region


#Region "Control Properties"

    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "Color.Transparent")> _
    <Description("The backcolor assumed when mouse is over the control.")> _
    Public Property HoverBackcolor As Color

    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "Color.Azure")> _
    <Description("The forecolor assumed when mouse is over the control.")> _
    Public Property HoverForeColor As Color

    <Category("Behavior")> _
    <DefaultValue(GetType(Boolean), "False")> _
    <Description("Sets if the control can assume the raised checked status.")> _
    Public Property IsCheckable As Boolean

    <Category("Behavior")> _
    <DefaultValue(GetType(Boolean), "True")> _
    <Description("Sets if the control reacts when the mouse is over.")> _
    Public Property IsMouseActive As Boolean

    <Category("Behavior")> _
    <DefaultValue(GetType(Integer), "250")> _
    <Description("The flashing interval in milliseconds.")> _
    Public Property FlashingInterval As Integer

    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "Color.Black")> _
    <Description("The color of the shadows.")> _
    Public Property ShadowColor As Color

    ''' <summary>
    ''' OnPaint steps the shadow by the larger of the two values, and Resize adds both of them to
    ''' the size.
    ''' </summary>
    <Category("Appearance")> _
    <Description("The shadow offsets.")> _
    Public Property ShadowOffsets As Point

#End Region

#Region "Overridden Properties"

    ''' <summary>
    ''' Hidden from the designer and from IntelliSense, but it still passes straight through to the
    ''' base property.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property FlatStyle As FlatStyle
        Get
            Return MyBase.FlatStyle
        End Get
        Set(value As FlatStyle)
            MyBase.FlatStyle = value
        End Set
    End Property

    Public Shadows Property Checked As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            ' CheckedChanged is raised on every assignment, even when the value does not change.
            _Checked = value
            SetDrawingColor()
            Invalidate()
            RaiseEvent CheckedChanged(Me)
        End Set
    End Property
    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "Color.Trasparent")> _
    <Description("The backcolor assumed when the control is checked.")> _
    Public Property CheckedBackcolor As Color
        Get
            Return _CheckedBackColor
        End Get
        Set(value As Color)
            _CheckedBackColor = value
            ' When the label is checkable and checked, the checked colour is written into
            ' BackColor itself. That runs OnBackColorChanged and so SetDrawingColor.
            If IsCheckable Then
                If Checked AndAlso BackColor <> _CheckedBackColor Then
                    BackColor = _CheckedBackColor
                End If
                Invalidate()
            End If
        End Set
    End Property
    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "Color.Limegreen")> _
    <Description("The forecolor assumed when the control is checked.")> _
    Public Property CheckedForeColor As Color
        Get
            Return _CheckedForeColor
        End Get
        Set(value As Color)
            _CheckedForeColor = value
            ' Otherwise the colour is only stored, and SetDrawingColor picks it up on the next
            ' check.
            If IsCheckable And Checked Then
                myDrawingColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Category("Behavior")> _
    <DefaultValue(GetType(Boolean), "False")> _
    <Description("Sets if the control is flashing.")> _
    Public Property IsFlashing As Boolean
        Set(value As Boolean)
            ' Only changes made through this property update _IsFlashing. Calling EnableFlashing
            ' or DisableFlashing directly leaves it as it was.
            If _IsFlashing <> value Then
                _IsFlashing = value
                If _IsFlashing Then
                    EnableFlashing()
                Else
                    DisableFlashing()
                End If
            End If
        End Set
        Get
            Return _IsFlashing
        End Get
    End Property
    Public Overrides Property TextAlign As System.Drawing.ContentAlignment
        Get
            Return _TextAlign
        End Get
        Set(value As System.Drawing.ContentAlignment)
            _TextAlign = value
            ' OnPaint draws through TextAlignFormat, so this call is what makes a new alignment
            ' take effect. Outside design mode it shows at the next repaint.
            SetAlignement()
            If DesignMode Then
                Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "Custom Events"

    ''' <summary>
    ''' Carries only the sender, and it is raised from the Checked setter.
    ''' </summary>
    Public Event CheckedChanged(ByVal sender As Object)

#End Region

End Class

''' <summary> i68TextBox </summary>
Public Class i68TextBox
    Inherits TextBox

#Region "Enums"
    ''' <summary>
    ''' Only Fixed3D uses the native border. Every other value except None is drawn by WndProc.
    ''' </summary>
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
    ''' The last colour assigned through ForeColor, which is restored when the control is enabled
    ''' again.
    ''' </summary>
    Private StoredForecolor As Color
    ''' <summary>
    ''' Set by BorderMode, and tells the WM_PAINT branch whether to draw a border.
    ''' </summary>
    Private HavetoDrawBorder As Boolean
    Private _BorderMode As BorderStyles
    Public Enum DisabledModeColor
        StandardGray
        CurrentForecolor
        CurrentDisabledColor
    End Enum
#End Region

#Region "Control Properties"

    Public Property BorderColor As Color

    ''' <summary>
    ''' Compared against DisabledModeColor values in WndProc. Any value that matches neither handled
    ''' case falls through to the base's own disabled handling.
    ''' </summary>
    Public Property DisabledColorMode As Integer

    Public Property DisabledColor As Color


    'For some reason the Shadows does not work on declaration list
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Browsable(False)> _
    Public Shadows Property BorderStyle As BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            MyBase.BorderStyle = value
        End Set
    End Property


    Public Property BorderMode As BorderStyles
        Get
            Return _BorderMode
        End Get
        Set(value As BorderStyles)
            ' Every drawn mode turns the native border off so that it does not show inside the
            ' drawn one.
            Select Case value
                Case BorderStyles.Fixed3D
                    BorderStyle = BorderStyle.Fixed3D
                    HavetoDrawBorder = False
                Case BorderStyles.FixedBold
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedDouble
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedPadded
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.FixedSingle, BorderStyles.FixedEnlarged, BorderStyles.InsetSingle
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = True
                Case BorderStyles.None
                    BorderStyle = BorderStyle.None
                    HavetoDrawBorder = False
            End Select
            _BorderMode = value
            ' Outside design mode the new border appears at the next WM_PAINT.
            If DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property
#End Region

#Region "Overridden Properties"

    Public Overrides Property ForeColor As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            ' Every assignment here also saves the colour, whereas writes to MyBase.ForeColor do
            ' not.
            MyBase.ForeColor = value
            StoreForecolor()
        End Set
    End Property
#End Region

#Region "Constructor"
    Sub New()
        CustomizeLayout()
    End Sub
#End Region

#Region "Methods"
    Protected Sub CustomizeLayout()
        Enabled = True
        ' The border takes the fore colour as it is at construction. Later ForeColor changes do
        ' not recolour it.
        BorderColor = ForeColor
        DisabledColor = Color.SkyBlue
        DisabledColorMode = DisabledModeColor.CurrentForecolor
        BorderMode = BorderStyles.FixedSingle
        StoreForecolor()
        Refresh()
    End Sub
#End Region

    Protected Sub StoreForecolor()
        StoredForecolor = ForeColor
    End Sub
    ''' <summary>
    ''' Mono's X11 driver never sends WM_ENABLE, so there a change of Enabled is passed to WndProc
    ''' as one, before the base raises EnabledChanged.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then WndProc(Message.Create(IntPtr.Zero, &HA, IntPtr.Zero, IntPtr.Zero))
        MyBase.OnEnabledChanged(e)
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &HA
                ' WM_ENABLE. On enabling, the saved colour goes back through ForeColor, and the
                ' message then reaches the base.
                If Enabled Then
                    ForeColor = StoredForecolor
                Else
                    Select Case DisabledColorMode
                        Case DisabledModeColor.CurrentForecolor
                            ' Returns without passing the message to the base, so the current fore
                            ' colour stays as it is.
                            Exit Sub
                        Case DisabledModeColor.CurrentDisabledColor
                            ' The base property shows the colour without storing it, so the
                            ' enabled colour survives for re-enabling.
                            MyBase.ForeColor = DisabledColor
                            Exit Sub
                    End Select
                End If
            ' WM_PAINT. The border is drawn before the base paints, and it lies outside the
            ' control's bounds.
            Case &HF
                If HavetoDrawBorder Then
                    ' The border rectangles use Location, which is in parent coordinates, so they
                    ' need the parent's surface. A drawn mode therefore requires the control to
                    ' have a parent.
                    Dim G As Graphics = Parent.CreateGraphics
                    Select Case BorderMode
                        Case BorderStyles.FixedSingle
                            ' At Location (10,20) with size 100x20, this is (9,19,102,22): a
                            ' 1-pixel line touching the control on every side.
                            Dim BorderRec As New Rectangle(Location.X - 1, Location.Y - 1, Width + 2, Height + 2)
                            ControlPaint.DrawBorder(G, BorderRec, BorderColor, 1, ButtonBorderStyle.Solid, _
                                     BorderColor, 1, ButtonBorderStyle.Solid, BorderColor, 1, ButtonBorderStyle.Solid, _
                                     BorderColor, 1, ButtonBorderStyle.Solid)

                        Case BorderStyles.FixedEnlarged
                            ' A 3-pixel band in the control's own BackColor around the box, then a
                            ' 1-pixel BorderColor line one step further out. This makes the box
                            ' look wider than it is.
                            Dim BorderRec As New Rectangle(Location.X - 3, Location.Y - 2, Width + 5, Height + 4)
                            ControlPaint.DrawBorder(G, BorderRec, Me.BackColor, 3, ButtonBorderStyle.Solid, _
                                                     Me.BackColor, 3, ButtonBorderStyle.Solid, Me.BackColor, 3, ButtonBorderStyle.Solid, _
                                                     Me.BackColor, 3, ButtonBorderStyle.Solid)
                            'Bigger Rec
                            Dim BorderRecHelp As New Rectangle(Location.X - 4, Location.Y - 3, Width + 7, Height + 6)
                            ControlPaint.DrawBorder(G, BorderRecHelp, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                    BorderColor, 1, ButtonBorderStyle.Solid, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                    BorderColor, 1, ButtonBorderStyle.Solid)

                        Case BorderStyles.FixedDouble
                            Dim BorderRec As New Rectangle(Location.X - 1, Location.Y - 1, Width + 2, Height + 2)
                            ControlPaint.DrawBorder(G, BorderRec, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                     BorderColor, 1, ButtonBorderStyle.Solid, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                     BorderColor, 1, ButtonBorderStyle.Solid)

                            ' The inner line sits at 1 pixel out and this one at 3 pixels out,
                            ' leaving a 1-pixel gap of parent background between them.
                            Dim BorderRecHelp As New Rectangle(Location.X - 3, Location.Y - 3, Width + 6, Height + 6)
                            ControlPaint.DrawBorder(G, BorderRecHelp, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                    BorderColor, 1, ButtonBorderStyle.Solid, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                    BorderColor, 1, ButtonBorderStyle.Solid)


                        Case BorderStyles.FixedBold
                            ' A 3-pixel line inside a rectangle 3 pixels out fills the whole ring
                            ' that touches the control.
                            Dim BorderRec As New Rectangle(Location.X - 3, Location.Y - 3, Width + 6, Height + 6)
                            ControlPaint.DrawBorder(G, BorderRec, BorderColor, 3, ButtonBorderStyle.Solid, _
                                                    BorderColor, 3, ButtonBorderStyle.Solid, BorderColor, 3, ButtonBorderStyle.Solid, _
                                                    BorderColor, 3, ButtonBorderStyle.Solid)

                        Case BorderStyles.FixedPadded
                            ' Only the outermost pixel of that ring is drawn, leaving a 2-pixel
                            ' gap next to the control.
                            Dim BorderRec As New Rectangle(Location.X - 3, Location.Y - 3, Width + 6, Height + 6)
                            ControlPaint.DrawBorder(G, BorderRec, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                     BorderColor, 1, ButtonBorderStyle.Solid, BorderColor, 1, ButtonBorderStyle.Solid, _
                                                     BorderColor, 1, ButtonBorderStyle.Solid)

                        Case BorderStyles.InsetSingle
                            Dim BorderRec As New Rectangle(Location.X - 1, Location.Y - 1, Width + 2, Height + 2)
                            ' Same rectangle as FixedSingle, but with inset shading of BorderColor
                            ' for a sunken look.
                            ControlPaint.DrawBorder(G, BorderRec, BorderColor, 1, ButtonBorderStyle.Inset, _
                                                     BorderColor, 1, ButtonBorderStyle.Inset, BorderColor, 1, ButtonBorderStyle.Inset, _
                                                     BorderColor, 1, ButtonBorderStyle.Inset)

                    End Select
                    ' The Graphics from CreateGraphics is released after each paint.
                    G.Dispose()
                End If
        End Select
        ' Reached by every message except the two WM_ENABLE cases that exit early.
        MyBase.WndProc(m)
    End Sub
End Class
