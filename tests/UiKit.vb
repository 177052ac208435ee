Imports System.Drawing
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

''' <summary>Runs a window in the real message loop under Xvfb while a script on another thread
''' sends real pointer and key events through the X server's XTEST extension, waits, and grabs
''' what is on screen.</summary>
Friend Module UiKit
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (d As IntPtr) As Integer
    Private Declare Function XSetInputFocus Lib "libX11.so.6" (d As IntPtr, w As IntPtr, revert As Integer, time As IntPtr) As Integer
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (d As IntPtr, sym As IntPtr) As Byte
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (d As IntPtr, screen As Integer, x As Integer, y As Integer, delay As IntPtr) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (d As IntPtr, button As Integer, press As Boolean, delay As IntPtr) As Integer
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (d As IntPtr, code As Integer, press As Boolean, delay As IntPtr) As Integer
    Private ReadOnly Dpy As IntPtr = XOpenDisplay(IntPtr.Zero)
    Public Const KeyReturn = &HFF0D, KeyDown = &HFF54
    Private Failure As Exception
    Private Current As Form

    Sub New()
        AddHandler Application.ThreadException, Sub(s, e) Failure = If(Failure, e.Exception)
    End Sub

    Function Host(ParamArray controls As Control()) As Form
        Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0),
                                .ClientSize = New Size(400, 300), .BackColor = Color.White}
        f.Controls.AddRange(controls)
        Return f
    End Function

    ''' <summary>Shows the form with Application.Run, or through show (a dialog's own call), and runs
    ''' the script beside it; the form is closed when the script ends. Returns what show returned.
    ''' A failed assertion or handler fails the test.</summary>
    Function Run(f As Form, script As Action, Optional show As Func(Of Object) = Nothing) As Object
        Current = f
        Failure = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    XTestFakeMotionEvent(Dpy, -1, 1000, 800, IntPtr.Zero)
                                    XFlush(Dpy)
                                    Thread.Sleep(400)
                                    script()
                                Catch ex As Exception
                                    Failure = If(Failure, ex)
                                End Try
                                Ui(Sub() If f.Visible Then f.Close())
                            End Sub)
        AddHandler f.Shown, Sub() t.Start()
        Dim result As Object = Nothing
        If show IsNot Nothing Then result = show() Else Application.Run(f)
        t.Join(5000)
        If Failure IsNot Nothing Then ExceptionDispatchInfo.Capture(Failure).Throw()
        Return result
    End Function

    ''' <summary>Runs code on the window's thread, waiting for it.</summary>
    Sub Ui(action As Action)
        If Current.IsHandleCreated AndAlso Not Current.IsDisposed Then Current.Invoke(action)
        Thread.Sleep(150)
    End Sub

    Function Ui(Of T)(fn As Func(Of T)) As T
        Return CType(Current.Invoke(fn), T)
    End Function

    Function Grab(c As Control) As Bitmap
        Thread.Sleep(250)
        Dim r = Ui(Function() c.RectangleToScreen(c.ClientRectangle))
        Dim b As New Bitmap(r.Width, r.Height)
        Using g = Graphics.FromImage(b)
            g.CopyFromScreen(r.Location, Point.Empty, r.Size)
        End Using
        Return b
    End Function

    ''' <summary>How many pixels are near the colour (within 40 summed over R, G and B).</summary>
    Function Count(b As Bitmap, col As Color) As Integer
        Dim n = 0
        For y = 0 To b.Height - 1
            For x = 0 To b.Width - 1
                Dim p = b.GetPixel(x, y)
                If Math.Abs(CInt(p.R) - col.R) + Math.Abs(CInt(p.G) - col.G) + Math.Abs(CInt(p.B) - col.B) < 40 Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>Counts the pixels near the colour, grabbing again until there are more than five or
    ''' five seconds have passed, so a check waits for the control's repaint.</summary>
    Function Painted(c As Control, col As Color) As Integer
        Dim n = 0, watch = Stopwatch.StartNew()
        Do
            n = Count(Grab(c), col)
        Loop Until n > 5 OrElse watch.ElapsedMilliseconds > 5000
        Return n
    End Function

    Sub MoveTo(c As Control, Optional x As Integer = -1, Optional y As Integer = -1)
        Dim p = Ui(Function() c.PointToScreen(New Point(If(x < 0, c.Width \ 2, x), If(y < 0, c.Height \ 2, y))))
        XTestFakeMotionEvent(Dpy, -1, p.X, p.Y, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(250)
    End Sub

    Sub Click(c As Control, Optional x As Integer = -1, Optional y As Integer = -1)
        MoveTo(c, x, y)
        XTestFakeButtonEvent(Dpy, 1, True, IntPtr.Zero)
        XTestFakeButtonEvent(Dpy, 1, False, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(500)
    End Sub

    ''' <summary>Presses and releases one key, given by its X keysym, in the current window.</summary>
    Sub Press(keysym As Integer, Optional wait As Integer = 500)
        Dim code = XKeysymToKeycode(Dpy, New IntPtr(keysym))
        XSetInputFocus(Dpy, Ui(Function() Current.Handle), 1, IntPtr.Zero)
        XTestFakeKeyEvent(Dpy, code, True, IntPtr.Zero)
        XTestFakeKeyEvent(Dpy, code, False, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(wait)
    End Sub

    ''' <summary>Presses the left button at one point of the control and releases it at another.</summary>
    Sub Drag(c As Control, fromPoint As Point, toPoint As Point)
        MoveTo(c, fromPoint.X, fromPoint.Y)
        XTestFakeButtonEvent(Dpy, 1, True, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(200)
        Dim p = Ui(Function() c.PointToScreen(fromPoint)) + New Size(toPoint.X - fromPoint.X, toPoint.Y - fromPoint.Y)
        XTestFakeMotionEvent(Dpy, -1, p.X, p.Y, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(250)
        XTestFakeButtonEvent(Dpy, 1, False, IntPtr.Zero)
        XFlush(Dpy)
        Thread.Sleep(300)
    End Sub
End Module
