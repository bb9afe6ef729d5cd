Imports System.Threading.Tasks

''' <summary>
''' Runs a form in its own message loop, as Application.Run does for a caller, and drives it with
''' real X key and mouse events (xdotool) sent to the X display that Xvfb serves.
''' </summary>
Module Ui
    ''' <summary>A caller's form with the controls one under another.</summary>
    Function Host(ParamArray controls() As Control) As Form
        Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(10, 10), .Size = New Size(300, 300)}
        Dim y = 0
        For Each c In controls
            c.Top = y
            y += 40
        Next
        f.Controls.AddRange(controls)
        Return f
    End Function

    Sub Xdo(args As String)
        Using p = Diagnostics.Process.Start("xdotool", args)
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Presses keys in xdotool's names, e.g. "ctrl+a Return", and lets the loop handle them.</summary>
    Async Function Press(keys As String) As Task
        Xdo("key --delay 20 " & keys)
        Await Task.Delay(150)
    End Function

    Async Function Type(text As String) As Task
        Xdo("type --delay 20 -- """ & text & """")
        Await Task.Delay(150)
    End Function

    ''' <summary>Left-clicks a point of the control, its centre by default.</summary>
    Async Function Click(c As Control, Optional at As Point? = Nothing) As Task
        Dim p = c.PointToScreen(If(at, New Point(c.Width \ 2, c.Height \ 2)))
        Xdo("mousemove " & p.X & " " & p.Y & " click 1")
        Await Task.Delay(250)
    End Function

    ''' <summary>Waits up to a second for a message box, clicks its button and tells whether one came.</summary>
    Async Function Answer(button As String) As Task(Of Boolean)
        For i = 1 To 10
            Await Task.Delay(100)
            Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
            If box IsNot Nothing Then
                box.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Shows the form with X focus, runs the script inside its message loop, then closes it; what the
    ''' script or the form's event handlers throw is thrown here. A script still running after 30
    ''' seconds ends the loop.
    ''' </summary>
    Sub Run(form As Form, script As Func(Of Task))
        Dim failure As Exception = Nothing
        Dim watchdog As New Timer With {.Interval = 30000}
        AddHandler watchdog.Tick, Sub()
                                      failure = New TimeoutException()
                                      Application.ExitThread()
                                  End Sub
        AddHandler form.Shown, Async Sub()
                                   watchdog.Start()
                                   Xdo("windowfocus --sync " & form.Handle.ToString())
                                   Try
                                       Await script()
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   If Not form.IsDisposed Then form.Close()
                               End Sub
        ' An exception in the library's own event handlers fails the test too.
        Dim handlerFailed As Threading.ThreadExceptionEventHandler = Sub(s, e) failure = e.Exception
        AddHandler Application.ThreadException, handlerFailed
        Application.Run(form)
        RemoveHandler Application.ThreadException, handlerFailed
        watchdog.Dispose()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub
End Module
