Imports System.Threading.Tasks

Public Class FormTests
    ''' <summary>A caller's form: EditedFlag and EditedMessage are for derived forms.</summary>
    Class EditForm
        Inherits BaseForm
        ''' <summary>
        ''' Sets EditedFlag and EditedMessage from outside the form, so the tests can control
        ''' whether closing asks first.
        ''' </summary>
        Sub Edit(flag As Boolean, message As String)
            EditedFlag = flag
            EditedMessage = message
        End Sub
    End Class

    Private Shared Function Owner() As Form
        ' The owner has fixed bounds and a distinct icon, so the tests can check that a child
        ' takes the owner's icon and can predict where the owner is moved.
        Return New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(300, 200, 600, 400), .Icon = SystemIcons.Warning}
    End Function

    <Fact>
    Public Sub Job01_EnterMovesFocusToTheNextControl()
        ' Each form type runs the same test on its own fresh instance.
        For Each f As Form In {New BaseForm, New StandardForm}
            ' A multi-line box that accepts Return would take the Enter as a new line.
            Dim first As New TextBox With {.Multiline = True, .AcceptsReturn = True, .Height = 30}
            Dim second As New TextBox With {.Top = 40}
            f.Controls.AddRange({first, second})
            Run(f, Async Function()
                       first.Focus()
                       ' After "x" is typed, Return moves focus on instead of adding a new line,
                       ' even though the box accepts Return.
                       Await Press("x Return")
                       Assert.True(second.Focused, f.GetType().Name)
                       Assert.Equal("x", first.Text)
                   End Function)
        Next
    End Sub

    <Fact>
    Public Sub Job02_CtrlASelectsAllTextInATextBox()
        For Each f As Form In {New BaseForm, New StandardForm}
            ' Without its own shortcuts the box selects all only through the form.
            Dim box As New TextBox With {.Text = "hello", .ShortcutsEnabled = False}
            f.Controls.Add(box)
            Run(f, Async Function()
                       box.Focus()
                       box.Select(0, 0)
                       Await Press("ctrl+a")
                       ' With the box's own shortcuts off, all five characters are still selected.
                       Assert.Equal(5, box.SelectionLength)
                   End Function)
        Next
    End Sub

    <Fact>
    Public Sub Job03_BaseFormHideOwnerHidesAndRestoresTheOwner()
        Dim main = Owner()
        Run(main, Async Function()
                      Dim child As New BaseForm With {.HideOwner = True, .OwnerPosition = BaseForm.OwnerPositions.LeftTop, .StartPosition = FormStartPosition.Manual, .Location = New Point(50, 60)}
                      child.Show(main)
                      Await Task.Delay(200)
                      Assert.Same(main.Icon, child.Icon)
                      ' While the child is shown, the owner is hidden.
                      Assert.False(main.Visible)
                      child.Close()
                      Assert.True(main.Visible)
                      ' With OwnerPositions.LeftTop, the owner reappears at the child's top-left
                      ' corner.
                      Assert.Equal(New Point(50, 60), main.Location)
                  End Function)
    End Sub

    <Fact>
    Public Sub BaseFormCenterPlacesTheOwnerOnTheFormClampedToZero()
        Dim main = Owner()
        Run(main, Async Function()
                      For Each place In {New Point(500, 400), New Point(100, 100)}
                          Dim child As New BaseForm With {.HideOwner = True, .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(place, New Size(200, 150))}
                          child.Show(main)
                          Await Task.Delay(200)
                          ' The owner is centred on the child, with each coordinate floored at
                          ' zero. For the child at (500, 400): x is 500 + (200 − 600) / 2 = 300,
                          ' and y is 400 + (150 − 400) / 2 = 275.
                          Dim expected As New Point(Math.Max(0, CInt(child.Left + (child.Width - main.Width) / 2)), Math.Max(0, CInt(child.Top + (child.Height - main.Height) / 2)))
                          child.Close()
                          Assert.Equal(expected, main.Location)
                      Next
                      ' For the child at (100, 100), both coordinates come out negative, -100 and
                      ' -25, so the owner ends at (0, 0).
                      Assert.Equal(Point.Empty, main.Location)
                  End Function)
    End Sub

    <Fact>
    Public Sub Job04_EditedFlagAsksBeforeClosing()
        Dim f As New EditForm
        Run(f, Async Function()
                   f.Edit(True, "閉じますか？")
                   ' The dialog is answered with No, and awaiting asked gives True because a
                   ' prompt appeared.
                   Dim asked = Answer("No")
                   f.Close()
                   Assert.True(Await asked)
                   ' Answering No cancels the close, so the form stays visible.
                   Assert.True(f.Visible)
                   asked = Answer("Yes")
                   f.Close()
                   Assert.True(Await asked)
                   ' Answering Yes lets the close go ahead, and the form is disposed.
                   Assert.True(f.IsDisposed)
               End Function)
    End Sub

    <Fact>
    Public Sub EditedFormClosesWithoutAskingWhenNotFlaggedOrNoMessage()
        Dim main As New Form
        Run(main, Async Function()
                      For Each message In {"閉じますか？", ""}
                          Dim f As New EditForm
                          f.Show()
                          ' The first pass sets the message without the flag, and the second sets
                          ' the flag with an empty message; neither asks, and both forms close.
                          f.Edit(message = "", message)
                          Dim asked = Answer("No")
                          f.Close()
                          Assert.False(Await asked)
                          Assert.True(f.IsDisposed)
                      Next
                  End Function)
    End Sub

    <Fact>
    Public Sub Job05_ShortCutControlActsOnRegisteredKeys()
        Dim f As New StandardForm
        Dim combo As New ComboBox With {.DataSource = {"a", "b"}}
        Dim button As New Button With {.Top = 30}
        Dim grid As New DataGridView With {.Top = 60, .Height = 50}
        Dim box As New TextBox With {.Top = 120}
        Dim clicks = 0, formKeys As New List(Of Keys)
        AddHandler button.Click, Sub() clicks += 1
        AddHandler f.KeyDown, Sub(s, e) formKeys.Add(e.KeyData)
        f.Controls.AddRange({box, combo, button, grid})
        ' Registered keys act on their controls: Ctrl+F3 clicks the button, F5 focuses the grid,
        ' and F2 drops down the combo box.
        f.ShortCutControl.Add(Keys.Control Or Keys.F3, button)
        f.ShortCutControl.Add(Keys.F5, grid)
        f.ShortCutControl.Add(Keys.F2, combo)
        Run(f, Async Function()
                   box.Focus()
                   Await Press("F3 x")
                   ' Plain F3 is not the registered Ctrl+F3, so it clicks nothing, and the "x"
                   ' typed after it reaches the box.
                   Assert.Equal(0, clicks)
                   Assert.Equal("x", box.Text)
                   Await Press("ctrl+F3")
                   Assert.Equal(1, clicks)
                   Await Press("F5")
                   Assert.True(grid.Focused)
                   Await Press("F2")
                   Assert.True(combo.DroppedDown)
                   Assert.Contains(Keys.F3, formKeys)
                   ' The unregistered F3 reaches the form's KeyDown, but the registered F5 does
                   ' not.
                   Assert.DoesNotContain(Keys.F5, formKeys)
               End Function)
    End Sub

    <Fact>
    Public Sub Job06_StandardFormHideOwnerMakesTheOwnerTransparent()
        Dim main = Owner()
        Run(main, Async Function()
                      Dim dialog As New StandardForm With {.HideOwner = True, .StartPosition = FormStartPosition.Manual, .Location = New Point(100, 300)}
                      Assert.Equal("StandardForm", dialog.Name)
                      ' A new StandardForm is named after its type, has a 284 by 262 client area,
                      ' and is hidden from the taskbar.
                      Assert.Equal(New Size(284, 262), dialog.ClientSize)
                      Assert.False(dialog.ShowInTaskbar)
                      dialog.Show(main)
                      Await Task.Delay(200)
                      Assert.Same(main.Icon, dialog.Icon)
                      ' StandardForm hides its owner by making it fully transparent instead of
                      ' invisible, and sets the opacity back to 1 on close.
                      Assert.Equal(0.0, main.Opacity)
                      ' The owner is centred vertically on the dialog. For x, the dialog's outer
                      ' width stays well under 400, so 100 + (width − 600) / 2 is negative and is
                      ' clamped to 0.
                      Dim expected As New Point(0, CInt(dialog.Top + (dialog.Height - main.Height) / 2))
                      dialog.Close()
                      Assert.Equal(1.0, main.Opacity)
                      Assert.Equal(expected, main.Location)
                  End Function)
    End Sub
End Class
