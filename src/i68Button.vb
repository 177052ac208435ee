' A Panel-based button that paints its own background, border, focus cue and caption, and
' implements IButtonControl so a form can treat it as a dialog button. Color state moves through
' the properties: the BackColor and ForeColor setters remember each resting color in
' StoredBackcolor and StoredForecolor, while the mouse, focus and enable handlers swap in hover or
' gray colors and later restore the stored ones. BorderColor feeds SolidColor, LightColor and
' DarkColor, which DrawBorder reads; IsRaised chooses between BorderSize and RaisedBorderSize. A
' click or the Return key toggles IsRaised and raises a private event whose handler repaints,
' pumps messages through ten one-millisecond sleeps and then clears IsRaised, so the thinner
' pressed border shows briefly.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Threading

<ToolboxBitmap(GetType(Button)), DefaultEvent("Click")> _
Public Class i68Button
	Inherits Panel
	Implements IButtonControl

	' Fields
	Private _BorderColor As Color
	''' <summary>
	''' Starts at None so the BackColor assignment in CustomizeLayout does not yet copy into
	''' BorderColor; CustomizeLayout switches it to SimpleOutset afterwards.
	''' </summary>
	Private _BorderStyle As BorderStyles = BorderStyles.None
	''' <summary>
	''' Kept at 10 or below by the BorderSize setter, which replaces larger values with 2.
	''' </summary>
	Private _BorderSize As Single
	Private _FillStyle As FillTypes
	Private _HoverBackColor As Color
	Private _HoverForeColor As Color
	Private _IsRaised As Boolean
	Private _IsMouseActive As Boolean
	Private _IsFocusActive As Boolean
	''' <summary>
	''' Held apart from the base Text; the getter turns Nothing into an empty string, so the empty
	''' check in OnPaint also covers unset text.
	''' </summary>
	Private _Text As String
	Private _TextAlignment As ContentAlignment

	''' <summary>
	''' True while the mouse is over the control or it holds focus; OnClick and the Return key
	''' reapply hover colors only while this is set.
	''' </summary>
	Protected Friend IsMouseOn As Boolean
	''' <summary>
	''' Half of BorderSize rounded down by Int, e.g. 4 gives 2 and 5 gives 2; DrawBorder uses it
	''' while IsRaised is true.
	''' </summary>
	Private RaisedBorderSize As Single
	''' <summary>
	''' One StringFormat reused by every DrawString call; SetAlignement rewrites its two alignments
	''' whenever TextAlignment changes.
	''' </summary>
	Private TextAlignFormat As StringFormat = New StringFormat()
	''' <summary>
	''' Resting colors restored on mouse leave, focus loss and re-enabling; the setters refresh them
	''' except when the new value equals the hover or grayed color.
	''' </summary>
	Protected Friend StoredBackcolor As Color
	Protected Friend StoredForecolor As Color
	''' <summary>
	''' SolidColor paints the Solid, System, Dashed and Dotted border styles; LightColor and
	''' DarkColor paint the two Simple styles.
	''' </summary>
	Protected Friend SolidColor As Color
	Protected Friend LightColor As Color
	Protected Friend DarkColor As Color
	Protected Friend GrayedBackcolor As Color = Drawing.Color.Gray
	Protected Friend GrayedForecolor As Color = ControlPaint.Light(Color.Gray, 0.8!)

	'IButtonControl implementation
	#Region "IbuttonControl implementation"
	''' <summary>
	''' Raised only through PerformClickButtonArea, that is from PerformClick; OnClick does not
	''' raise it.
	''' </summary>
	Public Event ButtonAreaClick(ByVal Sender As Object, ByVal e As MouseEventArgs)
	''' <summary>
	''' Handled in this class by OnWaitingforRaisedTime through its Handles clause; raising it
	''' blocks until that handler returns.
	''' </summary>
	Private Event RaisedTimerEnabled()
	Private _DialogResult As DialogResult
	Private _IsDefault As Boolean
	Private ButtonArea As RectangleF

	''' <summary>
	''' Stores the accept-button flag and repaints on every call, whether or not the value changed.
	''' </summary>
	Public Sub NotifyDefault(ByVal value As Boolean) Implements IButtonControl.NotifyDefault

		If _IsDefault <> value Then
			_IsDefault = value
		End If
		Invalidate()
	End Sub

	Public Sub PerformClick() Implements IButtonControl.PerformClick
		' CanSelect depends on the Selectable style set in SetDefaultControlStyles and on the
		' control being visible and enabled, so a hidden or disabled button ignores PerformClick.
		If CanSelect Then
			' The synthetic left click reports ButtonArea's corner as its position.
			PerformClickButtonArea(Me, New MouseEventArgs(MouseButtons.Left, 1, ButtonArea.X, ButtonArea.Y, 0))
		End If
	End Sub

	Private Sub PerformClickButtonArea(ByVal Sender As Object, ByVal e As MouseEventArgs)
		' A non-None result is written to the owning form before subscribers hear of the click, so
		' a modal form starts closing with that result.
		If _DialogResult <> DialogResult.None Then
			FindForm.DialogResult = DialogResult
		End If
		RaiseEvent ButtonAreaClick(Sender, e)
	End Sub

	Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult
		Get
			Return _DialogResult
		End Get
		Set(ByVal Value As DialogResult)
			' Values outside the DialogResult enum are silently ignored and the previous result
			' stays.
			If [Enum].IsDefined(GetType(DialogResult), Value) Then
				_DialogResult = Value
			End If
		End Set
	End Property

	Public ReadOnly Property IsDefault As Boolean
		Get
			Return _IsDefault
		End Get
	End Property
