' A Windows Forms user control for paging through a numbered set of objects, using a left arrow,
' up to five radio-style dots, a right arrow and a three-option button that switches Show All
' mode. Setting ObjectsCount runs UpdateHostedControlsLayout. That method sizes the control, parks
' unused buttons outside it and sets ButtonsCount and LowerObjectOffset, which define the window
' of objects the dots show. Arrow and dot clicks compute a new 1-based CurrentObject from that
' window and NavigationOrder; its setter maps the object back to a dot, checks that dot and raises
' CurrentObjectChanged. Focus and hover handlers swap the back colour and the derived border
' colours, which DrawBorder paints over the base paint. Set ObjectsCount before CurrentObject,
' since the dot mapping reads the window the layout sets.
Imports System.ComponentModel

Public Class i68Navigator
    Inherits UserControl
#Region "Variabili private"
    ''' <summary>
    ''' SolidColor, LightColor and DarkColor are the colours DrawBorder paints with; they are
    ''' derived from BorderColor, or from HoverBackColor while focused or hovered. CheckedColor and
    ''' HoverColor are handed to the child buttons in CustomizeLayout, and StoredBackcolor holds the
    ''' back colour OnMouseLeave restores.
    ''' </summary>
    Protected Friend SolidColor, LightColor, DarkColor, CheckedColor, HoverColor, StoredBackcolor, StoredForecolor As Color
    ''' <summary>
    ''' True between OnMouseEnter and OnMouseLeave, whatever IsMouseActive says.
    ''' </summary>
    Protected Friend IsMouseOn As Boolean
    ''' <summary>
    ''' ButtonsCount is how many dots are showing, from 0 to 5. LowerObjectOffset is how many
    ''' objects lie before the first dot, so in Crescent order dot n shows object n +
    ''' LowerObjectOffset. UpdateHostedControlsLayout sets both, and the arrow handlers move the
    ''' offset in Show All mode.
    ''' </summary>
    Protected Friend ButtonsCount, LowerObjectOffset As Byte
#End Region

#Region "Variabili of Property"
    Private _BorderColor As Color
    Private _BorderSize As Single
    ''' <summary>
    ''' Holds a BorderStyles value cast to ButtonBorderStyle; the BorderStyle getter casts it back,
    ''' so 6 and 7, which ButtonBorderStyle does not name, survive as plain integers.
    ''' </summary>
    Private _BorderStyle As ButtonBorderStyle
    ''' <summary>
    ''' Hover background used by OnEnter and OnMouseEnter until the HoverBackColor property is set.
    ''' </summary>
    Private _HoverBackColor As Color = SystemColors.WindowFrame
    Private _HoverForeColor As Color
    Private _Image As Image
    Private _IsFocusActive As Boolean
    Private _IsMouseActive As Boolean
    Private _IsShowAllEnabled As Boolean
    ''' <summary>
    ''' Backing store for CurrentObject, a 1-based object number; the property exposes it as Byte.
    ''' </summary>
    Private _CurrentObject As Integer
    Private _ObjectsCount As Integer
    ''' <summary>
    ''' Dot number, 1 to 5 when valid, last computed by ConvertObjectsValuetoButtons.
    ''' </summary>
    Private _SelectedButton As Byte

#End Region

