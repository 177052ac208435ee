' A button that holds one of three options and shows that option's text, back, border and fore
' colours. Each option keeps its own values in fields. ActiveOption selects which set is copied
' into the inherited Text, BackColor, BorderColor and ForeColor, along with the hover and stored
' colours beside them. A click or an Enter press steps the option, and the ActiveOptionChanged
' event this raises is handled here to reapply the whole set. The per-option setters update the
' live look directly when their option is the active one. With IsThirdOptionEnabled off, the
' control acts as a two-state toggle.
#Region "Imports"

Imports System.ComponentModel

#End Region

<ToolboxBitmap(GetType(Button))>
<DefaultEvent("Click")>
Public Class i68TrioButton
    Inherits i68Button

#Region "Enums"

    Public Enum Options
        First
        Second
        Third
    End Enum

#End Region

#Region "Fields"

    ''' <summary>
    ''' This defaults to First, the enum's zero value, before any setter runs, and CustomizeLayout
    ''' depends on that.
    ''' </summary>
    Private _ActiveOption As Options
    Private _BackColorFirstOption As Color
    Private _BackColorSecondOption As Color
    Private _BackColorThirdOption As Color
    Private _BorderColorFirstOption As Color
    Private _BorderColorSecondOption As Color
    Private _BorderColorThirdOption As Color
    ''' <summary>
    ''' Per-option values. After each option change or setter call, only the set matching
    ''' ActiveOption is reflected in the inherited properties.
    ''' </summary>
    Private _ForeColorFirstOption As Color
    Private _ForeColorSecondOption As Color
    Private _ForeColorThirdOption As Color
    Private _TextFirstOption As String
    Private _TextSecondOption As String
    Private _TextThirdOption As String

#End Region

