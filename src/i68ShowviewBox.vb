' Shows a borderless, gradient-painted preview dialog for one or more files. The constructors pass
' each file to AnalyzeFile, which sorts it by extension into ElementList as text, UTF-8 text,
' HTML, font or image entries. CustomizeLayout then builds and places the title, OK button,
' scrollbar and the viewer controls the chosen DialogStyle needs, and the first element is shown.
' Moving the scrollbar routes its value through ShowElement to ShowCurrentElement. That method
' makes exactly one viewer visible for the element's type: the rich text box, the web browser or
' the image panel.
Imports System.ComponentModel, System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices, System.Runtime.InteropServices
Imports System.IO
Public Class i68ShowviewBox

    Enum DialogStyles
        AllFiles
        ImagesOnly
        TextOnly
        WebOnly
    End Enum

    Enum ElementTypes
        Text
        Utf8
        RichText
        Html
        Image
        Video
        Font
    End Enum

    ''' <summary>
    ''' One previewable item: text-like and font entries carry the path they are read from when
    ''' shown, while image entries carry a bitmap decoded up front.
    ''' </summary>
    Class Element
        Property Type As ElementTypes
        Property SourceFullName As String
        Property Image As Image
    End Class

#Region "Field Region"
	Private _BorderStyle As ButtonBorderStyle
	Private _BorderSize As Single

    Dim colorWhite As Color = Color.FromArgb(255, 250, 250, 250)
    Dim colorBlue As Color = Color.FromArgb(255, 75, 145, 230)
    Dim MasterColor As Color
    Dim LightColor As Color
    Dim DarkColor As Color
    Dim FontSize As Integer
    Dim ButtonsFont As Font
    Dim TextFont As Font
    Dim TitleFont As Font
#End Region

#Region "Property Region"

    ''' <summary>
    ''' Values above 10 are replaced by 2, so BorderSize 12 becomes 2 while 10 is kept; the value is
    ''' rounded to whole pixels when the border is drawn.
    ''' </summary>
    Property BorderSize As Single
        Get
            Return _BorderSize
        End Get
        Set(ByVal value As Single)
            _BorderSize = value
            If _BorderSize > 10 Then _BorderSize = 2
            If Me.DesignMode Then Invalidate()
        End Set
    End Property


    Public Overridable Property BorderStyle As ButtonBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(value As ButtonBorderStyle)
            _BorderStyle = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    Property CurrentElement As Element
    Property DialogMode As Integer
    Property DialogStyle As DialogStyles
    Property ElementList As New List(Of Element)
    Property IsShowviewEnabled As Boolean
    Property Title As String

#End Region

