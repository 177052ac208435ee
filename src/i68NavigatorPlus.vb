''' <summary>
''' Extends the navigator with an edit button that sits to the right of the arrow and object
''' buttons, and re-raises its clicks as EditButtonClick. CustomizeLayout creates the button after
''' the base layout is built. UpdateHostedControlsLayout places it, so it needs CustomizeLayout to
''' have run first. The layout depends on ObjectsCount: visible buttons sit 20 px apart, and unused
''' ones are moved just past the control's width, where they fall outside the visible area.
''' </summary>
Public Class i68NavigatorPlus
    Inherits i68Navigator

#Region "Events"

    ''' <summary>
    ''' Raised only from OnEditButtonClick, which passes on the button's own sender and event args
    ''' unchanged.
    ''' </summary>
    Public Event EditButtonClick(sender As Object, e As System.EventArgs)

#End Region 'Events

#Region "Properties"

    ''' <summary>
    ''' Access the edit button
    ''' </summary>
    Public WithEvents editButton As i68Button

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' The base layout runs first, so the inherited buttons exist before the edit button is added
    ''' beside them. Each call creates and adds a new button instance.
    ''' </summary>
    Public Overrides Sub CustomizeLayout()
        MyBase.CustomizeLayout()
        Me.SuspendLayout()

        editButton = New i68Button()
        editButton.ForeColor = Color.FromArgb(235, 190, 195, 200)
        ' Hover colors come from the base colors, lightened slightly with ControlPaint.Light. The
        ' stored fields keep the unlightened originals.
        editButton.HoverForeColor = ControlPaint.Light(editButton.ForeColor, 0.05F)
        editButton.StoredForecolor = editButton.ForeColor
        editButton.BackColor = Color.FromArgb(180, 45, 95, 155)
        editButton.HoverBackColor = ControlPaint.Light(editButton.BackColor, 0.02F)
        editButton.StoredBackcolor = editButton.BackColor
        editButton.BorderStyle = i68Button.BorderStyles.Solid
        editButton.BorderSize = 1
        editButton.BorderColor = Color.FromArgb(200, 45, 95, 155)
        editButton.SolidColor = Color.FromArgb(200, 45, 95, 155)
        editButton.Font = New Font("Segoe UI", 8.0F)
        editButton.TextAlignment = ContentAlignment.MiddleCenter
        editButton.IsFocusActive = True
        editButton.IsMouseActive = True
        editButton.TabIndex = 7
        ' The 80 px width sets the layout below: the edit button starts 1 px right of the right
        ' arrow, and the control's width is that start plus 80.
        editButton.Size = New Size(80, 23)
        Me.Controls.Add(editButton)

        ' Only in the designer is a repaint requested here, so the new button appears at design
        ' time.
        If Me.DesignMode Then Me.Invalidate()

        ' False resumes layout logic without forcing an immediate layout pass. Positions are set
        ' later by UpdateHostedControlsLayout.
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Each visible object button adds 20 px: for n buttons the right arrow is at 20*(n+1) and the
    ''' edit button at 20*(n+1)+21. ButtonsCount is the number of object buttons shown, and
    ''' LowerObjectOffset is how many objects lie beyond those five.
    ''' </summary>
    Public Overrides Sub UpdateHostedControlsLayout(ByVal sender As Object)
        Select Case ObjectsCount
            ' With zero or one object, every navigation button is moved to x=85, beyond the 81 px
            ' width. Only the edit button shows, at x=1.
            Case Is < 2
                ' Display one button only
                leftarrowButton.Location = New Point(85, 0)
                objectButton1.Location = New Point(85, 0)
                objectButton2.Location = New Point(85, 0)
                objectButton3.Location = New Point(85, 0)
                objectButton4.Location = New Point(85, 0)
                objectButton5.Location = New Point(85, 0)
                rightarrowButton.Location = New Point(85, 0)
                allButton.Location = New Point(85, 0)
                editButton.Location = New Point(1, 0)
                Me.Size = New Size(81, 24)
                Me.TabStop = True
                objectButton1.TabStop = False
                objectButton2.TabStop = False
                objectButton3.TabStop = False
                objectButton4.TabStop = False
                objectButton5.TabStop = False
                allButton.TabStop = False
                editButton.TabStop = True

                ' ButtonsCount still tells one object apart from none, even though no object
                ' button is visible.
                If ObjectsCount = 1 Then
                    ButtonsCount = 1
                Else
                    ButtonsCount = 0
                End If
                LowerObjectOffset = 0

            ' Example for two objects: arrows at 0 and 60, object buttons at 20 and 40, edit at
            ' 81, width 81+80=161. Unused buttons are parked at 165, which is 4 px past the edge.
            Case 2
                leftarrowButton.Location = New Point(0, 0)
                objectButton1.Location = New Point(20, 0)
                objectButton2.Location = New Point(40, 0)
                rightarrowButton.Location = New Point(60, 0)
                editButton.Location = New Point(81, 0)
                Me.Size = New Size(161, 24)
                objectButton3.Location = New Point(165, 0)
                objectButton4.Location = New Point(165, 0)
                objectButton5.Location = New Point(165, 0)
                allButton.Location = New Point(165, 0)
                Me.TabStop = True
                objectButton1.TabStop = True
                objectButton2.TabStop = True
                objectButton3.TabStop = False
                objectButton4.TabStop = False
                objectButton5.TabStop = False
                allButton.TabStop = False
                editButton.TabStop = True
                ButtonsCount = 2
                LowerObjectOffset = 0

            ' Same pattern shifted by 20 px: edit at 101, width 181, unused buttons at 185.
            Case 3
                leftarrowButton.Location = New Point(0, 0)
                objectButton1.Location = New Point(20, 0)
                objectButton2.Location = New Point(40, 0)
                objectButton3.Location = New Point(60, 0)
                rightarrowButton.Location = New Point(80, 0)
                editButton.Location = New Point(101, 0)
                Me.Size = New Size(181, 24)
                objectButton4.Location = New Point(185, 0)
                objectButton5.Location = New Point(185, 0)
                allButton.Location = New Point(185, 0)
                Me.TabStop = True
                objectButton1.TabStop = True
                objectButton2.TabStop = True
                objectButton3.TabStop = True
                objectButton4.TabStop = False
                objectButton5.TabStop = False
                allButton.TabStop = False
                editButton.TabStop = True
                ButtonsCount = 3
                LowerObjectOffset = 0

            Case 4
                leftarrowButton.Location = New Point(0, 0)
                objectButton1.Location = New Point(20, 0)
                objectButton2.Location = New Point(40, 0)
                objectButton3.Location = New Point(60, 0)
                objectButton4.Location = New Point(80, 0)
                rightarrowButton.Location = New Point(100, 0)
                editButton.Location = New Point(121, 0)
                Me.Size = New Size(201, 24)
                objectButton5.Location = New Point(205, 0)
                allButton.Location = New Point(205, 0)
                Me.TabStop = True
                objectButton1.TabStop = True
                objectButton2.TabStop = True
                objectButton3.TabStop = True
                objectButton4.TabStop = True
                objectButton5.TabStop = False
                allButton.TabStop = False
                editButton.TabStop = True
                ButtonsCount = 4
                LowerObjectOffset = 0

            ' Five objects fill every object slot: edit at 141, width 221. Only the all button is
            ' parked, at 225.
            Case 5
                leftarrowButton.Location = New Point(0, 0)
                objectButton1.Location = New Point(20, 0)
                objectButton2.Location = New Point(40, 0)
                objectButton3.Location = New Point(60, 0)
                objectButton4.Location = New Point(80, 0)
                objectButton5.Location = New Point(100, 0)
                rightarrowButton.Location = New Point(120, 0)
                editButton.Location = New Point(141, 0)
                Me.Size = New Size(221, 24)
                allButton.Location = New Point(225, 0)
                Me.TabStop = True
                objectButton1.TabStop = True
                objectButton2.TabStop = True
                objectButton3.TabStop = True
                objectButton4.TabStop = True
                objectButton5.TabStop = True
                allButton.TabStop = False
                editButton.TabStop = True
                ButtonsCount = 5
                LowerObjectOffset = 0

            ' More than five objects reuse the five-button layout. LowerObjectOffset records the
            ' surplus; for example, 8 objects gives 8-5=3. CByte raises OverflowException if the
            ' surplus exceeds 255.
            Case Else
                leftarrowButton.Location = New Point(0, 0)
                objectButton1.Location = New Point(20, 0)
                objectButton2.Location = New Point(40, 0)
                objectButton3.Location = New Point(60, 0)
                objectButton4.Location = New Point(80, 0)
                objectButton5.Location = New Point(100, 0)
                rightarrowButton.Location = New Point(120, 0)
                editButton.Location = New Point(141, 0)
                Me.Size = New Size(221, 24)
                allButton.Location = New Point(225, 0)
                Me.TabStop = True
                objectButton1.TabStop = True
                objectButton2.TabStop = True
                objectButton3.TabStop = True
                objectButton4.TabStop = True
                objectButton5.TabStop = True
                allButton.TabStop = False
                editButton.TabStop = True
                ButtonsCount = 5
                LowerObjectOffset = CByte(ObjectsCount - 5)

        End Select
        ' Requests a repaint so the moved buttons and new size are drawn.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The Handles clause follows the WithEvents field, so the handler stays attached to whichever
    ''' instance CustomizeLayout last assigned.
    ''' </summary>
    Public Sub OnEditButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles editButton.Click
        RaiseEvent EditButtonClick(sender, e)
    End Sub

#End Region 'Methods

End Class
