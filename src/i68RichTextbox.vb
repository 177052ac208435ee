' Rich text box meant to let its parent show through. The background fill is skipped except under
' Mono, and CreateParams loads msftedit.dll so the native window uses the RICHEDIT50W class,
' adding extended-style bit 32 only when BackColor is Color.Transparent.
Imports System.Runtime.InteropServices

Public Class i68RichTextBox
    Inherits RichTextBox

    Public Sub New()
        MyBase.New()
        ' Needed so the BackColor setter accepts Color.Transparent instead of throwing.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    ''' <summary>
    ''' Fills no background, so the parent shows through. Mono has no transparent native edit
    ''' control, so there the base paints the parent in.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then MyBase.OnPaintBackground(e)
    End Sub

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
            ' Repaints at design time so the designer shows the new colour at once.
            If Me.DesignMode Then
                Me.Refresh()
            End If
        End Set
    End Property

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function LoadLibrary(ByVal lpFileName As String) As IntPtr
    End Function

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            If Me.BackColor = Color.Transparent Then
                ' LoadLibrary returns zero on failure, and then the default class name and styles
                ' are kept.
                If New IntPtr <> LoadLibrary("msftedit.dll") Then
                    cp.ExStyle = cp.ExStyle Or 32
                    cp.ClassName = "RICHEDIT50W"
                End If
            Else
                If New IntPtr <> LoadLibrary("msftedit.dll") Then
                    cp.ExStyle = cp.ExStyle
                    cp.ClassName = "RICHEDIT50W"
                End If
            End If
            Return cp
        End Get
    End Property
End Class