#Region "Analyze Functions"

    ''' <summary>
    ''' Adds zero or more elements for one file and returns False only when the extension is not
    ''' recognised; an .rx3 with no images still returns True after adding nothing. The constructors
    ''' ignore the result.
    ''' </summary>
    Function AnalyzeFile(ByVal file As FileInfo)
        Select Case file.Extension
            Case ".lua", ".ini", ".txt", ".nfo", ".dat"
                Dim element As New Element
                element.Type = ElementTypes.Text
                element.SourceFullName = file.FullName
                ElementList.Add(element)
            Case ".log", ".dbt", ".dbc", ".dblt", ".dblc", ".dbconv"
                Dim element As New Element
                element.Type = ElementTypes.Utf8
                element.SourceFullName = file.FullName
                ElementList.Add(element)
            Case ".bmp", ".jpg", ".png"
                Dim element As New Element
                element.Type = ElementTypes.Image
                element.Image = i68Utilities.LoadAndFreeImage(file.FullName)
                element.SourceFullName = file.FullName
                ElementList.Add(element)
            ' DDS and RX3 images are decoded here and their elements get no SourceFullName, so
            ' only the bitmap is available later.
            Case ".dds"
                Dim ddsfile As New FifaLibrary.DdsFile(file.FullName)
                Dim element As New Element
                element.Type = ElementTypes.Image
                element.Image = ddsfile.GetBitmap
                ElementList.Add(element)
            Case ".rx3"
                Dim Rx3File As New FifaLibrary.Rx3File
                Rx3File.Load(file.FullName)

                ' Each image in the RX3 becomes its own element, so one file can add several
                ' scrollbar positions.
                If Not IsNothing(Rx3File.Images) Then
                    For i As Integer = 0 To Rx3File.Images.Count - 1
                        Dim element As New Element
                        element.Type = ElementTypes.Image
                        element.Image = Rx3File.GetBitmaps(i)
                        ElementList.Add(element)


                    Next

                End If

            Case ".htm", ".html"
                Dim element As New Element
                element.Type = ElementTypes.Html
                element.SourceFullName = file.FullName
                ElementList.Add(element)
            Case ".ttf"
                Dim element As New Element
                element.Type = ElementTypes.Font
                element.SourceFullName = file.FullName
                ElementList.Add(element)
            Case Else
                Return False
        End Select
        Return True
    End Function

#End Region

#Region "Set Control Region"

    ''' <summary>
    ''' Must run after ElementList is filled and Title is set, because the scrollbar range depends
    ''' on the element count and SetControls copies Title into the label.
    ''' </summary>
    Protected Friend Sub CustomizeLayout()
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.BorderStyle = ButtonBorderStyle.Solid
        Me.BorderSize = 4
        Me.Height = 720
        Me.Width = 600
        ' Places the form slightly above centre: with a 1040-pixel working area, (1040 - 720) /
        ' 2.5 = 128.
        Me.Top = (SystemInformation.WorkingArea.Height - Me.Height) / 2.5

        ' Fonts and colours are set first because SetControls reads TitleFont, ButtonsFont,
        ' TextFont, LightColor and DarkColor.
        SetFonts()
        SetColors()
        SetControls()


        ' AllFiles adds all three viewers; the other styles add only the viewer for their kind of
        ' content. Every added viewer starts hidden until ShowCurrentElement reveals one.
        Select Case DialogStyle
            Case DialogStyles.AllFiles
                Me.Controls.Add(rtbShow)
                rtbShow.Visible = False
                Me.Controls.Add(pnlShow)
                pnlShow.Visible = False
                Me.Controls.Add(brwShow)
                brwShow.Visible = False
                Me.Controls.Add(btnStop)
                Me.Controls.Add(barScroll)

                ' With one element, or none, there is nothing to step through, so the bar is
                ' hidden.
                If ElementList.Count > 1 Then
                    barScroll.Minimum = 0
                    ' The bar reaches no further than Maximum - LargeChange + 1, so Maximum adds the
                    ' LargeChange set below to make that the last element, Count - 1.
                    barScroll.Maximum = ElementList.Count - 2 + Math.Max(1, ElementList.Count / 5)
                    barScroll.SmallChange = 1
                    barScroll.LargeChange = 1
                    ' Count / 5 is a fractional division rounded on assignment: 12 elements give
                    ' 2.4, so LargeChange becomes 2 and Maximum becomes 12.4, rounded to 12. The
                    ' reachable maximum is then 12 - 2 + 1 = 11, the last index.
                    barScroll.LargeChange = Math.Max(1, ElementList.Count / 5)
                Else
                    barScroll.Visible = False
                End If
                Me.ActiveControl = btnStop

            Case DialogStyles.ImagesOnly
                Me.Controls.Add(pnlShow)
                pnlShow.Visible = False
                Me.Controls.Add(btnStop)
                Me.Controls.Add(barScroll)
                If ElementList.Count > 1 Then
                    barScroll.Minimum = 0
                    barScroll.Maximum = ElementList.Count - 2 + Math.Max(1, ElementList.Count / 5)
                    barScroll.SmallChange = 1
                    barScroll.LargeChange = Math.Max(1, ElementList.Count / 5)
                Else
                    barScroll.Visible = False
                End If
                Me.ActiveControl = btnStop
            Case DialogStyles.TextOnly
                Me.Controls.Add(rtbShow)
                rtbShow.Visible = False
                Me.Controls.Add(btnStop)
                Me.Controls.Add(barScroll)
                If ElementList.Count > 1 Then
                    barScroll.Minimum = 0
                    barScroll.Maximum = ElementList.Count - 2 + Math.Max(1, ElementList.Count / 5)
                    barScroll.SmallChange = 1
                    barScroll.LargeChange = Math.Max(1, ElementList.Count / 5)
                Else
                    barScroll.Visible = False
                End If
                Me.ActiveControl = btnStop
            Case DialogStyles.WebOnly
                Me.Controls.Add(brwShow)
                brwShow.Visible = False
                Me.Controls.Add(btnStop)
                Me.Controls.Add(barScroll)
                If ElementList.Count > 1 Then
                    barScroll.Minimum = 0
                    barScroll.Maximum = ElementList.Count - 2 + Math.Max(1, ElementList.Count / 5)
                    barScroll.SmallChange = 1
                    barScroll.LargeChange = Math.Max(1, ElementList.Count / 5)
                Else
                    barScroll.Visible = False
                End If
                Me.ActiveControl = btnStop
        End Select

        ' The title label is added in every style, after the style-specific controls.
        Me.Controls.Add(lblTitle)
    End Sub

    Private Sub DrawArea(g As Graphics, rectangle As Rectangle)
		' LinearGradientBrush rejects a rectangle with zero width or height, so an empty area is
		' widened to one pixel.
		If rectangle.Width = 0 Then rectangle.Width += 1
		If rectangle.Height = 0 Then rectangle.Height += 1
		' The gradient runs from LightColor at the top left to DarkColor at the bottom right.
		Dim brush As New System.Drawing.Drawing2D.LinearGradientBrush(rectangle, LightColor, DarkColor, LinearGradientMode.ForwardDiagonal)
		Dim path As New GraphicsPath
		path.AddRectangle(rectangle)
		g.FillPath(brush, path)
		brush.Dispose()
		path.Dispose()
	End Sub

	Private Sub DrawBorder(g As Graphics, rectangle As Rectangle)
		If rectangle.Width = 0 Then rectangle.Width += 1
		If rectangle.Height = 0 Then rectangle.Height += 1
		' The graphics argument is replaced by a new one for the window handle, and the border is
		' drawn on that new object.
		g = Graphics.FromHwnd(Me.Handle)
		Dim args As New PaintEventArgs(g, rectangle)

		' Left and top edges use LightColor and right and bottom edges use DarkColor, giving a
		' raised look; all four edges share the same width and style.
		ControlPaint.DrawBorder(args.Graphics, args.ClipRectangle, LightColor, CInt(_BorderSize), _BorderStyle, LightColor, CInt(_BorderSize), _BorderStyle, DarkColor, CInt(_BorderSize), _BorderStyle, DarkColor, CInt(_BorderSize), _BorderStyle)
		g.Dispose()
		args.Dispose()
	End Sub

#End Region

#Region "Set Properties Region"

    ''' <summary>
    ''' LightColor and DarkColor are derived from the fixed blue by fixed percentages, so all three
    ''' colours change together if MasterColor changes.
    ''' </summary>
    Sub SetColors()
        MasterColor = colorBlue
        Me.BackColor = MasterColor
        LightColor = ControlPaint.Light(MasterColor, 0.55F)
        DarkColor = ControlPaint.Dark(MasterColor, 0.35F)
    End Sub

    ''' <summary>
    ''' Sizes are derived from the form size set just before. On the 600x720 form the label and
    ''' viewers are 540 wide at left 30 and the viewers start at 60. The button top is 720 - 68 =
    ''' 652. The scrollbar sits 40 pixels above that at 612, centred at left (600 - 300) / 2 = 150.
    ''' </summary>
    Sub SetControls()
        lblTitle = New i68Label
        lblTitle.Text = Title
        lblTitle.Font = TitleFont
        lblTitle.Width = Me.Width - Me.Width * 0.1
        lblTitle.Top = 20
        lblTitle.Left = (Me.Width - lblTitle.Width) / 2
        lblTitle.TextAlign = Drawing.ContentAlignment.MiddleCenter
        lblTitle.BorderStyle = Windows.Forms.BorderStyle.None
        lblTitle.ShadowOffsets = New Point(2, 3)
        lblTitle.ShadowColor = colorWhite
        lblTitle.ForeColor = DarkColor
        lblTitle.BackColor = LightColor
        lblTitle.IsMouseActive = False

        btnStop = New i68Button
        btnStop.Height = 48
        btnStop.Top = Me.Height - 68
        btnStop.Font = ButtonsFont
        btnStop.Text = "Ok"
        btnStop.BackColor = MasterColor
        btnStop.BorderColor = DarkColor
        btnStop.HoverBackColor = LightColor
        btnStop.ForeColor = DarkColor
        btnStop.HoverForeColor = DarkColor
        btnStop.IsMouseActive = True
        barScroll = New HScrollBar
        barScroll.Height = 25
        barScroll.Width = 300
        barScroll.Top = btnStop.Top - 40
        barScroll.Left = (Me.Width - barScroll.Width) / 2


		' rtbShow is not created here, unlike the other controls; this block only restyles the
		' existing instance.
		rtbShow.Font = TextFont
        rtbShow.Top = 60
        rtbShow.Height = Me.Height - 170
        rtbShow.Width = Me.Width - Me.Width * 0.1
        rtbShow.Left = Me.Width * 0.05
        rtbShow.ForeColor = colorWhite
        ' A transparent background lets the gradient painted by OnPaintBackground show behind the
        ' text.
        rtbShow.BackColor = Color.Transparent
        rtbShow.BorderStyle = Windows.Forms.BorderStyle.None
        rtbShow.ScrollBars = RichTextBoxScrollBars.Vertical
        rtbShow.DetectUrls = True

        pnlShow = New Panel
        pnlShow.Top = 60
        pnlShow.Height = Me.Height - 170
        pnlShow.Width = Me.Width - Me.Width * 0.1
        pnlShow.Left = Me.Width * 0.05
        pnlShow.BackColor = Color.Transparent
        pnlShow.BorderStyle = Windows.Forms.BorderStyle.None
        ' Zoom scales each image to fit the panel while keeping its aspect ratio.
        pnlShow.BackgroundImageLayout = ImageLayout.Zoom

        brwShow = New WebBrowser
        brwShow.Top = 60
        brwShow.Height = Me.Height - 175
        brwShow.Width = Me.Width - Me.Width * 0.1
        brwShow.Left = Me.Width * 0.05


        ' For 600 pixels the button is 120 wide at left 240, so it is centred. WebOnly skips this
        ' block and keeps the button's own width and left.
        Select Case DialogStyle
            Case DialogStyles.AllFiles, DialogStyles.ImagesOnly,
                DialogStyles.TextOnly
                btnStop.Width = Me.Width / 5
                btnStop.Left = Me.Width / 5 * 2
        End Select

    End Sub


    Sub SetFonts()
        Dim fontname As String = "Segoe UI"
        TextFont = New Font(fontname, 9, FontStyle.Regular)
        TitleFont = New Font(fontname, 10, FontStyle.Bold)
        ButtonsFont = New Font(fontname, 10, FontStyle.Bold)
    End Sub

