' A button whose only caption is an arrow glyph chosen by ArrowDirection. Setting a new direction
' raises ArrowDirectionChanged, which the class handles itself to rewrite Text and repaint, so the
' caption follows the direction without callers touching Text. The constructor applies a fixed
' translucent green look and then forces one SetLayout pass.
#Region "Imports"

Imports System.ComponentModel
Imports System.Windows.Forms

#End Region

<DefaultEvent("Click")>
<ToolboxBitmap(GetType(Button))>
Public Class i68ArrowButton
    Inherits i68Button

#Region "Enums"

    Enum ArrowDirections
        Left
        Up
        Right
        Down
    End Enum

#End Region

#Region "Fields"

    Private _ArrowDirection As ArrowDirections

    Private _BackColorFirstOption As Color
    Private _BackColorSecondOption As Color

    Private _BorderColorFirstOption As Color
    Private _BorderColorSecondOption As Color

    Private _TextFirstOption As String
    Private _TextSecondOption As String

#End Region

#Region "Events"

    Public Event ArrowDirectionChanged(sender As Object, e As EventArgs)

#End Region

#Region "Methods"

    ''' <summary>
    ''' ArrowDirection starts at Left, the enum's zero value, so assigning Left here matches the
    ''' field and raises no event. The explicit SetLayout call afterwards is what puts the first
    ''' glyph into Text.
    ''' </summary>
    Private Sub CustomizeLayout()
        Size = New Size(180, 30)
        ForeColor = Color.FromArgb(230, 180, 181, 191)
        HoverForeColor = Color.FromArgb(255, 180, 181, 191)
        StoredForecolor = ForeColor
        BackColor = Color.FromArgb(110, 0, 60, 10)
        HoverBackColor = ControlPaint.Light(BackColor, 0.02)
        StoredBackcolor = BackColor
        BorderStyle = BorderStyles.Solid
        BorderSize = 1
        BorderColor = Color.FromArgb(200, 0, 60, 10)
        SolidColor = Color.FromArgb(200, 0, 60, 10)
        Font = New Font("Segoe UI", 14)
        TextAlignment = ContentAlignment.MiddleCenter
        IsFocusActive = True
        IsMouseActive = True
        ArrowDirection = ArrowDirections.Left
        SetLayout()
    End Sub

    ''' <summary>
    ''' Maps each direction to its glyph and repaints. It is public, so callers can reapply the
    ''' glyph on demand.
    ''' </summary>
    Public Sub SetLayout()
        Select Case ArrowDirection
            Case ArrowDirections.Down
                Text = "▼"
            Case ArrowDirections.Left
                Text = "◄"
            Case ArrowDirections.Up
                Text = "▲"
            Case ArrowDirections.Right
                Text = "►"
        End Select
        Invalidate()
    End Sub

    Public Sub New()
        CustomizeLayout()
    End Sub

#End Region

#Region "Events Functions"

    Protected Friend Sub OnArrowDirectionChanged() Handles Me.ArrowDirectionChanged
        SetLayout()
    End Sub

#End Region

#Region "Properties"

    Public Property ArrowDirection As ArrowDirections
        Get
            Return _ArrowDirection
        End Get
        Set(ByVal value As ArrowDirections)
            ' Equal values are ignored, so assigning the current direction neither raises the
            ' event nor repaints.
            If _ArrowDirection <> value Then
                _ArrowDirection = value
                RaiseEvent ArrowDirectionChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text is hidden from the designer and editor because SetLayout overwrites it on every
    ''' direction change.
    ''' </summary>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Property Text As String

#End Region

End Class