#Region "Events"
    'Viene attivato quando viene richiesto il cambiamento del'oggetto corrente
    Public Event CurrentObjectChanged(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Metodi private"

    ''' <summary>
    ''' Called first in the constructor, before CustomizeLayout adds the child buttons. ResizeRedraw
    ''' repaints the whole control on resize so the border follows the new edges, and Selectable
    ''' lets the control take focus so OnEnter can run.
    ''' </summary>
    Private Sub SetDefaultControlStyles()
        ' Mono double-buffers on this style alone and its buffer covers what is drawn through
        ' Graphics.FromHwnd, so the style is left off there.
        SetStyle(ControlStyles.DoubleBuffer, Type.GetType("Mono.Runtime") Is Nothing)
        ' With this off, the background is painted when the window is erased rather than inside
        ' WM_PAINT.
        SetStyle(ControlStyles.AllPaintingInWmPaint, False)
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.Selectable, True)
    End Sub

#End Region

#Region "Metodi public"
    ''' <summary>
    ''' Serve a personalizzare il layout grafico di base
    ''' </summary>
    Public Overridable Sub CustomizeLayout()
        ' Builds the hosted buttons and wires their handlers; each call creates and adds a new
        ' set, so the constructor calls it once.
        Me.SuspendLayout()

        'Imposto i valori di base visivi
        Me.BackColor = Color.FromArgb(100, 39, 40, 50)
        ' Kept for OnMouseLeave; the BackColor setter has already stored it as well, because it
        ' differs from HoverBackColor.
        Me.StoredBackcolor = Me.BackColor
        ' At this point the BackColor setter still saw style None and left BorderColor alone; None
        ' also makes OnPaint skip DrawBorder.
        Me.BorderStyle = BorderStyles.None
        Me.BorderSize = 0
        Me.BorderColor = Color.FromArgb(200, 49, 50, 60)
        Me.SolidColor = Me.BorderColor
        Me.LightColor = ControlPaint.Light(Me.BorderColor, 0.4F)
        Me.DarkColor = ControlPaint.Dark(Me.BorderColor, 0.1F)
        Me.TabStop = True
        ' Setting IsMouseActive to True copies BackColor into BorderColor. From here on,
        ' BorderColor and the derived SolidColor, LightColor and DarkColor follow the back colour
        ' rather than the value set above.
        Me.IsMouseActive = True
        ' Starts outside Show All mode, so the arrows wrap inside the visible window until the
        ' option button turns the mode on.
        Me.IsShowAllEnabled = False
        ' These two must be set before the buttons below are built, because each button copies
        ' them now and this class pushes no later change to them.
        Me.CheckedColor = Color.FromArgb(100, 219, 220, 230)
        Me.HoverColor = Color.FromArgb(150, 219, 220, 230)

        'Creo il bottone freccia sinistra
        Me.leftarrowButton = New i68DarkArrowButton
        ' A transparent back and border let the navigator's own colour and border show through;
        ' only ForeColor and HoverForeColor give the arrow colour.
        Me.leftarrowButton.BorderColor = Color.Transparent
        Me.leftarrowButton.BorderSize = 0
        Me.leftarrowButton.BackColor = Color.Transparent
        Me.leftarrowButton.HoverBackColor = Color.Transparent
        Me.leftarrowButton.ForeColor = Me.CheckedColor
        Me.leftarrowButton.HoverForeColor = Me.HoverColor
        ' TabIndex 0 to 7 runs left to right across the left arrow, the five dots, the right arrow
        ' and the option button.
        Me.leftarrowButton.TabIndex = 0
        ' Every arrow and dot is 20 px wide, matching the 20 px grid UpdateHostedControlsLayout
        ' places them on.
        Me.leftarrowButton.Size = New Drawing.Size(20, 24)
        Me.leftarrowButton.ArrowDirection = i68ArrowButton.ArrowDirections.Left

        'Creo i bottoni selezionatori
        Me.objectButton1 = New i68RadioButton
        ' SelectionButtonsClick turns the last character of this name into the dot number, so each
        ' dot's name must end in its digit from 1 to 5.
        Me.objectButton1.Name = "objectButton1"
        Me.objectButton1.Diameter = 14
        Me.objectButton1.BorderColor = Color.Transparent
        Me.objectButton1.BorderSize = 0
        Me.objectButton1.BackColor = Color.Transparent
        Me.objectButton1.HoverBackColor = Color.Transparent
        Me.objectButton1.ForeColor = Color.Transparent
        Me.objectButton1.HoverForeColor = Me.HoverColor
        Me.objectButton1.CheckedColor = Me.CheckedColor
        Me.objectButton1.IsFocusActive = True
        Me.objectButton1.TabIndex = 1
        Me.objectButton1.Size = New Drawing.Size(20, 24)

        Me.objectButton2 = New i68RadioButton
        Me.objectButton2.Name = "objectButton2"
        Me.objectButton2.Diameter = 14
        Me.objectButton2.BorderColor = Color.Transparent
        Me.objectButton2.BorderSize = 0
        Me.objectButton2.BackColor = Color.Transparent
        Me.objectButton2.HoverBackColor = Color.Transparent
        Me.objectButton2.ForeColor = Color.Transparent
        Me.objectButton2.HoverForeColor = Me.HoverColor
        Me.objectButton2.CheckedColor = Me.CheckedColor
        Me.objectButton2.IsFocusActive = True
        Me.objectButton2.TabIndex = 2
        Me.objectButton2.Size = New Drawing.Size(20, 24)

        Me.objectButton3 = New i68RadioButton
        Me.objectButton3.Name = "objectButton3"
        Me.objectButton3.Diameter = 14
        Me.objectButton3.BorderColor = Color.Transparent
        Me.objectButton3.BorderSize = 0
        Me.objectButton3.BackColor = Color.Transparent
        Me.objectButton3.HoverBackColor = Color.Transparent
        Me.objectButton3.ForeColor = Color.Transparent
        Me.objectButton3.HoverForeColor = Me.HoverColor
        Me.objectButton3.CheckedColor = Me.CheckedColor
        Me.objectButton3.IsFocusActive = True
        Me.objectButton3.TabIndex = 3
        Me.objectButton3.Size = New Drawing.Size(20, 24)

        Me.objectButton4 = New i68RadioButton
        Me.objectButton4.Name = "objectButton4"
        Me.objectButton4.Diameter = 14
        Me.objectButton4.BorderColor = Color.Transparent
        Me.objectButton4.BorderSize = 0
        Me.objectButton4.BackColor = Color.Transparent
        Me.objectButton4.HoverBackColor = Color.Transparent
        Me.objectButton4.ForeColor = Color.Transparent
        Me.objectButton4.HoverForeColor = Me.HoverColor
        Me.objectButton4.CheckedColor = Me.CheckedColor
        Me.objectButton4.IsFocusActive = True
        Me.objectButton4.TabIndex = 4
        Me.objectButton4.Size = New Drawing.Size(20, 24)

        Me.objectButton5 = New i68RadioButton
        Me.objectButton5.Name = "objectButton5"
        Me.objectButton5.Diameter = 14
        Me.objectButton5.BorderColor = Color.Transparent
        Me.objectButton5.BorderSize = 0
        Me.objectButton5.BackColor = Color.Transparent
        Me.objectButton5.HoverBackColor = Color.Transparent
        Me.objectButton5.ForeColor = Color.Transparent
        Me.objectButton5.HoverForeColor = Me.HoverColor
        Me.objectButton5.CheckedColor = Me.CheckedColor
        Me.objectButton5.IsFocusActive = True
        Me.objectButton5.TabIndex = 5
        Me.objectButton5.Size = New Drawing.Size(20, 24)

        'Creo il bottone freccia destra
        Me.rightarrowButton = New i68DarkArrowButton
        Me.rightarrowButton.BorderColor = Color.Transparent
        Me.rightarrowButton.BorderSize = 0
        Me.rightarrowButton.BackColor = Color.Transparent
        Me.rightarrowButton.HoverBackColor = Color.Transparent
        Me.rightarrowButton.ForeColor = Me.CheckedColor
        Me.rightarrowButton.HoverForeColor = Me.HoverColor
        Me.rightarrowButton.TabIndex = 6
        Me.rightarrowButton.Size = New Drawing.Size(20, 24)
        Me.rightarrowButton.ArrowDirection = i68ArrowButton.ArrowDirections.Right

        'Creo il bottone tutto 
        Me.allButton = New i68TrioButton
        Me.allButton.TabIndex = 7
        Me.allButton.Size = New Drawing.Size(80, 23)
        ' With the third option off, ShowAllButtonClick maps the first option to Show All on and
        ' the second to off.
        Me.allButton.IsThirdOptionEnabled = False
        Me.allButton.TextFirstOption = "Recent"
        Me.allButton.TextSecondOption = "All"
        Me.allButton.TextThirdOption = "Random"

        'Carico i bottani sul Control e li dimensiono opportunamente
        Me.Controls.Add(Me.leftarrowButton)
        ' Each button is added once here; afterwards UpdateHostedControlsLayout only moves it and
        ' changes its TabStop.
        Me.Controls.Add(Me.objectButton1)
        Me.Controls.Add(Me.objectButton2)
        Me.Controls.Add(Me.objectButton3)
        Me.Controls.Add(Me.objectButton4)
        Me.Controls.Add(Me.objectButton5)
        Me.Controls.Add(Me.rightarrowButton)
        Me.Controls.Add(Me.allButton)

        'Assegno le subroutine di ogni Bottone
        AddHandler Me.leftarrowButton.Click, AddressOf Me.LeftArrowButtonClick
        ' All five dots share one handler, which tells them apart by their Name.
        AddHandler Me.objectButton1.Click, AddressOf Me.SelectionButtonsClick
        AddHandler Me.objectButton2.Click, AddressOf Me.SelectionButtonsClick
        AddHandler Me.objectButton3.Click, AddressOf Me.SelectionButtonsClick
        AddHandler Me.objectButton4.Click, AddressOf Me.SelectionButtonsClick
        AddHandler Me.objectButton5.Click, AddressOf Me.SelectionButtonsClick
        AddHandler Me.rightarrowButton.Click, AddressOf Me.RightArrowButtonClick
        AddHandler Me.allButton.Click, AddressOf Me.ShowAllButtonClick

        If Me.DesignMode Then
            Me.Invalidate()
        End If


        ' Button positions come only from UpdateHostedControlsLayout, which runs when ObjectsCount
        ' is set or the option button is clicked.
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Maps CurrentObject to the dot that shows it, counting from 1 at the left. A result of 0 or
    ''' above 5 makes UpdateHostedControlsState check no new dot.
    ''' </summary>
    Private Function ConvertObjectsValuetoButtons() As Byte
        Try
            'Calcolo il numero del bottone da premere sulla base del valore oggetto memorizzato in CurrentObject
            If Me.NavigationOrder = NavigationOrders.Crescent Then
                ' Crescent: with offset 7 and CurrentObject 9, the dot is 9 - 7 = 2.
                ConvertObjectsValuetoButtons = Me.CurrentObject - Me.LowerObjectOffset
            Else
                ' In Decrescent order, an object before the window maps to dot 5. Otherwise the
                ' formula below applies: with ButtonsCount 5, offset 3 and CurrentObject 6, it
                ' gives 5 - 3 + 1 = 3.
                If Me.CurrentObject <= Me.LowerObjectOffset Then
                    ConvertObjectsValuetoButtons = 5
                Else
                    ConvertObjectsValuetoButtons = Me.ButtonsCount - (CurrentObject - Me.LowerObjectOffset) + 1
                End If
            End If
        Catch ex As Exception
            ' Any exception from the arithmetic, such as a Byte subtraction going below zero, ends
            ' in dot 5.
            ConvertObjectsValuetoButtons = 5
        End Try
    End Function

    ''' <summary>
    ''' Disegna il bordo in base al valore della proprietà BorderStyle.
    ''' </summary>
    Protected Sub DrawBorder()
        'Get the Clip rectangle area
        Dim displayRectangle As Rectangle = Me.ClientRectangle
        ' A zero width or height is widened to 1 so the border calls get a non-empty rectangle;
        ' for example, a 0 x 24 client area becomes 1 x 24.
        If Me.ClientRectangle.Width = 0 Then displayRectangle.Width += 1
        If Me.ClientRectangle.Height = 0 Then displayRectangle.Height += 1
        ' Draws on a Graphics made from the window handle, not the one OnPaint received, so the
        ' border lands on top of what the base paint left. This method owns it and disposes of it
        ' at the end.
        Dim formGraphics As Graphics = Graphics.FromHwnd(Me.Handle)
        ' The PaintEventArgs only carries the Graphics and the rectangle into the calls below.
        Dim paintEventArgs As New PaintEventArgs(formGraphics, displayRectangle)
        ' None draws nothing. Every other case gives all four sides the same width, passing them
        ' in the order left, top, right, bottom.
        Select Case BorderStyle
            Case BorderStyles.None
            Case BorderStyles.Solid
                ' CInt rounds BorderSize to whole pixels, with halves going to even: 2.5 draws 2
                ' px and 3.5 draws 4 px.
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid)
            Case BorderStyles.SystemInset
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Inset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Inset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Inset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Inset)
            Case BorderStyles.SystemOutset
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Outset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Outset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Outset, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Outset)
            Case BorderStyles.Dashed
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dashed, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dashed, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dashed, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dashed)
            Case BorderStyles.Dotted
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dotted, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dotted, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dotted, _
                        Me.SolidColor, CInt(Me.BorderSize), ButtonBorderStyle.Dotted)
            Case BorderStyles.SimpleInset
                ' Left and top take DarkColor and right and bottom take LightColor, which reads as
                ' a sunken edge; SimpleOutset below swaps the two.
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.DarkColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.DarkColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.LightColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.LightColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid)
            Case BorderStyles.SimpleOutset
                ControlPaint.DrawBorder(paintEventArgs.Graphics, _
                                        paintEventArgs.ClipRectangle, _
                        Me.LightColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.LightColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.DarkColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid, _
                        Me.DarkColor, CInt(Me.BorderSize), ButtonBorderStyle.Solid)
        End Select
        formGraphics.Dispose()
        paintEventArgs.Dispose()
    End Sub

    ''' <summary>
    ''' Picks a random window and a random dot in it, then sets CurrentObject, which checks that dot
    ''' and raises CurrentObjectChanged. ButtonsCount comes from the last layout, so ObjectsCount
    ''' must already be set.
    ''' </summary>
    Public Sub RandomClick()
        ' Randomize with no argument seeds Rnd from the system timer.
        Randomize()
        Dim buttonsmax As Integer = Me.ButtonsCount
        ' The layout makes ButtonsCount equal ObjectsCount up to five objects, so this is 0 there
        ' and ObjectsCount - 5 above that.
        Dim maxoffset As Integer = Me.ObjectsCount - buttonsmax
        ' Rnd returns a value in [0, 1), so the offset falls in 1..maxoffset. With ObjectsCount
        ' 12, maxoffset is 7 and CInt(6 * r) + 1 gives 1 to 7. With five objects or fewer,
        ' maxoffset is 0 and so is the offset.
        Me.LowerObjectOffset = Math.Min(maxoffset, CInt((maxoffset - 1) * Rnd()) + 1)
        ' CInt(4 * r) + 1 gives a dot from 1 to 5 when all five dots show.
        Dim buttonNumber As Integer = CInt((buttonsmax - 1) * Rnd()) + 1
        'Nel caso in cui CurrentObject prende le connotazioni dei bottoni quindi è inverso
        If Me.NavigationOrder = NavigationOrders.Crescent Then
            ' Crescent: with offset 4 and dot 3, the object is 7.
            Me.CurrentObject = buttonNumber + Me.LowerObjectOffset
        Else
            ' In Decrescent order dots count down. With offset 2, five dots and buttonNumber 2, this
            ' gives object 2 + 5 - 2 + 1 = 6.
            Me.CurrentObject = Me.LowerObjectOffset + buttonsmax - buttonNumber + 1
        End If
    End Sub

    ''' <summary>
    ''' Lays the control out for ObjectsCount by showing one dot per object up to five and sizing
    ''' the control at 20 px per arrow or dot. Unused buttons move just past the right edge, where
    ''' the control's bounds clip them from view. It also sets ButtonsCount and resets
    ''' LowerObjectOffset, so each call returns the window to its starting place.
    ''' </summary>
    Public Overridable Sub UpdateHostedControlsLayout(ByVal sender As Object)
        Select Case Me.ObjectsCount
            ' Zero or one object: the control shrinks to 20 x 24 and every button is parked at x
            ' 25, so none shows. One object still counts as one dot.
            Case Is < 2
                Me.leftarrowButton.Location = New Drawing.Point(25, 0)
                Me.objectButton1.Location = New Drawing.Point(25, 0)
                Me.objectButton2.Location = New Drawing.Point(25, 0)
                Me.objectButton3.Location = New Drawing.Point(25, 0)
                Me.objectButton4.Location = New Drawing.Point(25, 0)
                Me.objectButton5.Location = New Drawing.Point(25, 0)
                Me.rightarrowButton.Location = New Drawing.Point(25, 0)
                Me.allButton.Location = New Drawing.Point(25, 0)
                Me.Size = New Drawing.Size(20, 24)
                Me.TabStop = False
                Me.objectButton1.TabStop = False
                Me.objectButton2.TabStop = False
                Me.objectButton3.TabStop = False
                Me.objectButton4.TabStop = False
                Me.objectButton5.TabStop = False
                Me.allButton.TabStop = False
                If Me.ObjectsCount = 1 Then
                    Me.ButtonsCount = 1
                Else
                    Me.ButtonsCount = 0
                End If
                Me.LowerObjectOffset = 0
            ' Two objects: four 20 px slots give a width of 80, and the spare dots and option
            ' button sit at x 85, 5 px beyond it.
            Case 2
                Me.leftarrowButton.Location = New Drawing.Point(0, 0)
                Me.objectButton1.Location = New Drawing.Point(20, 0)
                Me.objectButton2.Location = New Drawing.Point(40, 0)
                Me.rightarrowButton.Location = New Drawing.Point(60, 0)
                Me.Size = New Drawing.Size(80, 24)
                Me.objectButton3.Location = New Drawing.Point(85, 0)
                Me.objectButton4.Location = New Drawing.Point(85, 0)
                Me.objectButton5.Location = New Drawing.Point(85, 0)
                Me.allButton.Location = New Drawing.Point(85, 0)
                Me.TabStop = True
                Me.objectButton1.TabStop = True
                Me.objectButton2.TabStop = True
                Me.objectButton3.TabStop = False
                Me.objectButton4.TabStop = False
                Me.objectButton5.TabStop = False
                Me.allButton.TabStop = False
                Me.ButtonsCount = 2
                Me.LowerObjectOffset = 0
            Case 3
                Me.leftarrowButton.Location = New Drawing.Point(0, 0)
                Me.objectButton1.Location = New Drawing.Point(20, 0)
                Me.objectButton2.Location = New Drawing.Point(40, 0)
                Me.objectButton3.Location = New Drawing.Point(60, 0)
                Me.rightarrowButton.Location = New Drawing.Point(80, 0)
                Me.Size = New Drawing.Size(100, 24)
                Me.objectButton4.Location = New Drawing.Point(105, 0)
                Me.objectButton5.Location = New Drawing.Point(105, 0)
                Me.allButton.Location = New Drawing.Point(105, 0)
                Me.TabStop = True
                Me.objectButton1.TabStop = True
                Me.objectButton2.TabStop = True
                Me.objectButton3.TabStop = True
                Me.objectButton4.TabStop = False
                Me.objectButton5.TabStop = False
                Me.allButton.TabStop = False
                Me.ButtonsCount = 3
                Me.LowerObjectOffset = 0
            Case 4
                Me.leftarrowButton.Location = New Drawing.Point(0, 0)
                Me.objectButton1.Location = New Drawing.Point(20, 0)
                Me.objectButton2.Location = New Drawing.Point(40, 0)
                Me.objectButton3.Location = New Drawing.Point(60, 0)
                Me.objectButton4.Location = New Drawing.Point(80, 0)
                Me.rightarrowButton.Location = New Drawing.Point(100, 0)
                Me.Size = New Drawing.Size(120, 24)
                Me.objectButton5.Location = New Drawing.Point(125, 0)
                Me.allButton.Location = New Drawing.Point(125, 0)
                Me.TabStop = True
                Me.objectButton1.TabStop = True
                Me.objectButton2.TabStop = True
                Me.objectButton3.TabStop = True
                Me.objectButton4.TabStop = True
                Me.objectButton5.TabStop = False
                Me.allButton.TabStop = False
                Me.ButtonsCount = 4
                Me.LowerObjectOffset = 0
            Case 5
                Me.leftarrowButton.Location = New Drawing.Point(0, 0)
                Me.objectButton1.Location = New Drawing.Point(20, 0)
                Me.objectButton2.Location = New Drawing.Point(40, 0)
                Me.objectButton3.Location = New Drawing.Point(60, 0)
                Me.objectButton4.Location = New Drawing.Point(80, 0)
                Me.objectButton5.Location = New Drawing.Point(100, 0)
                Me.rightarrowButton.Location = New Drawing.Point(120, 0)
                Me.Size = New Drawing.Size(140, 24)
                Me.allButton.Location = New Drawing.Point(145, 0)
                Me.TabStop = True
                Me.objectButton1.TabStop = True
                Me.objectButton2.TabStop = True
                Me.objectButton3.TabStop = True
                Me.objectButton4.TabStop = True
                Me.objectButton5.TabStop = True
                Me.allButton.TabStop = False
                Me.ButtonsCount = 5
                Me.LowerObjectOffset = 0
            ' More than five objects: all five dots show, and the 80 px option button sits at x
            ' 141, giving a 221 px control. This is the only case where the option button is
            ' visible or has a tab stop.
            Case Else
                Me.leftarrowButton.Location = New Drawing.Point(0, 0)
                Me.objectButton1.Location = New Drawing.Point(20, 0)
                Me.objectButton2.Location = New Drawing.Point(40, 0)
                Me.objectButton3.Location = New Drawing.Point(60, 0)
                Me.objectButton4.Location = New Drawing.Point(80, 0)
                Me.objectButton5.Location = New Drawing.Point(100, 0)
                Me.rightarrowButton.Location = New Drawing.Point(120, 0)
                Me.allButton.Location = New Drawing.Point(141, 0)
                Me.Size = New Drawing.Size(221, 24)
                Me.TabStop = True
                Me.objectButton1.TabStop = True
                Me.objectButton2.TabStop = True
                Me.objectButton3.TabStop = True
                Me.objectButton4.TabStop = True
                Me.objectButton5.TabStop = True
                Me.allButton.TabStop = True
                Me.ButtonsCount = 5
                ' The window starts on the last five objects: with ObjectsCount 12, the offset is
                ' 7 and the dots show objects 8 to 12 in Crescent order.
                Me.LowerObjectOffset = Me.ObjectsCount - 5
        End Select

        ' Repaints so the border matches the new size.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Recomputes SelectedButton from CurrentObject and checks the matching dot. Nothing here
    ''' unchecks the other dots, and a result outside 1 to 5 falls to Case Else and changes no dot.
    ''' </summary>
    Public Sub UpdateHostedControlsState()
        Me.SelectedButton = Me.ConvertObjectsValuetoButtons

        Select Case Me.SelectedButton
            Case 1
                Me.objectButton1.Checked = True
            Case 2
                Me.objectButton2.Checked = True
            Case 3
                Me.objectButton3.Checked = True
            Case 4
                Me.objectButton4.Checked = True
            Case 5
                Me.objectButton5.Checked = True
            Case Else
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Styles are set before CustomizeLayout creates the children. Because CustomizeLayout is
    ''' Overridable, a derived override runs here, before the derived class's own constructor body.
    ''' </summary>
    Public Sub New()
        Me.SetDefaultControlStyles()
        Me.CustomizeLayout()
    End Sub

#End Region

#Region "Subroutine di click"
    ''' <summary>
    ''' Steps one dot to the left: to the previous object in Crescent order and to the next object
    ''' in Decrescent order. Without Show All it wraps inside the visible window; with Show All it
    ''' scrolls the window by one object and wraps around all objects.
    ''' </summary>
    Public Sub LeftArrowButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim p As Integer = Me.CurrentObject


        If Me.NavigationOrder = NavigationOrders.Crescent Then
            p -= 1
            If Me.IsShowAllEnabled Then 'Se la modalità Show All è attivata
                '=======Lower Object=====|=======Upper Object=======|
                '      x x x x x  - - - -|- - - - - x x x x x  - - - -|
                '      p         l-------|-------r         u
                '=======Lower Object=================|=======Upper Object=======|
                '- - - - - x x x x x  - - - - - - - -|- - - - - x x x x x  - - - -|
                '          l-------r                 |.         p         u
                If p = 0 Then
                    ' Stepping below object 1 wraps to the last object, and the window moves to
                    ' the last ButtonsCount objects.
                    p = Me.ObjectsCount
                    Me.LowerObjectOffset = Me.ObjectsCount - Me.ButtonsCount
                End If
                ' Stepping onto the object just before the window scrolls it by one. With offset 7
                ' and CurrentObject 8, p is 7, so the offset drops to 6 and dot 1 now shows object
                ' 7.
                If p = Me.LowerObjectOffset Then
                    Me.LowerObjectOffset -= 1
                End If
            ElseIf p = Me.LowerObjectOffset Then
                ' Without Show All, stepping off the left end wraps to the last dot: offset 7,
                ' five dots and CurrentObject 8 give object 12.
                p = ButtonsCount + LowerObjectOffset
            End If
        Else
            p += 1
            If Me.IsShowAllEnabled Then 'Se la modalità Show All è attivata
                ' Going past the last object wraps to object 1, with the window back at the start.
                If p > Me.ObjectsCount Then
                    p = 1
                    Me.LowerObjectOffset = 0
                End If
                ' Going past the window's right end scrolls it by one: offset 0, five dots and p 6
                ' make the offset 1.
                If p > Me.ButtonsCount + Me.LowerObjectOffset Then
                    Me.LowerObjectOffset += 1
                End If
            ElseIf p > Me.ButtonsCount + Me.LowerObjectOffset Then
                ' Without Show All, the step wraps to the first object in the window: offset 0 and
                ' p 6 give object 1.
                p = Me.LowerObjectOffset + 1
            End If
        End If
        ' Assigning through the property rather than the field is what rechecks the dot and raises
        ' CurrentObjectChanged.
        Me.CurrentObject = p
    End Sub

    ''' <summary>
    ''' Gives the control the hover look when it gains focus, if IsFocusActive is set. The BackColor
    ''' setter skips storing HoverBackColor, so StoredBackcolor still holds the colour to restore.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        If Me.Enabled And Me.IsFocusActive Then
            ' With an inset or outset BorderStyle, the BackColor setter also moves BorderColor and
            ' SolidColor to this colour.
            Me.BackColor = Me.HoverBackColor
            If Me.BackColor = Me.BorderColor Then
                Me.SolidColor = Me.HoverBackColor
            End If
            ' Hover and focus use stronger shading, 0.8 light and 0.2 dark, than the 0.4 and 0.1
            ' used by the BorderColor setter.
            Me.LightColor = ControlPaint.Light(Me.HoverBackColor, 0.8F)
            Me.DarkColor = ControlPaint.Dark(Me.HoverBackColor, 0.2F)
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        ' Same change as OnEnter, but gated on IsMouseActive instead.
        If Me.Enabled And Me.IsMouseActive Then
            Me.BackColor = Me.HoverBackColor
            If Me.BackColor = Me.BorderColor Then
                Me.SolidColor = Me.HoverBackColor
            End If
            Me.LightColor = ControlPaint.Light(Me.HoverBackColor, 0.8F)
            Me.DarkColor = ControlPaint.Dark(Me.HoverBackColor, 0.2F)
            Me.Invalidate()
        End If
        Me.IsMouseOn = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        ' Undoes the hover look. StoredBackcolor is the last back colour set other than
        ' HoverBackColor.
        If Me.IsMouseActive Then
            Me.BackColor = Me.StoredBackcolor
            Me.SolidColor = Me.BorderColor
            ' Here the shades come from the restored back colour, not from BorderColor as in the
            ' BorderColor setter.
            Me.LightColor = ControlPaint.Light(Me.BackColor, 0.4F)
            Me.DarkColor = ControlPaint.Dark(Me.BackColor, 0.1F)
            Me.Invalidate()
        End If
        Me.IsMouseOn = False
        ' The base handler runs last, after the look is restored.
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' The base call paints first; DrawBorder then draws over it through the window handle.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.BorderStyle = BorderStyles.None Then
            Exit Sub
        End If

        Me.DrawBorder()
    End Sub

    ''' <summary>
    ''' Mirror of LeftArrowButtonClick: steps one dot to the right, which is the next object in
    ''' Crescent order and the previous one in Decrescent order.
    ''' </summary>
    Public Sub RightArrowButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim p As Integer = Me.CurrentObject
        If Me.NavigationOrder = NavigationOrders.Crescent Then
            p += 1 'Navigazione verso destra

            If Me.IsShowAllEnabled Then 'Se la modalità Show All è attivata
                ' Show All, Crescent: with 12 objects, CurrentObject 12 gives p 13, which wraps to
                ' 1 and resets the offset to 0.
                If p > Me.ObjectsCount Then
                    p = 1
                    Me.LowerObjectOffset = 0
                End If
                If p > Me.ButtonsCount + Me.LowerObjectOffset Then
                    Me.LowerObjectOffset += 1
                End If
            ElseIf p > Me.ButtonsCount + Me.LowerObjectOffset Then
                ' Without Show All, the step wraps within the window: offset 7, five dots and
                ' CurrentObject 12 give p 13, then object 8.
                p = Me.LowerObjectOffset + 1
            End If
        Else
            p -= 1
            If Me.IsShowAllEnabled Then 'Se la modalità Show All è attivata
                ' Stepping below object 1 wraps to the last object and moves the window to the
                ' last ButtonsCount objects; with 12 objects the offset becomes 7.
                If p = 0 Then
                    p = Me.ObjectsCount
                    Me.LowerObjectOffset = Me.ObjectsCount - Me.ButtonsCount
                End If
                If p = Me.LowerObjectOffset Then
                    Me.LowerObjectOffset -= 1
                End If
            ElseIf p = Me.LowerObjectOffset Then
                ' Without Show All, passing the window's low end wraps to its top object, which in
                ' Decrescent order is dot 1.
                p = Me.ButtonsCount + Me.LowerObjectOffset
            End If
        End If
        Me.CurrentObject = p
    End Sub

    ''' <summary>
    ''' Turns the clicked dot's Name into its number and selects the object that dot shows. Clicking
    ''' the dot already selected does nothing unless Show All is on. sender.name is late-bound, so
    ''' sender must expose a Name ending in a digit.
    ''' </summary>
    Public Sub SelectionButtonsClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Val of the last character of the name: objectButton3 gives 3.
        Dim n As Integer = Val(Microsoft.VisualBasic.Right(sender.name, 1))
        If n <> Me.SelectedButton Or Me.IsShowAllEnabled Then
            If Me.NavigationOrder = NavigationOrders.Crescent Then
                ' Crescent: offset 7 and dot 3 select object 10.
                Me.CurrentObject = n + Me.LowerObjectOffset
            Else
                ' Same reversed mapping as RandomClick: with offset 0 and five dots, dot 2
                ' selects object 4.
                Me.CurrentObject = Me.LowerObjectOffset + Me.ButtonsCount - n + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Show All from the option allButton reports, then lays the control out again, which
    ''' returns LowerObjectOffset to its starting value.
    ''' </summary>
    Public Sub ShowAllButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Select Case Me.allButton.ActiveOption
            Case i68TrioButton.Options.First
                Me.IsShowAllEnabled = True
            Case i68TrioButton.Options.Second
                ' The second option means Show All only when the third option is enabled.
                ' CustomizeLayout leaves it disabled, so here the second option turns Show All
                ' off.
                If Me.allButton.IsThirdOptionEnabled Then
                    Me.IsShowAllEnabled = True
                Else
                    Me.IsShowAllEnabled = False
                End If
            Case i68TrioButton.Options.Third
                Me.IsShowAllEnabled = False
        End Select
        ' The new layout restores ButtonsCount and the starting window for the current
        ' ObjectsCount.
        Me.UpdateHostedControlsLayout(sender)
    End Sub

#End Region

#Region "BackColor"
    ''' <summary>
    ''' Besides setting the base colour, it remembers every colour except HoverBackColor in
    ''' StoredBackcolor for OnMouseLeave. With an inset or outset style, it also keeps the border in
    ''' the back colour.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyBase.BackColor = value
            ' Skipping the hover colour lets the hover and focus handlers set BackColor without
            ' losing the colour to restore.
            If value <> Me.HoverBackColor Then
                Me.StoredBackcolor = value
            End If
            If Me.BorderStyle = BorderStyles.SimpleInset Or Me.BorderStyle = BorderStyles.SimpleOutset Or _
            Me.BorderStyle = BorderStyles.SystemInset Or Me.BorderStyle = BorderStyles.SystemOutset Then
                ' The BorderColor setter also refreshes LightColor and DarkColor from this colour.
                Me.BorderColor = value
                Me.SolidColor = value
            End If
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "BackImage"
    ''' <summary>
    ''' Keeps its own reference to the image and shows it through BackgroundImage.
    ''' </summary>
    Public Property BackImage() As Image
        Get
            Return Me._Image
        End Get
        Set(ByVal Value As Image)
            Me._Image = Value
            Me.BackgroundImage = Value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "BorderColor"
    ''' <summary>
    ''' Setting it recomputes SolidColor, LightColor and DarkColor from the value; those three then
    ''' follow it until a focus, hover or mouse-leave handler changes them. The setter does not
    ''' invalidate, so the change shows on the next paint.
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(Color), "WindowFrame")> _
    <Description("The border color used to paint the control.")> _
    Public Property BorderColor() As Color

        Get
            Return Me._BorderColor
        End Get
        Set(ByVal value As Color)
            Me._BorderColor = value
            Me.SolidColor = value
            Me.LightColor = ControlPaint.Light(value, 0.4F)
            Me.DarkColor = ControlPaint.Dark(value, 0.1F)
        End Set
    End Property