#End Region

#Region "Constructor Region"

    Sub New()

        ElementList = New List(Of Element)

    End Sub

    ''' <summary>
    ''' Analysis runs before layout, and the first element is shown only when one exists, because
    ''' ShowCurrentElement reads CurrentElement without a null check.
    ''' </summary>
    Sub New(ByVal title As String, ByVal file As FileInfo)
        Me.SuspendLayout()
        AnalyzeFile(file)

        Me.Title = title
        CustomizeLayout()

        If ElementList.Count > 0 Then
            CurrentElement = ElementList.Item(0)
            ShowCurrentElement()
        End If

        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Same sequence as the single-file constructor. Elements keep the list's order, and
    ''' multi-image files expand in place.
    ''' </summary>
    Sub New(ByVal title As String, ByVal filelist As List(Of FileInfo))
        Me.SuspendLayout()
        For Each file In filelist
            AnalyzeFile(file)
        Next

        Me.Title = title
        CustomizeLayout()

        If ElementList.Count > 0 Then
            CurrentElement = ElementList.Item(0)
            ShowCurrentElement()
        End If

        Me.ResumeLayout()
    End Sub

#End Region

#Region "Events Functions"

    Private Sub barScroll_ValueChanged(sender As Object, e As EventArgs) Handles barScroll.ValueChanged
        ' The bar value is used directly as the element index; ShowElement ignores values outside
        ' the list.
        ShowElement(barScroll.Value)
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The OK result is set before closing, so a caller using ShowDialog receives it.
        Me.Close(Me.DialogResult)
    End Sub

    Private Sub btnStop_KeyUp(sender As Object, e As KeyEventArgs) Handles btnStop.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close(Me.DialogResult)
        End If

    End Sub

