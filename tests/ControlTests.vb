Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms

''' <summary>Controls of U1–U8, U10 and U13, built as a tool's designer code builds them and
''' driven through real pointer and key events.</summary>
<Collection("UI")>
Public Class ControlTests
    <Fact>
    Public Sub FlatButtonPaintsHoversClicksAndGraysOut()
        ' A 3-pixel solid border on a 100 by 40 button covers 2·3·100 + 2·3·34 = 804 pixels, well
        ' above the 300 blue pixels the test asks for.
        Dim framed As New i68Button With {.Location = New Point(10, 80), .Size = New Size(100, 40),
            .BorderStyle = i68Button.BorderStyles.Solid, .BorderSize = 3, .BorderColor = Color.Blue}
        Dim btn As New i68DarkButton With {.Location = New Point(10, 10), .Size = New Size(200, 50), .Text = "WWWW",
            .Font = New Font("DejaVu Sans", 18), .ForeColor = Color.Red, .DisabledMode = i68Button.DisabledModes.Full}
        Dim clicks = 0
        AddHandler btn.Click, Sub() clicks += 1
        Dim f = Host(btn, framed)
        Run(f, Sub()
            Assert.True(Count(Grab(btn), btn.ForeColor) > 50)
            Assert.True(Count(Grab(framed), Color.Blue) > 300)
            ' Hovering swaps in the hover colours; later the pointer is moved to a free spot of
            ' the form so the button leaves hover before its colours are checked again.
            MoveTo(btn)
            Assert.Equal(btn.HoverBackColor, btn.BackColor)
            Assert.Equal(btn.HoverForeColor, btn.ForeColor)
            Click(btn)
            Assert.Equal(1, clicks)
            ' Return on the button, focused by the click, raises Click a second time.
            Press(KeyReturn)
            Assert.Equal(2, clicks)
            MoveTo(f, 350, 250)
            Assert.Equal(Color.Red, btn.ForeColor)
            ' With the pointer gone, the black background fills more than 100 pixels around the
            ' red text.
            Assert.True(Count(Grab(btn), Color.Black) > 100)
            ' DisabledMode Full replaces the fore colour while disabled, so no red pixel may
            ' remain; enabling again brings the red text back.
            Ui(Sub() btn.Enabled = False)
            Assert.NotEqual(Color.Red, btn.ForeColor)
            Assert.Equal(0, Count(Grab(btn), Color.Red))
            Ui(Sub() btn.Enabled = True)
            Assert.True(Count(Grab(btn), Color.Red) > 50)
        End Sub)
    End Sub

    <Fact>
    Public Sub ArrowButtonShowsItsDirection()
        ' The default direction is grabbed first so the test can show that changing it redraws the
        ' glyph.
        Dim arrow As New i68DarkArrowButton With {.Location = New Point(10, 10), .ForeColor = Color.Red}
        Dim changes = 0, clicks = 0
        AddHandler arrow.ArrowDirectionChanged, Sub() changes += 1
        AddHandler arrow.Click, Sub() clicks += 1
        Dim f = Host(arrow)
        Run(f, Sub()
            Dim left = Grab(arrow)
            ' Setting Up changes Text to the ▲ glyph and raises ArrowDirectionChanged exactly
            ' once.
            Ui(Sub() arrow.ArrowDirection = i68ArrowButton.ArrowDirections.Up)
            Assert.Equal("▲", arrow.Text)
            Assert.Equal(1, changes)
            Dim up = Grab(arrow)
            Assert.True(Count(up, Color.Red) > 10)
            ' Differing red counts prove the drawn glyph changed, not only Text.
            Assert.NotEqual(Count(left, Color.Red), Count(up, Color.Red))
            Click(arrow)
            Assert.Equal(1, clicks)
        End Sub)
    End Sub

    <Fact>
    Public Sub TrioButtonCyclesItsOptions()
        ' With the third option enabled the options cycle First, Second, Third and back to First,
        ' each step raising ActiveOptionChanged, which gives the three changes checked at the end.
        Dim trio As New i68TrioButton With {.Location = New Point(10, 10), .IsThirdOptionEnabled = True,
            .TextFirstOption = "one", .TextSecondOption = "two", .TextThirdOption = "three", .BackColorSecondOption = Color.Green}
        Dim changes = 0
        AddHandler trio.ActiveOptionChanged, Sub() changes += 1
        Dim f = Host(trio)
        Run(f, Sub()
            Assert.Equal("one", trio.Text)
            Click(trio)
            Assert.Equal(i68TrioButton.Options.Second, trio.ActiveOption)
            Assert.Equal("two", trio.Text)
            ' Checked after the pointer leaves, so BackColorSecondOption is seen without hover
            ' colours over it.
            MoveTo(f, 350, 250)
            Assert.Equal(Color.Green, trio.BackColor)
            Assert.True(Count(Grab(trio), Color.Green) > 1000)
            Ui(Sub() trio.Focus())
            ' Return on the focused button advances like a click, here to the third option.
            Press(KeyReturn)
            Assert.Equal("three", trio.Text)
            Click(trio)
            Assert.Equal(i68TrioButton.Options.First, trio.ActiveOption)
            Assert.Equal(3, changes)
        End Sub)
    End Sub

    <Fact>
    Public Sub RadioButtonsCheckOneAtATime()
        ' r1 sets no CheckedColor and so keeps the control's defaults, while r2 shows Lime when
        ' checked.
        Dim r1 As New i68RadioButton With {.Location = New Point(10, 10), .Size = New Size(200, 40),
            .Text = "first", .Font = New Font("DejaVu Sans", 16)}
        Dim r2 As New i68RadioButton With {.Location = New Point(10, 60), .Size = New Size(200, 40), .CheckedColor = Color.Lime,
            .Checked = True, .Text = "second", .Font = New Font("DejaVu Sans", 16)}
        Dim f = Host(r1, r2)
        Run(f, Sub()
            Assert.True(Count(Grab(r2), Color.Lime) > 100)
            Assert.True(Count(Grab(r2), r2.ForeColor) > 100)
            ' Clicking r1 and pressing Return on it leaves r1 checked and unchecks r2, so the two
            ' act as one group on the form.
            Click(r1)
            Press(KeyReturn)
            Assert.True(r1.Checked)
            Assert.False(r2.Checked)
            MoveTo(f, 350, 250)
            Assert.Equal(Color.Black.ToArgb(), Grab(r1).GetPixel(17, 20).ToArgb())
            ' Unchecked, r2 must drop every Lime pixel, not just its Checked flag.
            Assert.Equal(0, Count(Grab(r2), Color.Lime))
        End Sub)
    End Sub

    <Fact>
    Public Sub ActiveButtonDrawsItsShapeAndToggles()
        ' The ellipse centre is (60, 40) with half-axes 60 and 40: (30, 40) gives (30/60)² = 0.25
        ' < 1, inside and green, while (2, 2) gives about 0.93 + 0.90 = 1.83 > 1, outside the
        ' shape.
        Dim btn As New i68ActiveButton With {.Location = New Point(10, 10), .Size = New Size(120, 80), .ButtonStyle = i68ActiveButton.ButtonStyles.Ellipse,
            .ButtonColor = Color.Green, .IsCheckable = True, .Text = "OK", .ForeColor = Color.Red, .Font = New Font("DejaVu Sans", 18)}
        Dim clicks = 0
        AddHandler btn.Click, Sub() clicks += 1
        Dim f = Host(btn)
        Run(f, Sub()
            Dim shot = Grab(btn)
            Assert.True(Count(shot, Color.Red) > 20)
            Assert.Equal(Color.Green.ToArgb(), shot.GetPixel(30, 40).ToArgb())
            Assert.NotEqual(Color.Green.ToArgb(), shot.GetPixel(2, 2).ToArgb())
            ' IsCheckable makes one click both raise Click and set IsSelected.
            Click(btn)
            Assert.Equal(1, clicks)
            Assert.True(btn.IsSelected)
        End Sub)
    End Sub

    <Fact>
    Public Sub BevelButtonTogglesSelection()
        Dim btn As New i68BevelOptionButton With {.Location = New Point(10, 10), .Size = New Size(160, 50), .UnselectedBackColor = Color.Gray,
            .SelectedBackColor = Color.Green, .Text = "WWW", .ForeColor = Color.Red, .Font = New Font("DejaVu Sans", 18)}
        ' A button with no colours set still draws its face in SystemColors.Control.
        Dim bare As New i68BevelOptionButton With {.Location = New Point(10, 80)}
        Dim f = Host(btn, bare)
        Run(f, Sub()
            Assert.True(Count(Grab(btn), Color.Red) > 50)
            Assert.True(Count(Grab(bare), SystemColors.Control) > 1000)
            Click(btn)
            Assert.True(btn.IsSelected)
            MoveTo(f, 350, 250)
            ' Selected, the button shows SelectedBackColor once the pointer is away; a second
            ' click clears IsSelected.
            Assert.Equal(Color.Green, btn.BackColor)
            Assert.True(Count(Grab(btn), Color.Green) > 1000)
            Click(btn)
            Assert.False(btn.IsSelected)
        End Sub)
    End Sub

    <Fact>
    Public Sub LabelDrawsShadowChecksAndFlashes()
        ' ShadowOffsets (3, 0) puts a blue copy of the text three pixels right of the red text.
        Dim lbl As New i68Label With {.Location = New Point(10, 10), .Size = New Size(250, 50), .Text = "WWWW", .ForeColor = Color.Red,
            .ShadowColor = Color.Blue, .ShadowOffsets = New Point(3, 0), .CheckedBackcolor = Color.Cyan, .IsCheckable = True,
            .CheckedForeColor = Color.Lime, .TextAlign = ContentAlignment.MiddleCenter}
        Dim changes = 0, offThread = False
        AddHandler lbl.CheckedChanged, Sub() changes += 1
        ' Records whether VisibleChanged ever fires off the UI thread; the flashing check asserts
        ' it never does.
        AddHandler lbl.VisibleChanged, Sub() offThread = offThread Or lbl.InvokeRequired
        Dim f = Host(lbl)
        Run(f, Sub()
            Dim shot = Grab(lbl)
            Assert.True(Count(shot, Color.Red) > 50)
            Assert.True(Count(shot, Color.FromArgb(166, 166, 255)) > 10)
            Click(lbl)
            Assert.True(lbl.Checked)
            Assert.Equal(1, changes)
            MoveTo(f, 350, 250)
            Assert.True(Count(Grab(lbl), Color.Lime) > 50)
            Ui(Sub() lbl.Enabled = False)
            ' Disabled, the checked label draws in LightGray; enabled again it goes back to its
            ' CheckedForeColor, Lime.
            Assert.True(Painted(lbl, Color.LightGray) > 5)
            Ui(Sub() lbl.Enabled = True)
            Assert.True(Painted(lbl, Color.Lime) > 5)
            Dim seenHidden = False
            ' Twenty samples 50 ms apart watch about one second of flashing for at least one
            ' hidden moment; after flashing stops, a 600 ms wait comes before Visible must be
            ' True.
            Ui(Sub() lbl.IsFlashing = True)
            For i = 1 To 20
                Thread.Sleep(50)
                If Not lbl.Visible Then seenHidden = True
            Next
            Ui(Sub() lbl.IsFlashing = False)
            Thread.Sleep(600)
            Assert.True(seenHidden)
            Assert.True(lbl.Visible)
            Assert.False(offThread)
            ' A BackColor set while checked shows once the label is unchecked, filling more than
            ' 1000 of its pixels.
            Ui(Sub() lbl.BackColor = Color.Yellow)
            Ui(Sub() lbl.Checked = False)
            Assert.True(Count(Grab(lbl), Color.Yellow) > 1000)
        End Sub)
    End Sub

    <Fact>
    Public Sub TextBoxesFrameAndFilterKeys()
        ' The box spans x 20 to 170; FixedBold draws its border outside the control on the form,
        ' so the pixels two left and two right of those edges must be red.
        Dim box As New i68TextBox With {.Location = New Point(20, 20), .Size = New Size(150, 24), .BorderColor = Color.Red,
            .BorderMode = i68TextBox.BorderStyles.FixedBold, .DisabledColorMode = i68TextBox.DisabledModeColor.CurrentDisabledColor, .ForeColor = Color.LightGreen}
        Dim digits As New i68MaskedTextBox With {.Location = New Point(20, 80), .Size = New Size(150, 24), .MaskStyle = i68MaskedTextBox.MaskStyles.NumericsOnly,
            .DisabledColorMode = i68MaskedTextBox.DisabledModeColor.CurrentDisabledColor, .ForeColor = Color.LightGreen}
        Dim f = Host(box, digits)
        Run(f, Sub()
            Dim shot = Grab(f)
            Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(18, 30).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(172, 30).ToArgb())
            Click(box)
            ' &H61 and &H37 are the key codes of "a" and "7": the plain box takes the letter,
            ' while the NumericsOnly box rejects it and keeps only the digit.
            Press(&H61)
            Assert.Equal("a", box.Text)
            Click(digits)
            Press(&H61)
            Press(&H37)
            Assert.Equal("7", digits.Text)
            ' Disabled, each shows DisabledColor; enabled again, its own ForeColor, even one set while disabled.
            For Each c As Control In {box, digits}
                Ui(Sub() c.Enabled = False)
                ' SkyBlue is expected while disabled, though no DisabledColor is set in the
                ' initializer.
                Assert.True(Painted(c, Color.SkyBlue) > 5)
                Ui(Sub() c.Enabled = True)
                Assert.True(Painted(c, Color.LightGreen) > 5)
                Ui(Sub() c.Enabled = False)
                Ui(Sub() c.ForeColor = Color.Pink)
                Ui(Sub() c.Enabled = True)
                Assert.True(Painted(c, Color.Pink) > 5)
            Next
            ' Going through None before FixedEnlarged and then refreshing the form checks that the
            ' wider border appears four pixels out after a style change.
            Ui(Sub() box.BorderMode = i68TextBox.BorderStyles.None)
            Ui(Sub() box.BorderMode = i68TextBox.BorderStyles.FixedEnlarged)
            Ui(Sub() f.Refresh())
            Assert.Equal(Color.Red.ToArgb(), Grab(f).GetPixel(16, 30).ToArgb())
        End Sub)
    End Sub

    ''' <summary>
    ''' A 20 by 20 bitmap of one colour, used as a back image so that image pixels are easy to
    ''' count.
    ''' </summary>
    Private Shared Function Solid(col As Color) As Bitmap
        Dim b As New Bitmap(20, 20)
        Using g = Graphics.FromImage(b)
            g.Clear(col)
        End Using
        Return b
    End Function

    <Fact>
    Public Sub PanelsShowBorderImageHoverAndAnimation()
        ' Pixel (1, 40) lies in the 3-pixel red border and (50, 40) in the interior, where the
        ' lime back image must show.
        Dim panel As New i68Panel With {.Location = New Point(10, 10), .Size = New Size(100, 80), .BorderStyle = i68Panel.BorderStyles.Solid,
            .BorderSize = 3, .BorderColor = Color.Red, .HoverBackColor = Color.Blue, .BackImage = Solid(Color.Lime),
            .AnimationClick = i68Panel.Animations.Inflateall}
        Dim dark As New i68DarkActivePanel With {.Location = New Point(150, 10), .Size = New Size(200, 120), .BackImage = Solid(Color.Lime)}
        Dim plain As New i68DarkPanel With {.Location = New Point(10, 150), .Size = New Size(100, 80)}
        Dim options = 0, clicks = 0
        AddHandler dark.ActiveOptionChanged, Sub() options += 1
        AddHandler plain.Click, Sub() clicks += 1
        Dim f = Host(panel, dark, plain)
        Run(f, Sub()
            Dim shot = Grab(panel)
            Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(1, 40).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), shot.GetPixel(50, 40).ToArgb())
            ' The dark panel draws its lime image faded, not pure lime but with green still over
            ' red by more than 60; hovering must brighten it while BackColor stays WindowFrame.
            Dim faded = Grab(dark).GetPixel(100, 30)
            Assert.NotEqual(Color.Lime.ToArgb(), faded.ToArgb())
            Assert.True(faded.G > faded.R + 60)
            MoveTo(dark, 100, 30)
            Assert.True(Grab(dark).GetPixel(100, 30).G > faded.G)
            Assert.Equal(SystemColors.WindowFrame, dark.BackColor)
            ' optionbutton is the dark panel's trio button; one click moves it to Second and
            ' raises ActiveOptionChanged once.
            Click(dark.optionbutton)
            Assert.Equal(i68TrioButton.Options.Second, dark.ActiveOption)
            Assert.Equal(1, options)
            MoveTo(panel)
            Assert.Equal(Color.Blue, panel.BackColor)
            Ui(Sub() panel.Focus())
            Dim before = panel.Bounds, widest = 0
            ' Return on the focused panel starts the Inflateall animation; width is sampled every
            ' 10 ms for about half a second, and after a further 500 ms the bounds must be back
            ' where they started.
            Press(KeyReturn, 0)
            For i = 1 To 50
                widest = Math.Max(widest, panel.Width)
                Thread.Sleep(10)
            Next
            Thread.Sleep(500)
            Assert.True(widest > before.Width)
            Assert.Equal(before, panel.Bounds)
            Ui(Sub() plain.Focus())
            ' Return on the focused plain dark panel raises its Click.
            Press(KeyReturn)
            Assert.Equal(1, clicks)
        End Sub)
    End Sub

    <Fact>
    Public Sub NavigatorsPageThroughObjects()
        ' nav pages three objects starting at object 1; all holds eight, starting at object 4.
        Dim nav As New i68NavigatorPlus With {.Location = New Point(10, 10), .ObjectsCount = 3, .CurrentObject = 1}
        Dim all As New i68Navigator With {.Location = New Point(10, 60), .ObjectsCount = 8, .CurrentObject = 4}
        Dim changes = 0, edits = 0
        AddHandler nav.CurrentObjectChanged, Sub() changes += 1
        AddHandler nav.EditButtonClick, Sub() edits += 1
        Dim f = Host(nav, all)
        Run(f, Sub()
            ' The arrows step by one and object buttons jump directly; each of the three moves
            ' raises CurrentObjectChanged.
            Click(nav.rightarrowButton)
            Assert.Equal(2, nav.CurrentObject)
            Assert.True(nav.objectButton2.Checked)
            Click(nav.objectButton3)
            Assert.Equal(3, nav.CurrentObject)
            Click(nav.leftarrowButton)
            Assert.Equal(2, nav.CurrentObject)
            Assert.Equal(3, changes)
            Click(nav.editButton)
            Assert.Equal(1, edits)
            ' Decrescent, the three dots stand for objects 3, 2 and 1; a random pick stays among them.
            Ui(Sub() nav.NavigationOrder = i68Navigator.NavigationOrders.Decrescent)
            ' In Decrescent order the first dot stands for the highest object, 3.
            Click(nav.objectButton1)
            Assert.Equal(3, nav.CurrentObject)
            Assert.True(nav.objectButton1.Checked)
            ' RandomClick runs twenty times and every pick must stay among objects 1 to 3.
            Dim picks = Ui(Function() Enumerable.Range(1, 20).Select(Function(i)
                                                                         nav.RandomClick()
                                                                         Return nav.CurrentObject
                                                                     End Function).ToList())
            Assert.All(picks, Sub(p) Assert.InRange(p, CByte(1), CByte(3)))
            ' allButton switches show-all on and changes its caption to "All".
            Click(all.allButton)
            Assert.True(all.IsShowAllEnabled)
            Assert.Equal("All", all.allButton.Text)
            Click(all.leftarrowButton)
            MoveTo(all, 140, 12)
            ' Hovering the navigator at (140, 12) leaves its BackColor at
            ' SystemColors.WindowFrame.
            Assert.Equal(SystemColors.WindowFrame, all.BackColor)
            MoveTo(f, 350, 250)
            ' With show-all on, the test expects the first object button to select object 3 here.
            Click(all.objectButton1)
            Assert.Equal(3, all.CurrentObject)
            ' Show-all stays on when the objects drop to three: left of object 1 is object 3.
            Ui(Sub()
                   all.ObjectsCount = 3
                   all.CurrentObject = 1
               End Sub)
            Click(all.leftarrowButton)
            Assert.Equal(3, all.CurrentObject)
        End Sub)
    End Sub

    <Fact>
    Public Sub RichTextBoxLetsItsParentShowThrough()
        ' The transparent BackColor lets the form's lime through: more than 10000 of the box's 200
        ' × 100 = 20000 pixels, over half, must be lime.
        Dim rtb As New i68RichTextBox With {.Location = New Point(20, 20), .Size = New Size(200, 100), .BackColor = Color.Transparent,
            .ForeColor = Color.Red, .Text = "WWWW", .Font = New Font("DejaVu Sans", 18)}
        Dim f = Host(rtb)
        f.BackColor = Color.Lime
        Run(f, Sub()
            Dim shot = Grab(rtb)
            Assert.True(Count(shot, Color.Lime) > 10000)
            Assert.True(Count(shot, Color.Red) > 50)
            ' The click at (150, 80) lies past the end of the text, so the typed x (&H78) lands
            ' after it.
            Click(rtb, 150, 80)
            Press(&H78)
            Assert.Equal("WWWWx", rtb.Text)
        End Sub)
    End Sub
End Class