#End Region

	''' <summary>
	''' Shrinks a rectangle by the padding and moves it inward. Example: 100x40 with padding 5 on
	''' every side gives 90x30 at offset (5,5). A zero dimension is first raised to 1, so padding
	''' can still leave it negative.
	''' </summary>
	Private Shared Function AdjustRect(ByVal BaseRect As Rectangle, ByVal Pad As Padding) As Rectangle
		If (BaseRect.Width = 0) Then
			BaseRect.Width += 1
		End If
		If (BaseRect.Height = 0) Then
			BaseRect.Height += 1
		End If
		BaseRect.Width -= Pad.Horizontal
		BaseRect.Height -= Pad.Vertical
		BaseRect.Offset(Pad.Left, Pad.Top)
		Return BaseRect
	End Function

	''' <summary>
	''' Single-precision twin of AdjustRect with the same zero-size bump and padding shrink.
	''' </summary>
	Private Shared Function AdjustRectF(ByVal BaseRect As RectangleF, ByVal Pad As Padding) As RectangleF
		If (BaseRect.Width = 0.0!) Then
			BaseRect.Width += 1.0!
		End If
		If (BaseRect.Height = 0.0!) Then
			BaseRect.Height += 1.0!
		End If
		BaseRect.Width -= Pad.Horizontal
		BaseRect.Height -= Pad.Vertical
		BaseRect.Offset(Pad.Left, Pad.Top)
		Return BaseRect
	End Function

	''' <summary>
	''' Places the background image inside bounds for the given layout; without an image, or for
	''' Tile, bounds comes back unchanged.
	''' </summary>
	Private Function CalculateBackgroundImageRectangle(ByVal bounds As Rectangle, ByVal imageLayout As ImageLayout) As Rectangle
		Dim imageRectangle As Rectangle = bounds
		If (Not Me.BackgroundImage Is Nothing) Then
			Select Case imageLayout
				Case ImageLayout.None
					imageRectangle.Size = Me.BackgroundImage.Size
					Exit Select
				Case ImageLayout.Tile
					Exit Select
				' Centers only along an axis where the client is larger; e.g. client width 200 and
				' image width 120 give X = 40. X and Y are set absolutely, not added to bounds.X
				' or bounds.Y.
				Case ImageLayout.Center
					Dim sz As Size = Me.BackgroundImage.Size
					imageRectangle.Size = sz
					Dim clientSize As Size = bounds.Size
					If (clientSize.Width > sz.Width) Then
						imageRectangle.X = CInt(((clientSize.Width - sz.Width) / 2))
					End If
					If (clientSize.Height > sz.Height) Then
						imageRectangle.Y = CInt(((clientSize.Height - sz.Height) / 2))
					End If
					Exit Select
				Case ImageLayout.Stretch
					imageRectangle.Size = bounds.Size
					Exit Select
				' Scales by the smaller ratio so the whole image fits. Example: bounds 200x100,
				' image 50x40 give scales 4 and 2.5; height becomes 100, width 50*2.5+0.5 = 125.5,
				' which CInt rounds to the even 126, and X = (200-126)/2 = 37.
				Case ImageLayout.Zoom
					Dim imageSize As Size = Me.BackgroundImage.Size
					Dim WidthScale As Single = (CSng(bounds.Width) / CSng(imageSize.Width))
					Dim HeightScale As Single = (CSng(bounds.Height) / CSng(imageSize.Height))
					If (WidthScale >= HeightScale) Then
						imageRectangle.Height = bounds.Height
						imageRectangle.Width = CInt(((imageSize.Width * HeightScale) + 0.5))
						If (bounds.X >= 0) Then
							imageRectangle.X = CInt(((bounds.Width - imageRectangle.Width) / 2))
						End If
					Else
						imageRectangle.Width = bounds.Width
						imageRectangle.Height = CInt(((imageSize.Height * WidthScale) + 0.5))
						If (bounds.Y >= 0) Then
							imageRectangle.Y = CInt(((bounds.Height - imageRectangle.Height) / 2))
						End If
					End If
					Exit Select
			End Select
		End If
		Return imageRectangle
	End Function

	''' <summary>
	''' Sets the default palette, border and behavior flags; several setters called here recompute
	''' derived colors, so their order decides the final values.
	''' </summary>
	Private Sub CustomizeLayout()
		SuspendLayout()
		BackColor = Color.FromArgb(250, 19, 20, 30)
		HoverBackColor = Color.FromArgb(250, 39, 40, 50)
		ForeColor = Color.FromArgb(130, 131, 141)
		HoverForeColor = Color.FromArgb(180, 181, 191)
		StoredBackcolor = BackColor
		StoredForecolor = ForeColor
		' BorderColor is still unset at this point; the BorderStyle assignment below recomputes
		' both colors from the copied BackColor.
		LightColor = ControlPaint.Light(BorderColor, 0.4!)
		DarkColor = ControlPaint.Dark(BorderColor, 0.1!)

		' SimpleOutset makes the setter copy BackColor into BorderColor, which recalculates
		' SolidColor, LightColor and DarkColor.
		BorderStyle = BorderStyles.SimpleOutset
		BorderSize = 4
		' The BorderSize setter has already produced this value: 4 gives 2.
		RaisedBorderSize = Int(BorderSize / 2)
		TabStop = True
		' Turning mouse reaction on copies BackColor into BorderColor once more.
		IsMouseActive = True
		IsRaised = False
		ResumeLayout(False)
		' Only the text grays out when the control is disabled.
		DisabledMode = DisabledModes.ForecolorOnly
		' Goes through the setter so SetAlignement centers TextAlignFormat both ways.
		TextAlignment = ContentAlignment.MiddleCenter
		If DesignMode Then
			Me.Invalidate()
		End If
	End Sub

	'Pubbliche  ------------------------------------------------------------------------------------------------
	Public Sub Disable()
		Enabled = False
	End Sub

	''' <summary>
	''' Works on a Graphics taken from the window handle rather than the paint arguments;
	''' myClientRect is an Object, so it reaches the PaintEventArgs constructor through late
	''' binding.
	''' </summary>
	Protected Sub DrawArea(ByVal myClientRect As Object)
		Dim MyHandle As IntPtr = Handle
		Dim MyGraphics As Graphics = Graphics.FromHwnd(MyHandle)
		Dim MyGraphicsPath As New GraphicsPath
		Dim MyPaintEventArgs As New PaintEventArgs(MyGraphics, myClientRect)
		MyPaintEventArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias

		' Configure the fill style
		Dim myBackColor As Color = BackColor
		Select Case FillStyle

			Case FillTypes.Solid
				Using sb As New SolidBrush(myBackColor)
					MyPaintEventArgs.Graphics.FillPath(sb, MyGraphicsPath)
				End Using

			Case FillTypes.GradientLinear

			Case FillTypes.GradientPath


		End Select

		' Handle-based Graphics objects belong to this method, not to the paint cycle, so all
		' three are released here.
		MyPaintEventArgs.Dispose()
		MyGraphicsPath.Dispose()
		MyGraphics.Dispose()
	End Sub


	''' <summary>
	''' Paints BackgroundImage into the padded rectangle from OnPaintBackground through its own
	''' handle Graphics; myClientRect is late-bound, so its Width, Contains and Intersect calls
	''' resolve at run time.
	''' </summary>
	Protected Sub DrawBackgroundImage(ByVal myClientRect As Object)
		Dim MyHandle As IntPtr = Handle
		Dim MyGraphics As Graphics = Graphics.FromHwnd(MyHandle)
		If (MyGraphics Is Nothing) Then
			Throw New ArgumentNullException("g")
		End If
		If (Me.BackgroundImageLayout <> ImageLayout.Tile) Then
			Dim destRect As Rectangle = Me.CalculateBackgroundImageRectangle(Me.ClientRectangle, Me.BackgroundImageLayout)
			' Right-to-left with no layout pins the image to the right edge: client width 200 and
			' image width 80 move X from 0 to 120.
			If ((Me.RightToLeft = RightToLeft.Yes) AndAlso (Me.BackgroundImageLayout = ImageLayout.None)) Then
				destRect.X = destRect.X + myClientRect.Width - destRect.Width
			End If
			' BackColor is filled first so any area the image leaves uncovered still shows it.
			Using sb As New SolidBrush(BackColor)
				MyGraphics.FillRectangle(sb, myClientRect)
			End Using
			' An image larger than the padded area is clipped; the branch used depends on the
			' layout.
			If Not myClientRect.Contains(destRect) Then
				If ((Me.BackgroundImageLayout = ImageLayout.Stretch) OrElse (Me.BackgroundImageLayout = ImageLayout.Zoom)) Then
					' Stretch and Zoom scale the whole image into the clipped rectangle.
					destRect.Intersect(myClientRect)
					MyGraphics.DrawImage(Me.BackgroundImage, destRect)
					MyGraphics.Dispose()
					Return
				ElseIf (Me.BackgroundImageLayout = ImageLayout.None) Then
					' With no layout the image moves to the padded origin and its top-left part is
					' copied at 1:1 size.
					destRect.Offset(myClientRect.Location)

					Dim newImageRect As Rectangle = destRect
					newImageRect.Intersect(myClientRect)
					' Make destRect relative to the image rectangle.
					Dim sourceRect As New Rectangle(Point.Empty, newImageRect.Size)
					MyGraphics.DrawImage(Me.BackgroundImage, newImageRect, sourceRect.X, sourceRect.Y, sourceRect.Width, sourceRect.Height, GraphicsUnit.Pixel)
					MyGraphics.Dispose()
					Return
				Else

					' Center layout: the source offset matches how far clipping moved the
					' destination corner, e.g. destination X 0 clipped to padding 5 reads the
					' image from X 5, so the visible part stays aligned.
					Dim newImageRect As Rectangle = destRect
					newImageRect.Intersect(myClientRect)

					' Make destRect relative to the image rectangle.
					Dim sourcePoint As New Point(newImageRect.X - destRect.X, newImageRect.Y - destRect.Y)
					Dim sourceRect As New Rectangle(sourcePoint, newImageRect.Size)

					MyGraphics.DrawImage(Me.BackgroundImage, newImageRect, sourceRect.X, sourceRect.Y, sourceRect.Width, sourceRect.Height, GraphicsUnit.Pixel)
					MyGraphics.Dispose()
					Return
				End If
			Else
				' TileFlipXY keeps GDI+ from blending transparent pixels along the image edges
				' while scaling.
				Dim ia As New ImageAttributes
				ia.SetWrapMode(WrapMode.TileFlipXY)
				MyGraphics.DrawImage(Me.BackgroundImage, destRect, 0, 0, Me.BackgroundImage.Width, Me.BackgroundImage.Height, GraphicsUnit.Pixel, ia)
				ia.Dispose()
			End If
		Else
			' Tile layout repeats the image from the origin across the padded area.
			Using sb As New TextureBrush(Me.BackgroundImage, WrapMode.Tile)
				MyGraphics.FillRectangle(sb, myClientRect)
			End Using
		End If
		MyGraphics.Dispose()
	End Sub

	''' <summary>
	''' Draws along e.ClipRectangle; myClientRect is not used. ControlPaint.DrawBorder takes left,
	''' top, right and bottom edges in that order, so the Simple styles give dark top-left for inset
	''' and light top-left for outset.
	''' </summary>
	Protected Sub DrawBorder(ByVal myClientRect As Object, ByVal e As Object)
		' The normal state uses the full BorderSize; the pressed state below uses
		' RaisedBorderSize.
		If (IsRaised = False) Then
			Select Case BorderStyle

				Case BorderStyles.None
					Exit Select
				Case BorderStyles.Solid
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(BorderSize), ButtonBorderStyle.Solid)
					Exit Select
				Case BorderStyles.SystemInset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Inset)
					Exit Select
				Case BorderStyles.SystemOutset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(BorderSize), ButtonBorderStyle.Outset)
					Exit Select
				Case BorderStyles.Dashed
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dashed)
					Exit Select
				Case BorderStyles.Dotted
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(BorderSize), ButtonBorderStyle.Dotted)
					Exit Select
				Case BorderStyles.SimpleInset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid, LightColor, CInt(BorderSize), ButtonBorderStyle.Solid, LightColor, CInt(BorderSize), ButtonBorderStyle.Solid)
					Exit Select
				Case BorderStyles.SimpleOutset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, LightColor, CInt(BorderSize), ButtonBorderStyle.Solid, LightColor, CInt(BorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(BorderSize), ButtonBorderStyle.Solid)
					Exit Select
			End Select
		Else
			Select Case BorderStyle

				Case BorderStyles.None
					Exit Select
				Case BorderStyles.Solid
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid)
					Exit Select
				Case BorderStyles.SystemInset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Inset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Inset)
					Exit Select
				Case BorderStyles.SystemOutset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Outset, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Outset)
					Exit Select
				Case BorderStyles.Dashed
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dashed, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dashed)
					Exit Select
				Case BorderStyles.Dotted
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dotted, SolidColor, CInt(RaisedBorderSize), ButtonBorderStyle.Dotted)
					Exit Select
				Case BorderStyles.SimpleInset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, DarkColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, LightColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, LightColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid)
					Exit Select
				Case BorderStyles.SimpleOutset
					ControlPaint.DrawBorder(e.Graphics, e.ClipRectangle, LightColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, LightColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid, DarkColor, CInt(RaisedBorderSize), ButtonBorderStyle.Solid)
					Exit Select
			End Select
		End If
	End Sub

	''' <summary>
	''' Insets the focus cue by BorderSize so it sits inside the border: 100x40 with size 4 gives
	''' 92x32 at (4,4).
	''' </summary>
	Protected Sub DrawFocusRectangle(ByVal e As PaintEventArgs)
		If IsFocusActive Then
			Dim rc As Rectangle = ClientRectangle
			rc.Inflate(-BorderSize, -BorderSize)
			ControlPaint.DrawFocusRectangle(e.Graphics, rc)
		End If
	End Sub

	''' <summary>
	''' Draws Text in ForeColor over the whole client rectangle, ignoring Padding, and aligns it
	''' with TextAlignFormat.
	''' </summary>
	Protected Sub DrawString()
		Dim MyHandle As IntPtr = Handle
		Dim MyGraphics As Graphics = Graphics.FromHwnd(MyHandle)
		Dim brush As New SolidBrush(ForeColor)
		MyGraphics.DrawString([Text], Font, brush, ClientRectangle, TextAlignFormat)
		brush.Dispose()
		MyGraphics.Dispose()
	End Sub

	Public Sub Enable()
		Enabled = True
	End Sub

	''' <summary>
	''' Maps the horizontal part of each of the nine ContentAlignment values to Alignment and the
	''' vertical part to LineAlignment; any other value leaves the format unchanged.
	''' </summary>
	Public Sub SetAlignement()
		Select Case _TextAlignment

			Case ContentAlignment.TopLeft
				TextAlignFormat.Alignment = StringAlignment.Near
				TextAlignFormat.LineAlignment = StringAlignment.Near
				Exit Select
			Case ContentAlignment.TopCenter
				TextAlignFormat.Alignment = StringAlignment.Center
				TextAlignFormat.LineAlignment = StringAlignment.Near
				Exit Select
			Case ContentAlignment.TopRight
				TextAlignFormat.Alignment = StringAlignment.Far
				TextAlignFormat.LineAlignment = StringAlignment.Near
				Exit Select
			Case ContentAlignment.MiddleLeft
				TextAlignFormat.Alignment = StringAlignment.Near
				TextAlignFormat.LineAlignment = StringAlignment.Center
				Exit Select
			Case ContentAlignment.MiddleCenter
				TextAlignFormat.Alignment = StringAlignment.Center
				TextAlignFormat.LineAlignment = StringAlignment.Center
				Exit Select
			Case ContentAlignment.MiddleRight
				TextAlignFormat.Alignment = StringAlignment.Far
				TextAlignFormat.LineAlignment = StringAlignment.Center
				Exit Select
			Case ContentAlignment.BottomLeft
				TextAlignFormat.Alignment = StringAlignment.Near
				TextAlignFormat.LineAlignment = StringAlignment.Far
				Exit Select
			Case ContentAlignment.BottomCenter
				TextAlignFormat.Alignment = StringAlignment.Center
				TextAlignFormat.LineAlignment = StringAlignment.Far
				Exit Select
			Case ContentAlignment.BottomRight
				TextAlignFormat.Alignment = StringAlignment.Far
				TextAlignFormat.LineAlignment = StringAlignment.Far
				Exit Select
		End Select
	End Sub

	Private Sub SetDefaultControlStyles()
		' Mono double-buffers on this style alone and its buffer covers what is drawn through
		' Graphics.FromHwnd, so the style is left off there.
		SetStyle(ControlStyles.DoubleBuffer, Type.GetType("Mono.Runtime") Is Nothing)
		' Keeps background painting on its own message, so OnPaintBackground and OnPaint run
		' separately.
		SetStyle(ControlStyles.AllPaintingInWmPaint, False)
		SetStyle(ControlStyles.ResizeRedraw, True)
		SetStyle(ControlStyles.UserPaint, True)
		' Needed before CustomizeLayout assigns the non-opaque default BackColor, since WinForms
		' rejects alpha back colors without this style.
		SetStyle(ControlStyles.SupportsTransparentBackColor, True)
		' Makes CanSelect true, which PerformClick and Focus rely on.
		SetStyle(ControlStyles.Selectable, True)
	End Sub

	''' <summary>
	''' Runs on the UI thread: each round processes pending messages, including input, then sleeps 1
	''' ms. Clearing IsRaised at the end repaints the full-width border.
	''' </summary>
	Private Sub WaitforRaisedTime()
		For i As Integer = 1 To 10
			Application.DoEvents()
			Thread.Sleep(1)
		Next
		IsRaised = False
	End Sub

	'Costruttori ------------------------------------------------------------------------------------------------
	Sub New()
		' Styles are set first because CustomizeLayout assigns a translucent BackColor.
		SetDefaultControlStyles()
		CustomizeLayout()
	End Sub

	''' <summary>
	''' Base handlers see Click before IsRaised toggles; the synchronous event then holds the
	''' pressed look until the wait clears it.
	''' </summary>
	Protected Overrides Sub OnClick(ByVal e As EventArgs)
		MyBase.OnClick(e)
		IsRaised = Not IsRaised
		If (IsMouseActive) And IsMouseOn Then
			BackColor = HoverBackColor
			ForeColor = HoverForeColor
			Me.Invalidate()
		End If

		RaiseEvent RaisedTimerEnabled()
	End Sub

	Public Enum BorderStyles
		None
		Solid
		SystemInset
		SystemOutset
		Dotted
		Dashed
		SimpleInset
		SimpleOutset
	End Enum

	''' <summary>
	''' Gray colors pass through the setters without overwriting the stored colors, which is why
	''' re-enabling can restore them. Example: ForecolorOnly keeps the stored back color and grays
	''' only the text.
	''' </summary>
	Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
		MyBase.OnEnabledChanged(e)
		If Enabled Then
			ForeColor = StoredForecolor
			BackColor = StoredBackcolor
		Else
			Select Case DisabledMode
				Case DisabledModes.BackcolorOnly
					BackColor = GrayedBackcolor
					ForeColor = StoredForecolor
					Exit Select
				Case DisabledModes.ForecolorOnly
					BackColor = StoredBackcolor
					ForeColor = GrayedForecolor
					Exit Select
				Case DisabledModes.Full
					BackColor = GrayedBackcolor
					ForeColor = GrayedForecolor
					Exit Select
				Case DisabledModes.None
					BackColor = StoredBackcolor
					ForeColor = StoredForecolor
					Exit Select
			End Select
		End If
	End Sub

	''' <summary>
	''' With the inset or outset styles the BackColor setter has just copied the hover color into
	''' BorderColor, so the comparison holds; the contrast factors 0.8 and 0.2 then replace the 0.4
	''' and 0.1 the BorderColor setter used.
	''' </summary>
	Protected Overrides Sub OnEnter(ByVal e As EventArgs)
		If Enabled And IsFocusActive Then
			BackColor = HoverBackColor
			ForeColor = HoverForeColor
			If (BackColor = BorderColor) Then
				SolidColor = HoverBackColor
			End If
			LightColor = ControlPaint.Light(HoverBackColor, 0.8!)
			DarkColor = ControlPaint.Dark(HoverBackColor, 0.2!)
			Me.Invalidate()
		End If
		' Set even for keyboard focus, so Return applies hover colors after tabbing in.
		IsMouseOn = True
		MyBase.OnEnter(e)
	End Sub

	''' <summary>
	''' Restoring BackColor through its setter also resets BorderColor for the inset and outset
	''' styles before SolidColor copies it.
	''' </summary>
	Protected Overrides Sub OnLeave(ByVal e As EventArgs)
		If IsFocusActive Then
			BackColor = StoredBackcolor
			ForeColor = StoredForecolor
			SolidColor = BorderColor
			LightColor = ControlPaint.Light(BackColor, 0.4!)
			DarkColor = ControlPaint.Dark(BackColor, 0.1!)
			Me.Invalidate()
		End If
		IsMouseOn = False
		MyBase.OnLeave(e)
	End Sub

	''' <summary>
	''' Clicking takes focus, so the focus cue and the Return key apply afterwards.
	''' </summary>
	Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
		Focus()
		MyBase.OnMouseDown(e)
	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
		If Enabled And IsMouseActive Then
			BackColor = HoverBackColor
			ForeColor = HoverForeColor
			If (BorderColor = BackColor) Then
				SolidColor = HoverBackColor
			End If
			LightColor = ControlPaint.Light(HoverBackColor, 0.8!)
			DarkColor = ControlPaint.Dark(HoverBackColor, 0.2!)
			Me.Invalidate()
		End If

		IsMouseOn = True
		MyBase.OnMouseEnter(e)
	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
		If Enabled And IsMouseActive Then
			BackColor = StoredBackcolor
			ForeColor = StoredForecolor
			SolidColor = BorderColor
			LightColor = ControlPaint.Light(BackColor, 0.4!)
			DarkColor = ControlPaint.Dark(BackColor, 0.1!)
			Me.Invalidate()
		End If

		IsMouseOn = False
		MyBase.OnMouseLeave(e)
	End Sub

	''' <summary>
	''' Only the caption is drawn here and the base is not called, so Paint subscribers are not
	''' notified.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		If [Text] <> "" Then
			DrawString()
		End If

	End Sub

	''' <summary>
	''' Layers are drawn in a fixed order: image or plain background, area fill, border, then focus
	''' cue; each later layer covers the earlier ones.
	''' </summary>
	Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
		Dim adjustedRect As Rectangle = AdjustRect(Me.ClientRectangle, Me.Padding)
		If Not IsNothing(Me.BackgroundImage) Then
			DrawBackgroundImage(adjustedRect)
		Else
			MyBase.OnPaintBackground(e)
		End If

		DrawArea(adjustedRect)

		If BorderStyle <> BorderStyles.None Then
			DrawBorder(adjustedRect, e)
		End If

		' The cue appears only when focus reaction is on and the control holds focus.
		If IsFocusActive And Focused Then
			DrawFocusRectangle(e)
		End If

	End Sub

	''' <summary>
	''' Return toggles IsRaised (false to true), waits until it is cleared, then OnClick toggles it
	''' again and waits again, so the pressed border shows twice and Click fires once.
	''' </summary>
	Protected Overrides Sub OnPreviewKeyDown(ByVal e As PreviewKeyDownEventArgs)
		If e.KeyCode = Keys.Return Then
			IsRaised = Not IsRaised
			If IsFocusActive And IsMouseOn Then
				BackColor = HoverBackColor
				ForeColor = HoverForeColor
				Me.Invalidate()
			End If

			RaiseEvent RaisedTimerEnabled()
			OnClick(e)
		End If
	End Sub

	''' <summary>
	''' Refresh paints synchronously so the pressed border is visible before the blocking wait.
	''' </summary>
	Protected Sub OnWaitingforRaisedTime() Handles Me.RaisedTimerEnabled
		Me.Refresh()
		WaitforRaisedTime()
	End Sub

	''' <summary>
	''' A value equal to HoverBackColor or GrayedBackcolor is shown but not remembered; for the
	''' inset and outset styles the border colors follow every new back color.
	''' </summary>
	Public Overrides Property BackColor As Color
		Get
			Return MyBase.BackColor
		End Get
		Set(ByVal value As Color)
			MyBase.BackColor = value
			If ((value <> HoverBackColor) And (value <> GrayedBackcolor)) Then
				StoredBackcolor = value
			End If
			If BorderStyle = BorderStyles.SimpleInset Or BorderStyle = BorderStyles.SimpleOutset Or BorderStyle = BorderStyles.SystemInset Or BorderStyle = BorderStyles.SystemOutset Then
				BorderColor = value
				SolidColor = value
			End If

			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Every assignment also recomputes SolidColor and the light and dark shades with factors 0.4
	''' and 0.1.
	''' </summary>
	<Category("Appearance")> _
	<Description("The border color used to paint the control.")> _
	<DefaultValue(GetType(Color), "WindowFrame")> _
	Public Overridable Property BorderColor As Color
		Get
			Return _BorderColor
		End Get
		Set(ByVal value As Color)
			_BorderColor = value
			SolidColor = value
			LightColor = ControlPaint.Light(value, 0.4!)
			DarkColor = ControlPaint.Dark(value, 0.1!)
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Values above 10 become 2, e.g. 12 gives border 2 and raised size 1, while 10 stays 10 with
	''' raised size 5.
	''' </summary>
	<Category("Appearance")> _
	<Description("The dimension of the border.")> _
	<DefaultValue(4)> _
	Public Property BorderSize As Single
		Get
			Return _BorderSize
		End Get
		Set(ByVal value As Single)
			_BorderSize = value
			If (_BorderSize > 10.0!) Then
				_BorderSize = 2.0!
			End If
			RaisedBorderSize = Int(_BorderSize / 2)
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' The four inset and outset styles take their border colors from the current BackColor.
	''' </summary>
	<Category("Appearance")> _
	<Description("The style of the border.")> _
	<DefaultValue(BorderStyles.SimpleOutset)> _
Public Overridable Property BorderStyle As BorderStyles
		Get
			Return _BorderStyle
		End Get
		Set(ByVal value As BorderStyles)
			_BorderStyle = value
			If value = BorderStyles.SimpleInset Or value = BorderStyles.SimpleOutset Or value = BorderStyles.SystemInset Or value = BorderStyles.SystemOutset Then
				BorderColor = BackColor
				SolidColor = BackColor
			End If
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<DefaultValue(FillTypes.Solid)> _
	<Category("Appearance")> _
	<Description("The fill style of the button area.")> _
	Public Property FillStyle As FillTypes
		Get
			Return _FillStyle
		End Get
		Set(ByVal value As FillTypes)
			_FillStyle = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Like BackColor, hover and gray values are not remembered as the resting text color.
	''' </summary>
	Public Overrides Property ForeColor As Color
		Get
			Return MyBase.ForeColor
		End Get
		Set(ByVal value As Color)
			MyBase.ForeColor = value
			If ((value <> HoverForeColor) And (value <> GrayedForecolor)) Then
				StoredForecolor = value
			End If
			If DesignMode Then
				Me.Refresh()
			End If
		End Set
	End Property

	<DefaultValue(GetType(Color), "WindowFrame")> _
	<Description("The color used when mouse is over the control.")> _
	<Category("Appearance")> _
	Public Property HoverBackColor As Color

		Get
			Return _HoverBackColor
		End Get
		Set(ByVal value As Color)
			_HoverBackColor = value
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<Description("The forecolor used when mouse is over the control.")> _
	<DefaultValue(GetType(Color), "WindowFrame")> _
	<Category("Appearance")> _
	Public Property HoverForeColor As Color
		Get
			Return _HoverForeColor
		End Get
		Set(ByVal value As Color)
			_HoverForeColor = value
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Enabling copies BackColor into BorderColor before the flag is stored, recomputing all
	''' derived border colors.
	''' </summary>
	<Category("Layout")> _
	<Description("Definisce se il controllo deve reagire quando riceve il focus")> _
	<DefaultValue(False)> _
	Public Property IsFocusActive As Boolean
		Get
			Return _IsFocusActive
		End Get
		Set(ByVal value As Boolean)
			If value Then
				BorderColor = BackColor
			End If
			_IsFocusActive = value
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	<Category("Layout")> _
	<Description("Definisce se il controllo deve reagire o no al passaggio del mouse")> _
	<DefaultValue(True)> _
	Public Property IsMouseActive As Boolean
		Get
			Return _IsMouseActive
		End Get
		Set(ByVal value As Boolean)
			If value Then
				BorderColor = BackColor
			End If
			_IsMouseActive = value
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Repaints on every change so DrawBorder switches between the full and raised widths.
	''' </summary>
	<Category("Layout")> _
	<Description("Imposta lo stato 'premuto' del pulsante")> _
	<DefaultValue(False)> _
	Public Property IsRaised As Boolean
		Get
			Return _IsRaised
		End Get
		Set(ByVal value As Boolean)
			_IsRaised = value
			Me.Invalidate()
		End Set
	End Property


	''' <summary>
	''' Kept in _Text instead of the base property; each change repaints.
	''' </summary>
	<Browsable(True)> _
	<EditorBrowsable(EditorBrowsableState.Always)> _
	<Category("Appearance")> _
	<Description("The text of the button.")> _
	Public Overrides Property [Text] As String
		Get
			Return If(_Text, "")
		End Get
		Set(ByVal value As String)
			_Text = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Each change rebuilds TextAlignFormat through SetAlignement.
	''' </summary>
	Public Overridable Property TextAlignment As ContentAlignment
		Get
			Return _TextAlignment
		End Get
		Set(ByVal value As ContentAlignment)
			_TextAlignment = value
			SetAlignement()
			If DesignMode Then
				Me.Invalidate()
			End If
		End Set
	End Property

	Public Enum FillTypes
		Solid
		GradientLinear
		GradientPath
	End Enum

	Public Enum DisabledModes
		None
		BackcolorOnly
		ForecolorOnly
		Full
	End Enum

	''' <summary>
	''' Read only in OnEnabledChanged, so a change made while disabled takes effect at the next
	''' enable change; it defaults to None until CustomizeLayout sets ForecolorOnly.
	''' </summary>
	Public Property DisabledMode As DisabledModes




End Class
