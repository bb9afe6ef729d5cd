Imports System.Threading.Tasks

Public Class DateTests
    ''' <summary>The popup calendar that the control opened; Nothing while none is open.</summary>
    Private Shared Function Popup() As MonthCalendar
        ' Searches the direct child controls of every open form and returns the first
        ' MonthCalendar found. This works because the calendar sits on a form of its own, which
        ' the tests below reach through FindForm.
        Return Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.OfType(Of MonthCalendar)).FirstOrDefault()
    End Function

    ''' <summary>Clicks the day cell of the date in a month calendar.</summary>
    Private Shared Async Function ClickDay(calendar As MonthCalendar, day As Date) As Task
        ' Scans the calendar on a 3-pixel grid and asks HitTest about each point until one falls
        ' inside the date cell for the wanted day.
        For y = 0 To calendar.Height - 1 Step 3
            For x = 0 To calendar.Width - 1 Step 3
                Dim hit = calendar.HitTest(x, y)
                If hit.HitArea = MonthCalendar.HitArea.Date AndAlso hit.Time.Date = day Then
                    ' The first hit lies near the cell's top-left edge, so the click is moved 4
                    ' pixels right and down to land inside the cell.
                    Await Click(calendar, New Point(x + 4, y + 4))
                    Return
                End If
            Next
        Next
        ' Reached only when no scanned point hits the day, for example when that day is not in the
        ' displayed months.
        Throw New ArgumentException("no cell for " & day)
    End Function

    <Fact>
    Public Sub Job07_CalendarButtonOpensAPopupThatWritesThePickedDay()
        ' "abc" is not a date, so the next assertions show that the button opens the calendar on
        ' today and writes today into the box.
        Dim box As New CalendarTextBox With {.Text = "abc"}
        Dim events As New List(Of String)
        ' Both handlers append to one list, so the assertion below checks the order of the events
        ' as well as their values.
        AddHandler box.DateChanged, Sub(s, e) events.Add("changed " & e.Value.ToString("d"))
        AddHandler box.DateSelected, Sub(s, e) events.Add("selected " & e.Value.ToString("d"))
        Run(Host(New TextBox, box), Async Function()
                                        Await Click(box.Controls.OfType(Of Button).Single())
                                        Assert.Equal(Today.ToString("yyyy年MM月dd日"), box.Text)
                                        Dim calendar = Popup()
                                        ' The popup's form must sit directly below the box, at the
                                        ' screen point of the box's bottom-left corner.
                                        Assert.Equal(box.PointToScreen(New Point(0, box.Height)), calendar.FindForm().Location)
                                        Dim day = Today.AddDays(1)
                                        Await ClickDay(calendar, day)
                                        Assert.Equal(day.ToString("yyyy年MM月dd日"), box.Text)
                                        ' The list holds exactly these two entries, so writing
                                        ' today's date when the popup opened raised neither event.
                                        Assert.Equal({"changed " & day.ToString("d"), "selected " & day.ToString("d")}, events)
                                        ' Here the popup closes after a pick; the next test sets
                                        ' SelectAndClose to False and the popup stays open.
                                        Assert.Null(Popup())
                                    End Function)
    End Sub

    <Fact>
    Public Sub CalendarPopupOpensAboveWithoutRoomAndStaysWithoutSelectAndClose()
        Dim box As New CalendarTextBox With {.Value = #3/15/2024#, .SelectAndClose = False}
        Dim f = Host(box)
        ' Puts the host form 60 pixels above the bottom of the primary screen's working area,
        ' leaving no room for the popup below the box.
        f.Top = Screen.PrimaryScreen.WorkingArea.Bottom - 60
        Run(f, Async Function()
                   box.ShowCalendar()
                   ' The delay gives the popup time to appear before Popup searches the open
                   ' forms.
                   Await Task.Delay(200)
                   Dim calendar = Popup()
                   ' With no room below, the popup's bottom edge lines up with the top edge of the
                   ' box on screen.
                   Assert.Equal(box.PointToScreen(Point.Empty).Y, calendar.FindForm().Bottom)
                   Await ClickDay(calendar, #3/20/2024#)
                   Assert.Equal("2024年03月20日", box.Text)
                   ' Because SelectAndClose is False, the popup is still open after the pick, so
                   ' the test closes its form itself.
                   Assert.NotNull(Popup())
                   calendar.FindForm().Close()
               End Function)
    End Sub

    <Fact>
    Public Sub Job08_CalendarTextBoxFormatsValueAndText()
        ' The first assertion shows the default text: a four-digit year with a two-digit month and
        ' day, separated by 年, 月 and 日.
        Dim box As New CalendarTextBox With {.Value = #3/15/2020#}
        Run(Host(box, New TextBox), Async Function()
                                        Assert.Equal("2020年03月15日", box.Text)
                                        Assert.Equal(#3/15/2020#, box.Value.Value)
                                        ' The text is rewritten when CultureType changes, and
                                        ' under the Japanese type "gg" yields the era name.
                                        box.DateFormat = "ggy年M月d日"
                                        box.CultureType = CalendarTextBox.CultureTypes.Japanese
                                        Assert.Equal("令和2年3月15日", box.Text)
                                        box.Text = ""
                                        box.Focus()
                                        ' Typed text with slashes is parsed when the box is left
                                        ' and then rewritten in the current format.
                                        Await Type("2021/4/1")
                                        Await Press("Tab")
                                        Assert.Equal("令和3年4月1日", box.Text)
                                        Assert.Equal(#4/1/2021#, box.Value.Value)
                                        box.Text = ""
                                        box.Focus()
                                        Await Type("abc")
                                        Await Press("Tab")
                                        ' Text that does not parse is left as typed, while IsDate
                                        ' turns False and Value becomes Nothing.
                                        Assert.Equal("abc", box.Text)
                                        Assert.False(box.IsDate)
                                        Assert.Null(box.Value)
                                        ' An era year without the era's name reads back in the era's calendar.
                                        box.DateFormat = "y年M月d日"
                                        box.Value = #4/1/2021#
                                        box.Focus()
                                        Await Press("Tab")
                                        ' The year 3 is read back as the third year of the era,
                                        ' not as year 3 of the Gregorian calendar.
                                        Assert.Equal(("3年4月1日", #4/1/2021#), (box.Text, box.Value.Value))
                                    End Function)
    End Sub

    <Fact>
    Public Sub CalendarCultureTypeSwitchReformatsTheText()
        Dim box As New CalendarTextBox With {.DateFormat = "ggy年M月d日", .Value = #5/1/2019#}
        box.CultureType = CalendarTextBox.CultureTypes.Japanese
        ' The first day of an era shows as its year 1, and the day before shows as year 31 of the
        ' previous era.
        Assert.Equal("令和1年5月1日", box.Text)
        box.Value = #4/30/2019#
        Assert.Equal("平成31年4月30日", box.Text)
        box.CultureType = CalendarTextBox.CultureTypes.English
        ' The expected text comes from Date.ToString under the thread's current culture, so the
        ' English type formats without Japanese eras.
        Assert.Equal(#4/30/2019#.ToString("ggy年M月d日"), box.Text)
    End Sub

    <Fact>
    Public Sub Job09_DateTimeButtonOpensThePickerAndWritesTheChosenDate()
        Dim box As New DateTimeTextBox With {.Text = "2024/3/15"}
        ' The DateTimePicker is a child control of the box; counting its DropDown events shows how
        ' often the button opened it.
        Dim picker = box.Controls.OfType(Of DateTimePicker).Single()
        Dim dropped = 0
        AddHandler picker.DropDown, Sub() dropped += 1
        Dim other As New TextBox
        Run(Host(other, box), Async Function()
                                  Await Click(box.Controls.OfType(Of Button).Single())
                                  ' A single click opens the drop-down exactly once, and the
                                  ' picker starts at the date parsed from the box's text.
                                  Assert.Equal(1, dropped)
                                  Assert.Equal(#3/15/2024#, picker.Value)
                                  ' The Right arrow moves the open calendar one day on, and
                                  ' clicking the other box commits that day, giving the 16th.
                                  Await Press("Right")
                                  Await Click(other)
                                  Assert.Equal("2024年03月16日", box.Text)
                              End Function)
    End Sub

    <Fact>
    Public Sub DateTimePickerOpensOnNowOrTheClampedDate()
        ' The two inputs are a date earlier than the picker allows and text that is not a date at
        ' all.
        For Each typed In {"1700/1/1", "abc"}
            Dim box As New DateTimeTextBox With {.Text = typed}
            Dim picker = box.Controls.OfType(Of DateTimePicker).Single()
            ' The picker is expected to open on today for unparsable text and on its MinDate for a
            ' date below that minimum.
            Dim expected = If(typed = "abc", Today, picker.MinDate)
            Dim other As New TextBox
            Run(Host(other, box), Async Function()
                                      Await Click(box.Controls.OfType(Of Button).Single())
                                      Assert.Equal(expected, picker.Value.Date)
                                      ' The box's text is also rewritten to the date the picker
                                      ' opened on.
                                      Assert.Equal(expected.ToString("yyyy年MM月dd日"), box.Text)
                                      ' A click outside closes the drop-down.
                                      Await Click(other)
                                  End Function)
        Next
    End Sub

    <Fact>
    Public Sub Job10_DateTimeTextIsRewrittenOnLeaving()
        Dim box As New DateTimeTextBox
        Dim changes = 0
        AddHandler box.ValueChanged, Sub() changes += 1
        Run(Host(box, New TextBox), Async Function()
                                        box.Focus()
                                        ' Six digits are read as a two-digit year, month and day
                                        ' and expanded to a four-digit year; UnmaskedText keeps
                                        ' just the eight digits.
                                        Await Type("240315")
                                        Await Press("Tab")
                                        Assert.Equal("2024年03月15日", box.Text)
                                        Assert.Equal("20240315", box.UnmaskedText)
                                        ' Assigning the text already shown adds nothing to the
                                        ' count, which stays at six typed digits plus one rewrite.
                                        box.Text = "2024年03月15日"
                                        ' Each typed digit and the rewrite on leaving.
                                        Assert.Equal(7, changes)
                                        box.MaskedFormat = "yyyy/MM/dd"
                                        box.Text = ""
                                        changes = 0
                                        box.Focus()
                                        Await Type("2024/03/16")
                                        Await Press("Tab")
                                        ' Each of the ten typed characters, slashes included,
                                        ' raises ValueChanged. The typed text already matches
                                        ' MaskedFormat, so leaving the box adds no further change.
                                        Assert.Equal(("2024/03/16", 10), (box.Text, changes))
                                        box.ReadOnly = True
                                        ' ReadOnly disables both the drop-down picker and its
                                        ' button.
                                        Assert.False(box.Controls.OfType(Of DateTimePicker).Single().Enabled)
                                        Assert.False(box.Controls.OfType(Of Button).Single().Enabled)
                                    End Function)
    End Sub

    <Fact>
    Public Sub DateTimeDigitsAreReadAsDayMonthDayOrYearMonthDay()
        Dim box As New DateTimeTextBox With {.MaskedFormat = "yyyy/MM/dd"}
        ' Two digits become a day in the current month, and four digits a month and day in the
        ' current year. A slash date is zero-padded. "0231", which names no real day, is kept as
        ' typed, as are letters and seven digits.
        Dim cases = {("15", Today.ToString("yyyy/MM/") & "15"), ("0315", Today.Year & "/03/15"), ("2024/3/5", "2024/03/05"),
                     ("0231", "0231"), ("abc", "abc"), ("1234567", "1234567")}
        Run(Host(box, New TextBox), Async Function()
                                        For Each c In cases
                                            box.Text = ""
                                            box.Focus()
                                            Await Type(c.Item1)
                                            Await Press("Tab")
                                            Assert.Equal(c.Item2, box.Text)
                                        Next
                                    End Function)
    End Sub
End Class