#End Region

#Region "BorderSize"
    ''' <summary>
    ''' DrawBorder rounds it with CInt and gives every side that width.
    ''' </summary>
    <DefaultValue(3)> _
    <Category("Appearance")> _
    <Description("The dimension of the border.")> _
    Public Property BorderSize() As Single
        Get
            Return Me._BorderSize
        End Get
        Set(ByVal value As Single)
            Me._BorderSize = value
            If value <= 10 Then
                Me._BorderSize = value
            End If
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "BorderStyle"
    ''' <summary>
    ''' The value is stored in a ButtonBorderStyle field and read back. Choosing an inset or outset
    ''' style sets the border colours to the current BackColor.
    ''' </summary>
    <Category("Appearance"), DefaultValue(7)> _
    <Description("The style of the border.")> _
    Public Overridable Property BorderStyle() As BorderStyles
        Get
            Return CType(Me._BorderStyle, BorderStyles)
        End Get
        Set(ByVal value As BorderStyles)
            Me._BorderStyle = CType(value, ButtonBorderStyle)
            If value = BorderStyles.SimpleInset Or value = BorderStyles.SimpleOutset Or _
            value = BorderStyles.SystemInset Or value = BorderStyles.SystemOutset Then
                Me.BorderColor = Me.BackColor
                Me.SolidColor = Me.BackColor
            End If
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The numbers matter: the value is kept as an integer in a ButtonBorderStyle field, and
    ''' DefaultValue(7) on BorderStyle names SimpleOutset.
    ''' </summary>
    Public Enum BorderStyles As Integer
        None = 0
        Solid = 1
        SystemInset = 2
        SystemOutset = 3
        Dotted = 4
        Dashed = 5
        SimpleInset = 6
        SimpleOutset = 7
    End Enum

#End Region

#Region "CurrentObject"
    ''' <summary>
    ''' Setting it always reselects the dot and raises CurrentObjectChanged, even when the value is
    ''' unchanged. The dot mapping reads LowerObjectOffset and ButtonsCount, so ObjectsCount should
    ''' be set first.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(False)> _
    <Description("Rappresenta l'oggetto attivo")> _
    Public Property CurrentObject As Byte
        Get
            Return _CurrentObject
        End Get
        Set(value As Byte)
            _CurrentObject = value
            ' The dot is updated before listeners hear of the change.
            UpdateHostedControlsState()
            RaiseEvent CurrentObjectChanged(Me, New EventArgs)
        End Set
    End Property

#End Region

#Region "ForeColor"
    ''' <summary>
    ''' Mirrors BackColor: every colour except HoverForeColor is remembered in StoredForecolor.
    ''' </summary>
    Public Overrides Property ForeColor As Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Drawing.Color)
            MyBase.ForeColor = value
            If value <> Me.HoverForeColor Then
                Me.StoredForecolor = value
            End If
            If Me.DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property

