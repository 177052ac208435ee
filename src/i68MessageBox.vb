' Builds a borderless, always-on-top modal dialog whose controls, size and colours depend on a
' DialogStyles value chosen at construction. Each constructor stores the style, title and message
' (or loads a file into the log box), then calls CustomizeLayout. CustomizeLayout picks a height
' from the text length, runs SetFonts, SetColors and SetControls in that order, and adds only the
' controls that style uses. The button handlers set DialogResult and close the form, and
' ShowMessage, ShowFile and ShowFilenameQuery show it modally. OnPaintBackground paints a diagonal
' gradient and a two-tone border from the style's colours.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D


Public Class i68MessageBox
    Inherits Form

    ''' <summary>
    ''' Styles 0 to 3 show a single Ok button, 4 to 6 Yes/No, 7 to 9 Yes/No/Cancel, 10 and 11 input
    ''' boxes and 12 and 13 a scrolling log. Within each button group the Alert or Exception prefix
    ''' selects yellow or red instead of green.
    ''' </summary>
    Enum DialogStyles
        Information = 0
        Alert = 1
        Exception = 2
        BlockingError = 3
        QuestionYN = 4
        AlertYN = 5
        ExceptionYN = 6
        QuestionYNC = 7
        AlertYNC = 8
        ExceptionYNC = 9
        GenericInput = 10
        RangeInput = 11
        InfoReport = 12
        InfoReportRTF = 13
    End Enum

    Private _BorderStyle As ButtonBorderStyle
    Private _BorderSize As Single
    Friend WithEvents lblTitle As i68Label
    Friend WithEvents lblMessage As i68Label
    ''' <summary>
    ''' Created when the field is initialized, unlike the other controls, so the FileInfo
    ''' constructor can load text into it before CustomizeLayout runs.
    ''' </summary>
    Friend WithEvents rtbLog As New i68RichTextBox
    Friend WithEvents txtInput As i68MaskedTextBox
    Friend WithEvents txtRange As i68MaskedTextBox
    Friend WithEvents btnOk As i68Button
    Friend WithEvents btnNo As i68Button
    Friend WithEvents btnCancel As i68Button
    Friend WithEvents btnYes As i68Button
    Dim colorWhite As Color = Color.FromArgb(255, 250, 250, 250)
    Dim colorRed As Color = Color.FromArgb(255, 215, 65, 55)
    Dim colorYellow As Color = Color.FromArgb(255, 225, 155, 60)
    Dim colorGreen As Color = Color.FromArgb(255, 70, 200, 115)
    Dim colorBlue As Color = Color.FromArgb(255, 75, 145, 230)
    ''' <summary>
    ''' Set by SetColors from the style; Light and Dark variants colour the gradient, border, title
    ''' and buttons.
    ''' </summary>
    Dim MasterColor As Color
    Dim LightColor As Color
    Dim DarkColor As Color

    Dim FontSize As Integer
    Dim ButtonsFont As Font
    Dim MessageFont As Font
    Dim TitleFont As Font

    Private Sub CustomizeLayout()

        StartPosition = FormStartPosition.CenterScreen

        TopMost = True

        DialogMode = DialogStyles.Information
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        BorderStyle = ButtonBorderStyle.Solid
        BorderSize = 4.0F

        Dim estimated As Integer
        ' A loaded log's length takes priority over the message length when sizing. Len returns 0
        ' for a Nothing message.
        If rtbLog.TextLength = 0 Then estimated = Len(Message) Else estimated = rtbLog.TextLength
        ' Cases are tried in order, so exactly 200 gives 255 and exactly 300 gives 295. Lengths
        ' from 301 to 1000 fall to Case Else at 395. For example, a 150-character message gives
        ' 255, or 305 for an input style.
        Select Case estimated
            Case Is < 100
                Height = 215
            Case 100 To 200
                Height = 255
            Case 200 To 300
                Height = 295
            Case Is > 1000
                Height = 720
            Case Else
                Height = 395
        End Select
        ' The input styles set their boxes between the message and the buttons, so they are 50
        ' pixels taller and keep the message as high as in the other styles.
        If DialogStyle = DialogStyles.GenericInput Or DialogStyle = DialogStyles.RangeInput Then Height += 50
        Width = 520
        ' Places the dialog above vertical centre. For example, a 1040-pixel working area and a
        ' 255-pixel form give (1040 - 255) / 2.5 = 314.
        Top = (SystemInformation.WorkingArea.Height - Me.Height) / 2.5

        ' The order matters. SetControls reads the fonts and colours these calls set, and it must
        ' run after Height and Width are final because every position is computed from them.
        SetFonts()
        SetColors()
        SetControls()

        ' Every control is created in SetControls, but only those the style needs are added to the
        ' form.
        Select Case DialogStyle
            Case DialogStyles.Information, DialogStyles.Alert, DialogStyles.Exception, DialogStyles.BlockingError
                Controls.Add(lblMessage)
                Controls.Add(btnOk)
                ActiveControl = btnOk


            Case DialogStyles.QuestionYN, DialogStyles.AlertYN, DialogStyles.ExceptionYN
                Controls.Add(lblMessage)
                Controls.Add(btnYes)
                Controls.Add(btnNo)
                ' Focus starts on No, so Enter handled by btnNo_KeyUp answers No unless the user
                ' moves focus.
                ActiveControl = btnNo
            Case DialogStyles.QuestionYNC, DialogStyles.AlertYNC, DialogStyles.ExceptionYNC
                Controls.Add(lblMessage)
                Controls.Add(btnYes)
                Controls.Add(btnNo)
                Controls.Add(btnCancel)
                ' Focus starts on Cancel, so Enter answers Cancel by default.
                ActiveControl = btnCancel
            Case DialogStyles.GenericInput
                Controls.Add(lblMessage)
                Controls.Add(txtInput)
                Controls.Add(btnOk)
                Controls.Add(btnCancel)
                ActiveControl = txtInput
            Case DialogStyles.RangeInput
                Controls.Add(lblMessage)
                Controls.Add(txtInput)
                Controls.Add(txtRange)
                Controls.Add(btnOk)
                Controls.Add(btnCancel)
                ActiveControl = txtInput
            Case DialogStyles.InfoReport, DialogStyles.InfoReportRTF
                Controls.Add(rtbLog)
                Controls.Add(btnOk)

        End Select

        ' The title label is added for every style, after the style-specific controls.
        Controls.Add(lblTitle)

    End Sub

    Private Sub DrawArea(ByVal g As Graphics, ByVal rectangle As Rectangle)
        ' A gradient brush cannot be built over a zero-sized rectangle, so an empty dimension is
        ' widened to 1.
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        Dim brush As LinearGradientBrush = New LinearGradientBrush(rectangle, _
            LightColor, DarkColor, LinearGradientMode.ForwardDiagonal)
        Dim path As GraphicsPath = New GraphicsPath()

        path.AddRectangle(rectangle)
        g.FillPath(brush, path)

        brush.Dispose()
        path.Dispose()
    End Sub

    Private Sub DrawBorder(ByVal g As Graphics, ByVal rectangle As Rectangle)
        If rectangle.Width = 0 Then rectangle.Width += 1
        If rectangle.Height = 0 Then rectangle.Height += 1

        ' Drawing goes to a Graphics obtained from the window handle rather than the one passed
        ' in, and that Graphics is disposed at the end.
        g = Graphics.FromHwnd(Me.Handle)

        Dim e As New PaintEventArgs(g, rectangle)

        ' Top and left edges use LightColor and bottom and right use DarkColor, all with the same
        ' width and style, giving a raised edge.
        ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, LightColor, CInt(_BorderSize), _BorderStyle, LightColor, CInt(_BorderSize), _BorderStyle, DarkColor, CInt(_BorderSize), _BorderStyle, DarkColor, CInt(_BorderSize), _BorderStyle)

        g.Dispose()
        e.Dispose()
    End Sub

    Public Sub SetColors()

        Select Case DialogStyle
            Case DialogStyles.Information, DialogStyles.QuestionYN, DialogStyles.QuestionYNC, DialogStyles.GenericInput, DialogStyles.RangeInput
                MasterColor = colorGreen
            Case DialogStyles.Alert, DialogStyles.AlertYN, DialogStyles.AlertYNC
                MasterColor = colorYellow
            Case DialogStyles.BlockingError, DialogStyles.ExceptionYN, DialogStyles.ExceptionYNC, DialogStyles.Exception
                MasterColor = colorRed
            Case DialogStyles.InfoReport, DialogStyles.InfoReportRTF
                MasterColor = colorBlue
        End Select

        BackColor = MasterColor

        ' Light and Dark shift the master colour toward white and black. The same values feed the
        ' gradient, so a green dialog fades from pale green to deep green.
        LightColor = ControlPaint.Light(MasterColor, 0.55)
        DarkColor = ControlPaint.Dark(MasterColor, 0.35)
    End Sub

    Public Sub SetControls()
        lblTitle = New i68Label
        ' Title and Message must already be set when this runs, because their values are copied
        ' into the labels here.
        lblTitle.Text = Title
        lblTitle.Font = TitleFont
        ' With the fixed width of 520, the title is 520 - 52 = 468 wide and starts at (520 - 468)
        ' / 2 = 26, so it is centred.
        lblTitle.Width = CInt(Me.Width - (Me.Width * 0.1))
        lblTitle.Top = 24
        lblTitle.Left = (Me.Width - lblTitle.Width) / 2
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.BorderStyle = Windows.Forms.BorderStyle.None
        lblTitle.ShadowOffsets = New Point(2, 3)
        lblTitle.ShadowColor = colorWhite
        lblTitle.ForeColor = DarkColor
        lblTitle.BackColor = LightColor
        lblTitle.IsMouseActive = False

        lblMessage = New i68Label
        lblMessage.Text = Message
        lblMessage.Font = MessageFont
        lblMessage.Top = 62
        lblMessage.Width = CInt(Me.Width - (Me.Width * 0.08))
        lblMessage.Left = CInt(Me.Width * 0.05)
        lblMessage.TextAlign = ContentAlignment.TopLeft
        lblMessage.ForeColor = colorWhite
        lblMessage.BackColor = Color.Transparent
        lblMessage.ShadowOffsets = New Point(2, 3)
        lblMessage.ShadowColor = Color.Black
        lblMessage.IsMouseActive = False

        ' Text loaded from a file is kept. Only an empty log takes the message.
        If rtbLog.TextLength = 0 Then rtbLog.Text = Message
        rtbLog.Font = MessageFont
        rtbLog.Top = 62
        rtbLog.Width = CInt(Me.Width - (Me.Width * 0.1))
        rtbLog.Left = CInt(Me.Width * 0.05)
        rtbLog.ForeColor = colorWhite
        rtbLog.BackColor = Color.Transparent
        rtbLog.BorderStyle = Windows.Forms.BorderStyle.None
        rtbLog.ScrollBars = RichTextBoxScrollBars.Vertical
        rtbLog.DetectUrls = False

        btnOk = New i68Button
        btnOk.Height = 48
        ' Buttons are 48 high and placed 76 above the form's bottom, leaving 28 pixels below them.
        btnOk.Top = Me.Height - 76
        btnOk.Font = ButtonsFont
        btnOk.Text = "Ok"
        btnOk.BackColor = MasterColor
        btnOk.BorderColor = DarkColor
        btnOk.HoverBackColor = LightColor
        btnOk.ForeColor = DarkColor
        btnOk.HoverForeColor = DarkColor
        btnOk.IsMouseActive = True

        btnNo = New i68Button
        btnNo.Height = 48
        btnNo.Top = Me.Height - 76
        btnNo.Font = ButtonsFont
        btnNo.Text = "No"
        btnNo.BackColor = MasterColor
        btnNo.BorderColor = DarkColor
        btnNo.HoverBackColor = LightColor
        btnNo.ForeColor = DarkColor
        btnNo.HoverForeColor = DarkColor
        btnNo.IsMouseActive = True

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

        btnYes = New i68Button
        btnYes.Height = 48
        btnYes.Top = Me.Height - 76
        btnYes.Font = ButtonsFont
        btnYes.Text = "Yes"
        btnYes.BackColor = MasterColor
        btnYes.BorderColor = DarkColor
        btnYes.HoverBackColor = LightColor
        btnYes.ForeColor = DarkColor
        btnYes.HoverForeColor = DarkColor
        btnYes.IsMouseActive = True

        txtInput = New i68MaskedTextBox
        txtInput.Font = MessageFont
        txtInput.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        ' Input boxes sit 132 above the bottom, 56 above the buttons. For a 265-high input dialog,
        ' txtInput.Top is 133 and the buttons are at 189.
        txtInput.Top = Me.Height - 132
        txtInput.BorderColor = DarkColor
        txtInput.BackColor = colorWhite
        txtInput.ForeColor = DarkColor

        txtRange = New i68MaskedTextBox
        txtRange.Font = MessageFont
        txtRange.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        txtRange.Top = Me.Height - 132
        txtRange.BorderColor = DarkColor
        txtRange.BackColor = colorWhite
        txtRange.ForeColor = DarkColor

        ' Widths divide the 520-pixel form into fifths or tenths. Ok alone is 104 wide at 208,
        ' which is centred. Yes/No sit at 104 and 312. Yes/No/Cancel are 104 wide at 52, 208 and
        ' 364.
        Select Case DialogStyle
            Case DialogStyles.Information, DialogStyles.Alert, DialogStyles.Exception, DialogStyles.BlockingError
                lblMessage.Height = Me.Height - 160
                btnOk.Width = Me.Width / 5
                btnOk.Left = (Me.Width / 5) * 2
            Case DialogStyles.QuestionYN, DialogStyles.AlertYN, DialogStyles.ExceptionYN
                lblMessage.Height = Me.Height - 160
                btnYes.Width = Me.Width / 5
                btnNo.Width = Me.Width / 5
                btnYes.Left = (Me.Width / 5) * 1
                btnNo.Left = (Me.Width / 5) * 3
            Case DialogStyles.QuestionYNC, DialogStyles.AlertYNC, DialogStyles.ExceptionYNC
                lblMessage.Height = Me.Height - 160
                btnYes.Width = (Me.Width / 10) * 2
                btnNo.Width = (Me.Width / 10) * 2
                btnCancel.Width = (Me.Width / 10) * 2
                btnYes.Left = (Me.Width / 10) * 1
                btnNo.Left = (Me.Width / 10) * 4
                btnCancel.Left = (Me.Width / 10) * 7
            Case DialogStyles.GenericInput
                btnOk.Width = (Me.Width / 5)
                btnCancel.Width = (Me.Width / 5)
                btnOk.Left = (Me.Width / 5) * 1
                btnCancel.Left = (Me.Width / 5) * 3
                ' The extra 50 pixels added in CustomizeLayout go to the input box, so the message
                ' area stays 265 - 210 = 55 high, the same as 215 - 160 in the plain styles.
                lblMessage.Height = Me.Height - 210
                txtInput.Width = (Me.Width * 0.5)
                txtInput.Left = (Me.Width * 0.255)
            Case DialogStyles.RangeInput
                btnOk.Width = (Me.Width / 5)
                btnCancel.Width = (Me.Width / 5)
                btnOk.Left = (Me.Width / 5) * 1
                btnCancel.Left = (Me.Width / 5) * 3
                lblMessage.Height = Me.Height - 210
                ' Two 208-wide boxes at 49 and 263 sit side by side with a 6-pixel gap.
                txtInput.Width = (Me.Width * 0.4)
                txtInput.Left = (Me.Width * 0.095)
                txtRange.Width = (Me.Width * 0.4)
                txtRange.Left = (Me.Width * 0.505)
            Case DialogStyles.InfoReport, DialogStyles.InfoReportRTF
                ' The log fills from its top of 62 down to 93 above the bottom, just above the Ok
                ' button.
                rtbLog.Height = Me.Height - 155
                btnOk.Width = Me.Width / 5
                btnOk.Left = (Me.Width / 5) * 2

        End Select
    End Sub

    Public Sub SetFonts()
        Dim messageBoxFont As String = "Segoe UI"

        MessageFont = New Font(messageBoxFont, 9, FontStyle.Regular)
        TitleFont = New Font(messageBoxFont, 10, FontStyle.Bold)
        ButtonsFont = New Font(messageBoxFont, 10, FontStyle.Bold)

    End Sub

    Public Function ShowFile(ByVal filename As Object) As Boolean
        Try
            ' The Object argument is late-bound to the String overloads. When the file is absent,
            ' the dialog is not shown. Any exception from the check, the load or the dialog is
            ' caught and returns False.
            If System.IO.File.Exists(filename) Then
                rtbLog.LoadFile(filename, RichTextBoxStreamType.PlainText)
                Me.ShowDialog()
            End If
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function

    Public Function ShowMessage() As DialogResult
        ShowDialog()
        Return DialogResult
    End Function

    Public Function ShowFilenameQuery(ByRef text As String) As DialogResult
        ' The mask must be set before ShowDialog. The text is read afterwards because a closed
        ' modal form keeps its controls.
        txtInput.MaskStyle = i68MaskedTextBox.MaskStyles.AlphanumericsOnly
        ShowDialog()
        text = txtInput.Text
        Return DialogResult
    End Function

    ' Constructor
    Public Sub New(ByVal title As String, ByVal message As String)

        SuspendLayout()

        ' _DialogMode is still its default 0 here, since CustomizeLayout sets it later, so this
        ' constructor always produces the Information style.
        DialogStyle = _DialogMode
        Me.Title = title
        Me.Message = message

        CustomizeLayout()
        ResumeLayout()

    End Sub

    ' Constructor
    Public Sub New(ByVal style As DialogStyles, ByVal title As String)
        SuspendLayout()

        DialogStyle = style
        Me.Title = title

        CustomizeLayout()
        ResumeLayout()

    End Sub

    ' Constructor
    Public Sub New(ByVal style As DialogStyles, ByVal title As String, ByVal [message] As String)
        SuspendLayout()

        DialogStyle = style
        Me.Title = title
        Me.Message = [message]

        CustomizeLayout()
        ResumeLayout()
    End Sub

    ' Constructor
    Public Sub New(ByVal style As DialogStyles, ByVal title As String, ByVal [file] As System.IO.FileInfo)
        SuspendLayout()

        ' When the file is missing, the log stays empty, and Message is Nothing in this
        ' constructor. Sizing therefore uses a length of 0 and gives the 215-pixel height.
        If System.IO.File.Exists([file].FullName) Then
            ' Only InfoReportRTF parses the file as rich text. Every other style, including
            ' InfoReport, loads it as plain text.
            If style = DialogStyles.InfoReportRTF Then
                rtbLog.LoadFile([file].FullName, RichTextBoxStreamType.RichText)
            Else
                rtbLog.LoadFile([file].FullName, RichTextBoxStreamType.PlainText)
            End If
        End If
        ' The file is loaded before the style is stored, but nothing reads the style until
        ' CustomizeLayout.
        DialogStyle = style
        Me.Title = title

        CustomizeLayout()
        ResumeLayout()
    End Sub
    ''' <summary>
    ''' Each Click and Enter KeyUp pair sets the same DialogResult before closing. ShowMessage and
    ''' ShowFilenameQuery return that value.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close(DialogResult)
    End Sub
    Private Sub btnCancel_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnCancel.KeyUp
        If e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close(DialogResult)
        End If
    End Sub
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close(DialogResult)
    End Sub
    Private Sub btnOk_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnOk.KeyUp
        If e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close(DialogResult)
        End If
    End Sub
    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        DialogResult = Windows.Forms.DialogResult.No
        Close(DialogResult)
    End Sub
    Private Sub btnNo_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnNo.KeyUp
        If e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.No
            Close(DialogResult)
        End If
    End Sub
    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        DialogResult = Windows.Forms.DialogResult.Yes
        Close(DialogResult)
    End Sub
    Private Sub btnYes_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnYes.KeyUp
        If e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.Yes
            Close(DialogResult)
        End If
    End Sub

    ''' <summary>
    ''' Hides Form.Close. The argument is not read, so the result comes only from the DialogResult
    ''' property set by the caller.
    ''' </summary>
    Public Shadows Sub Close(ByVal dialogresult As DialogResult)
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' The base background is painted first, then the gradient covers the whole client area, and
    ''' the border is drawn last so it stays on top.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        DrawArea(e.Graphics, Me.ClientRectangle)
        DrawBorder(e.Graphics, Me.ClientRectangle)
    End Sub

    Public Property BorderSize() As Single
        Get
            Return _BorderSize
        End Get
        Set(value As Single)
            _BorderSize = value
            ' Values above 10 are replaced by 2, so 12 becomes 2 while 4 is kept. Nothing limits
            ' values at or below zero.
            If _BorderSize > 10 Then _BorderSize = 2
            ' Repainting on change happens only in the designer. At run time the new value shows
            ' at the next paint.
            If DesignMode Then MyBase.Invalidate()
        End Set
    End Property

    Public Overridable Property BorderStyle() As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(value As ButtonBorderStyle)
            _BorderStyle = value
            If DesignMode Then MyBase.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' CustomizeLayout sets this to Information, and only the two-argument constructor reads it,
    ''' through its backing field before that assignment.
    ''' </summary>
    Public Property DialogMode As Integer
    Public Property DialogStyle As DialogStyles
    Public Property Message As String
    Public Property Title As String

End Class