#Region "Events"

    Public Event ActiveOptionChanged(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Because ActiveOption is already First, each FirstOption setter below pushes its value
    ''' straight into the live colours or Text, while Second and Third values are only stored. The
    ''' final assignment of First matches the field, so it raises no event. The initial look
    ''' therefore comes from those setters, not from OnActiveOptionChanged.
    ''' </summary>
    Private Sub CustomizeLayout()
        Size = New Size(180, 30)
        ForeColorFirstOption = Color.FromArgb(235, 190, 195, 200)
        ForeColorSecondOption = Color.FromArgb(235, 190, 195, 200)
        ForeColorThirdOption = Color.FromArgb(235, 195, 190, 195)
        ' Recomputes the same 0.05-lightened hover colour that the ForeColorFirstOption setter has
        ' already set.
        HoverForeColor = ControlPaint.Light(ForeColorFirstOption, 0.05)
        StoredForecolor = ForeColor
        BackColorFirstOption = Color.FromArgb(180, 45, 95, 155)
        BackColorSecondOption = Color.FromArgb(180, 95, 45, 155)
        BackColorThirdOption = Color.FromArgb(180, 155, 45, 95)
        HoverBackColor = ControlPaint.Light(BackColorFirstOption, 0.05)
        ' BackColor was just set by the BackColorFirstOption setter, so the stored and live back
        ' colours agree from the start.
        StoredBackcolor = BackColor
        BorderStyle = BorderStyles.Solid
        BorderSize = 1
        BorderColorFirstOption = Color.FromArgb(200, 45, 95, 155)
        BorderColorSecondOption = Color.FromArgb(200, 95, 45, 155)
        BorderColorThirdOption = Color.FromArgb(200, 155, 45, 95)
        SolidColor = Color.FromArgb(200, 45, 95, 155)
        Font = New Font("Segoe UI", 8)
        TextFirstOption = "First Option"
        TextSecondOption = "Second Option"
        TextThirdOption = "Third Option"
        TextAlignment = ContentAlignment.MiddleCenter
        IsFocusActive = True
        IsMouseActive = True
        ActiveOption = Options.First
        If DesignMode Then Invalidate()
    End Sub

    Public Sub New()
        CustomizeLayout()
    End Sub

#End Region

#Region "Event Function"

    ''' <summary>
    ''' Copies the active option's values into the inherited look. Hover colours are the option
    ''' colours lightened by 0.05 through ControlPaint.Light. When IsMouseOn is true, the hover
    ''' colours are applied at once, so a click that changes the option keeps the hover look instead
    ''' of showing the plain colour until the pointer moves.
    ''' </summary>
    Protected Friend Sub OnActiveOptionChanged() Handles Me.ActiveOptionChanged
        Select Case ActiveOption
            Case Options.First
                Text = TextFirstOption
                BorderColor = BorderColorFirstOption
                StoredBackcolor = BackColorFirstOption
                HoverBackColor = ControlPaint.Light(BackColorFirstOption, 0.05)

                If IsMouseOn Then
                    BackColor = HoverBackColor
                Else
                    BackColor = BackColorFirstOption
                End If

                StoredForecolor = ForeColorFirstOption
                HoverForeColor = ControlPaint.Light(ForeColorFirstOption, 0.05)

                If IsMouseOn Then
                    ForeColor = HoverForeColor
                Else
                    ForeColor = ForeColorFirstOption
                End If

            Case Options.Second
                Text = TextSecondOption
                BorderColor = BorderColorSecondOption
                BackColor = BackColorSecondOption

                StoredBackcolor = BackColorSecondOption
                HoverBackColor = ControlPaint.Light(BackColorSecondOption, 0.05)

                If IsMouseOn Then
                    BackColor = HoverBackColor
                Else
                    BackColor = BackColorSecondOption
                End If

                StoredForecolor = ForeColorSecondOption
                HoverForeColor = ControlPaint.Light(ForeColorSecondOption, 0.05)

                If IsMouseOn Then
                    ForeColor = HoverForeColor
                Else
                    ForeColor = ForeColorSecondOption
                End If

            Case Options.Third
                Text = TextThirdOption
                BorderColor = BorderColorThirdOption
                BackColor = BackColorThirdOption

                StoredBackcolor = BackColorThirdOption
                HoverBackColor = ControlPaint.Light(BackColorThirdOption, 0.05)

                If IsMouseOn Then
                    BackColor = HoverBackColor
                Else
                    BackColor = BackColorThirdOption
                End If

                StoredForecolor = ForeColorThirdOption
                HoverForeColor = ControlPaint.Light(ForeColorThirdOption, 0.05)

                If IsMouseOn Then
                    ForeColor = HoverForeColor
                Else
                    ForeColor = ForeColorThirdOption
                End If

        End Select
        ' One repaint after every property for the new option is assigned, so the control paints
        ' with the complete set.
        Invalidate()
    End Sub

#End Region

#Region "Mouse Event Functions"

    ''' <summary>
    ''' Base handling runs before ActiveOption changes. With three options the order is First,
    ''' Second, Third, then back to First. With two options, any non-First state goes to First and
    ''' First goes to Second. So Third, left active after IsThirdOptionEnabled was turned off,
    ''' returns to First on the next click.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If IsThirdOptionEnabled = True Then
            Select Case ActiveOption
                Case Options.First : ActiveOption = Options.Second
                Case Options.Second : ActiveOption = Options.Third
                Case Options.Third : ActiveOption = Options.First
            End Select
        Else
            If ActiveOption <> Options.First Then
                ActiveOption = Options.First
            Else
                ActiveOption = Options.Second
            End If
        End If
    End Sub

#End Region

#Region "KeyEvent"

    ''' <summary>
    ''' Only Enter is handled here, and it steps the option exactly as a click does; other keys
    ''' cause no option change.
    ''' </summary>
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As PreviewKeyDownEventArgs)
        If e.KeyCode = Keys.Enter Then

            If IsThirdOptionEnabled = True Then
                Select Case ActiveOption
                    Case Options.First : ActiveOption = Options.Second
                    Case Options.Second : ActiveOption = Options.Third
                    Case Options.Third : ActiveOption = Options.First
                End Select
            Else
                If ActiveOption <> Options.First Then
                    ActiveOption = Options.First
                Else
                    ActiveOption = Options.Second
                End If
            End If
        End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The equality check means assigning the current option raises no event, so
    ''' OnActiveOptionChanged does not reapply an unchanged option. Edits to an inactive option need
    ''' no refresh, since its fields are read when it becomes active.
    ''' </summary>
    Public Property ActiveOption As Options
        Get
            Return _ActiveOption
        End Get
        Set(value As Options)
            If _ActiveOption <> value Then
                _ActiveOption = value
                RaiseEvent ActiveOptionChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each back colour setter follows one rule: the new value is always stored, but BackColor,
    ''' StoredBackcolor and HoverBackColor change only when this option is active. Otherwise the
    ''' value waits until OnActiveOptionChanged copies it in. Invalidate runs either way once the
    ''' value differs.
    ''' </summary>
    Public Property BackColorFirstOption As Color
        Get
            Return _BackColorFirstOption
        End Get
        Set(ByVal value As Color)
            If _BackColorFirstOption <> value Then
                _BackColorFirstOption = value
                If ActiveOption = Options.First Then
                    BackColor = value
                    StoredBackcolor = value
                    HoverBackColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property BackColorSecondOption As Color
        Get
            Return _BackColorSecondOption
        End Get
        Set(ByVal value As Color)
            If _BackColorSecondOption <> value Then
                _BackColorSecondOption = value
                If ActiveOption = Options.Second Then
                    BackColor = value
                    StoredBackcolor = value
                    HoverBackColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property BackColorThirdOption As Color
        Get
            Return _BackColorThirdOption
        End Get
        Set(ByVal value As Color)
            If _BackColorThirdOption <> value Then
                _BackColorThirdOption = value
                If ActiveOption = Options.Third Then
                    BackColor = value
                    StoredBackcolor = value
                    HoverBackColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Border colours feed only BorderColor, with no separate hover border colour, and only while
    ''' this option is active.
    ''' </summary>
    Public Property BorderColorFirstOption As Color
        Get
            Return _BorderColorFirstOption
        End Get
        Set(ByVal value As Color)
            If _BorderColorFirstOption <> value Then
                _BorderColorFirstOption = value
                If ActiveOption = Options.First Then
                    BorderColor = value
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property BorderColorSecondOption As Color
        Get
            Return _BorderColorSecondOption
        End Get
        Set(ByVal value As Color)
            If _BorderColorSecondOption <> value Then
                _BorderColorSecondOption = value
                If ActiveOption = Options.Second Then
                    BorderColor = value
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property BorderColorThirdOption As Color
        Get
            Return _BorderColorThirdOption
        End Get
        Set(ByVal value As Color)
            If _BorderColorThirdOption <> value Then
                _BorderColorThirdOption = value
                If ActiveOption = Options.Third Then
                    BorderColor = value
                End If
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the back colour setters for ForeColor, StoredForecolor and HoverForeColor.
    ''' </summary>
    Public Property ForeColorFirstOption As Color
        Get
            Return _ForeColorFirstOption
        End Get
        Set(ByVal value As Color)
            If _ForeColorFirstOption <> value Then
                _ForeColorFirstOption = value
                If ActiveOption = Options.First Then
                    ForeColor = value
                    StoredForecolor = value
                    ' A 0.05 factor lightens the colour only slightly, giving a subtle hover
                    ' change.
                    HoverForeColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property ForeColorSecondOption As Color
        Get
            Return _ForeColorSecondOption
        End Get
        Set(ByVal value As Color)
            If _ForeColorSecondOption <> value Then
                _ForeColorSecondOption = value
                If ActiveOption = Options.Second Then
                    ForeColor = value
                    StoredForecolor = value
                    HoverForeColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    Public Property ForeColorThirdOption As Color
        Get
            Return _ForeColorThirdOption
        End Get
        Set(ByVal value As Color)
            If _ForeColorThirdOption <> value Then
                _ForeColorThirdOption = value
                If ActiveOption = Options.Third Then
                    ForeColor = value
                    StoredForecolor = value
                    HoverForeColor = ControlPaint.Light(value, 0.05)
                End If
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the colour setters, a text change on an inactive option skips Invalidate, because
    ''' nothing visible changes.
    ''' </summary>
    Public Property TextFirstOption() As String
        Get
            Return _TextFirstOption
        End Get
        Set(ByVal value As String)
            ' Visual Basic string comparison treats Nothing as an empty string, so the first
            ' assignment of a non-empty text is seen as a change.
            If _TextFirstOption <> value Then
                _TextFirstOption = value
                If ActiveOption = Options.First Then
                    Text = value
                    Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property TextSecondOption() As String
        Get
            Return _TextSecondOption
        End Get
        Set(ByVal value As String)
            If _TextSecondOption <> value Then
                _TextSecondOption = value
                If ActiveOption = Options.Second Then
                    Text = value
                    Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property TextThirdOption() As String
        Get
            Return _TextThirdOption
        End Get
        Set(ByVal value As String)
            If _TextThirdOption <> value Then
                _TextThirdOption = value
                If ActiveOption = Options.Third Then
                    Text = value
                    Invalidate()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This auto-property defaults to False, which limits click and Enter stepping to First and
    ''' Second.
    ''' </summary>
    Public Property IsThirdOptionEnabled As Boolean

    ''' <summary>
    ''' Text, BackColor and ForeColor are hidden from the designer because OnActiveOptionChanged and
    ''' the per-option setters overwrite them. Set the per-option properties instead.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property Text As String

    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property BackColor As Color

    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property ForeColor As Color

#End Region

End Class