#End Region

#Region "HoverBackColor"
    ''' <summary>
    ''' Read by OnEnter and OnMouseEnter when they switch the look; a change made while hovered
    ''' shows on the next enter.
    ''' </summary>
    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "WindowFrame")> _
    <Description("The color used when mouse is over the control.")> _
    Public Property HoverBackColor() As Color
        Get
            Return _HoverBackColor
        End Get
        Set(ByVal Value As Color)
            _HoverBackColor = Value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "HoverForeColor"
    ''' <summary>
    ''' The ForeColor setter compares against it to decide whether to remember a fore colour.
    ''' </summary>
    <Category("Appearance")> _
    <DefaultValue(GetType(Color), "WindowFrame")> _
    <Description("The forecolor used when mouse is over the control.")> _
    Public Property HoverForeColor() As Color
        Get
            Return _HoverForeColor
        End Get
        Set(ByVal Value As Color)
            _HoverForeColor = Value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "IsFocusActive"
    ''' <summary>
    ''' Turning it on copies BackColor into BorderColor, which also recomputes SolidColor,
    ''' LightColor and DarkColor; turning it off changes no colour.
    ''' </summary>
    <Category("Layout")> _
    <DefaultValue(False)> _
    <Description("Definisce se il controllo deve reagire quando riceve il focus")> _
    Public Property IsFocusActive() As Boolean
        Get
            Return Me._IsFocusActive
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.BorderColor = Me.BackColor
            End If
            Me._IsFocusActive = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "IsMouseActive"
    ''' <summary>
    ''' Same side effect as IsFocusActive: True copies BackColor into BorderColor. Because
    ''' CustomizeLayout sets it after BorderColor, the starting border matches the back colour.
    ''' </summary>
    <Category("Layout")> _
    <DefaultValue(True)> _
    <Description("Definisce se il controllo deve reagire o no al passaggio del mouse")> _
    Public Property IsMouseActive() As Boolean
        Get
            Return Me._IsMouseActive
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.BorderColor = Me.BackColor
            End If
            Me._IsMouseActive = value
            If Me.DesignMode Then
                Me.Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "IsShowAllEnabled"
    ''' <summary>
    ''' Only this class can change it; ShowAllButtonClick sets it from the option button.
    ''' </summary>
    Public Property IsShowAllEnabled As Boolean
        Get
            Return _IsShowAllEnabled
        End Get
        Private Set(value As Boolean)
            _IsShowAllEnabled = value
        End Set
    End Property