#End Region

#Region "Closing Function"

    ''' <summary>
    ''' The dialogresult argument is not used; callers set DialogResult before calling this.
    ''' </summary>
    Overloads Sub Close(ByVal dialogresult As Windows.Forms.DialogResult)

        Me.Close()

    End Sub

#End Region

#Region "Show Function"

    ''' <summary>
    ''' The base background is painted first, then covered by the gradient, then the border is drawn
    ''' on top.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        DrawArea(e.Graphics, Me.ClientRectangle)
        DrawBorder(e.Graphics, Me.ClientRectangle)

    End Sub

    Protected Friend Sub ShowElement(indexelement As Integer)
        ' Out-of-range indexes such as -1 or Count leave the current element unchanged.
        If indexelement < 0 OrElse indexelement >= ElementList.Count Then Return
        CurrentElement = ElementList.Item(indexelement)
        ShowCurrentElement()
    End Sub

    Protected Friend Sub ShowCurrentElement()

        ' Each branch shows one viewer and hides the others, checking them for Nothing first
        ' because the non-AllFiles styles do not add every viewer to the form.
        Select Case CurrentElement.Type
            Case ElementTypes.Text
                rtbShow.LoadFile(CurrentElement.SourceFullName, RichTextBoxStreamType.PlainText)
                rtbShow.Visible = True
                If Not IsNothing(brwShow) Then brwShow.Visible = False
                If Not IsNothing(pnlShow) Then pnlShow.Visible = False
            Case ElementTypes.Utf8
                ' Read errors are swallowed. The box is still made visible, showing whatever text
                ' it already held.
                Try
                    Dim objStreamReader As New StreamReader(CurrentElement.SourceFullName, System.Text.Encoding.UTF8)
                    rtbShow.Text = objStreamReader.ReadToEnd
                    objStreamReader.Close()
                Catch ex As Exception

                End Try

                rtbShow.Visible = True
                If Not IsNothing(brwShow) Then brwShow.Visible = False
                If Not IsNothing(pnlShow) Then pnlShow.Visible = False

            Case ElementTypes.RichText
                rtbShow.LoadFile(CurrentElement.SourceFullName, RichTextBoxStreamType.RichText)
                rtbShow.Visible = True
                If Not IsNothing(brwShow) Then brwShow.Visible = False
                If Not IsNothing(pnlShow) Then pnlShow.Visible = False

            Case ElementTypes.Html
                brwShow.Navigate(CurrentElement.SourceFullName)
                brwShow.Visible = True
                If Not IsNothing(rtbShow) Then rtbShow.Visible = False
                If Not IsNothing(pnlShow) Then pnlShow.Visible = False
            ' The font file is loaded into a private collection, so it needs no system install.
            ' Its first family at size 22 renders a sample of the file name, the digits and the
            ' letters.
            Case ElementTypes.Font
                Dim fontCollection As New System.Drawing.Text.PrivateFontCollection
                fontCollection.AddFontFile(CurrentElement.SourceFullName)
                rtbShow.Font = New Font(fontCollection.Families.First, 22)
                Dim sample As String = vbCrLf & Path.GetFileNameWithoutExtension(CurrentElement.SourceFullName)
                sample &= vbCrLf & vbCrLf & "0 1 2 3 4 5 6 7 8 9"
                sample &= vbCrLf & vbCrLf & "ABCDEFGHIJKLMNOPQRSTUWXYZ"
                sample &= vbCrLf & vbCrLf & "abcdefghijklmnopqrstvwxyz"
                sample &= vbCrLf & vbCrLf & "FORZA TORO!"
                rtbShow.Text = sample
                rtbShow.Visible = True
                If Not IsNothing(pnlShow) Then pnlShow.Visible = False
                If Not IsNothing(brwShow) Then brwShow.Visible = False
            Case ElementTypes.Image
                ' An image element without a bitmap leaves the panel's previous background image
                ' in place.
                If Not IsNothing(CurrentElement.Image) Then pnlShow.BackgroundImage = CurrentElement.Image
                pnlShow.Visible = True
                If Not IsNothing(brwShow) Then brwShow.Visible = False
                If Not IsNothing(rtbShow) Then rtbShow.Visible = False
            ' Video elements reach this branch, since no case handles them; AnalyzeFile itself
            ' never creates one.
            Case Else
                System.Diagnostics.Debugger.Break()
        End Select

    End Sub

    ''' <summary>
    ''' Picks the RichTextBox stream type by extension: .rtf as rich text, .utf as Unicode and
    ''' anything else as plain text. The call does nothing when the file does not exist.
    ''' </summary>
    Protected Friend Sub ShowTextFile(ByVal File As FileInfo)

        If System.IO.File.Exists(File.FullName) Then
            Dim extension As String = File.Extension
            If extension = ".rtf" Then
                rtbShow.LoadFile(File.FullName, RichTextBoxStreamType.RichText)
            ElseIf extension = ".txt" Then
                rtbShow.LoadFile(File.FullName, RichTextBoxStreamType.PlainText)
            ElseIf extension = ".utf" Then
                rtbShow.LoadFile(File.FullName, RichTextBoxStreamType.UnicodePlainText)

            Else
                rtbShow.LoadFile(File.FullName, RichTextBoxStreamType.PlainText)
            End If
        End If

    End Sub

#End Region

End Class