#End Region

#Region "ObjectsCount"
    ''' <summary>
    ''' Setting it lays the control out at once, setting ButtonsCount and resetting
    ''' LowerObjectOffset. It does not touch CurrentObject or the checked dot, so set CurrentObject
    ''' afterwards.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(False)> _
    <Description("Rappresenta il contatore degli oggetti caricabili")> _
    Public Property ObjectsCount As Byte
        Get
            Return _ObjectsCount
        End Get
        Set(value As Byte)
            _ObjectsCount = value
            Me.UpdateHostedControlsLayout(Me)
        End Set
    End Property

#End Region

#Region "SelectedButton"
    ''' <summary>
    ''' The setter only stores the dot number; UpdateHostedControlsState is what checks the matching
    ''' dot.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(False)> _
    <Description("Rappresenta il bottone attivo")> _
    Public Property SelectedButton As Byte
        Get
            Return _SelectedButton
        End Get
        Set(value As Byte)
            If _SelectedButton <> value Then

                _SelectedButton = value
            End If
        End Set
    End Property

#End Region

#Region "NavigationOrder"
    ''' <summary>
    ''' Rappresenta la struttura di navigazione sia a livello grafico sia a livello logico.
    ''' </summary>
    Public Enum NavigationOrders As Integer
        ''' <summary>
        ''' Dots count up from the left: dot n shows object n + LowerObjectOffset.
        ''' </summary>
        Crescent
        ''' <summary>
        ''' Dots count down from the left: dot 1 shows the highest object in the window, and the
        ''' arrows step the object number the other way.
        ''' </summary>
        Decrescent
    End Enum
    ''' <summary>
    ''' Auto-property that defaults to Crescent. Each navigation method reads it on every call, but
    ''' the checked dot is not recomputed until CurrentObject is set or UpdateHostedControlsState
    ''' runs.
    ''' </summary>
    Public Property NavigationOrder As NavigationOrders

#End Region

End Class
