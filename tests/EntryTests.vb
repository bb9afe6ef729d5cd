Imports System.Threading.Tasks

Public Class EntryTests
    Private Shared Function Part(selector As JapaneseDateSelector, name As String) As ComboBox
        ' Finds a child by name in the selector's Controls and casts it to ComboBox; the tests
        ' depend on the four names used in Shown.
        Return DirectCast(selector.Controls(name), ComboBox)
    End Function

    Private Shared Function Shown(selector As JapaneseDateSelector) As String
        ' Joins the era, year, month and day texts with spaces, for example "令和 2 3 15", so one
        ' assertion covers all four boxes.
        Return String.Join(" ", From name In {"cmbEra", "cmbYear", "cmbMonth", "cmbDay"} Select Part(selector, name).Text)
    End Function

    <Fact>
    Public Sub Job11_JapaneseDateSelectorShowsAndReadsEraDates()
        Dim selector As New JapaneseDateSelector
        Run(Host(selector), Async Function()
                                ' The eras are added newest first, and two of them have no end
                                ' date; the assertion below shows that EraList is kept in
                                ' start-date order.
                                selector.AddEra("令和", #5/1/2019#)
                                selector.AddEra("平成", #1/8/1989#, #4/30/2019#)
                                selector.AddEra("昭和", #12/25/1926#)
                                ' EraList starts with an empty-named entry ahead of the added
                                ' eras.
                                Assert.Equal({"", "昭和", "平成", "令和"}, selector.EraList.Select(Function(era) era.Name))
                                selector.Value = #3/15/2020#
                                ' The year is counted within the era, so the era's second year
                                ' follows from its start in the previous calendar year.
                                Assert.Equal("令和 2 3 15", Shown(selector))
                                Assert.Equal(#3/15/2020#, selector.Value.Value)
                                selector.Value = #4/30/2019#
                                Assert.Equal("平成 31 4 30", Shown(selector))
                                ' Clearing only the day is enough to make Value Nothing.
                                Part(selector, "cmbDay").Text = ""
                                Assert.Null(selector.Value)
                                Part(selector, "cmbMonth").Text = "2"
                                ' A month and day that do not exist together, February 30, also
                                ' leave Value as Nothing; the text is not clamped when set this
                                ' way.
                                Part(selector, "cmbDay").Text = "30"
                                Assert.Null(selector.Value)
                                ' A current culture with no Japanese eras.
                                Dim culture = Threading.Thread.CurrentThread.CurrentCulture
                                ' The thread culture is switched to US English, whose calendar has
                                ' no Japanese eras, as the existing comment describes.
                                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                                Try
                                    selector.Value = #2/15/2021#
                                    ' Even so, the value round-trips, and the day list has 28
                                    ' entries for a non-leap February.
                                    Assert.Equal((#2/15/2021#, 28), (selector.Value.Value, Part(selector, "cmbDay").Items.Count))
                                Finally
                                    ' The culture is restored in Finally, so a failed assertion
                                    ' does not carry US English into later code on this thread.
                                    Threading.Thread.CurrentThread.CurrentCulture = culture
                                End Try
                                Await Task.Yield()
                            End Function)
    End Sub

    <Fact>
    Public Sub Job12_JapaneseDateSelectorTakesDigitsAndClampsToItsLists()
        Dim selector As New JapaneseDateSelector
        Run(Host(selector), Async Function()
                                selector.AddEra("平成", #1/8/1989#, #4/30/2019#)
                                selector.AddEra("令和", #5/1/2019#)
                                ' This value falls in the thirtieth year of the first added era,
                                ' which ends in its thirty-first year.
                                selector.Value = #3/31/2018#
                                Dim year = Part(selector, "cmbYear"), month = Part(selector, "cmbMonth"), day = Part(selector, "cmbDay")
                                year.Focus()
                                year.SelectAll()
                                ' The letter is dropped as it is typed, leaving 40, a year beyond
                                ' the era's end.
                                Await Type("4a0")
                                Assert.Equal("40", year.Text)
                                Await Press("Tab")
                                ' On leaving, the year is clamped to 31, the last year the era's
                                ' list offers.
                                Assert.Equal("31", year.Text)
                                month.SelectAll()
                                Await Type("4")
                                Await Press("Tab")
                                ' Month 4 has 30 days, so the day list shrinks to 30 and the
                                ' earlier day 31 is clamped to 30.
                                Assert.Equal(30, day.Items.Count)
                                ' After the clamping the shown date is the era's last day,
                                ' matching the end date given to AddEra.
                                Assert.Equal("平成 31 4 30", Shown(selector))
                            End Function)
    End Sub

    <Fact>
    Public Sub JapaneseDateSelectorDayListFollowsTheMonthLength()
        Dim selector As New JapaneseDateSelector
        Run(Host(selector, New TextBox), Async Function()
                                             selector.AddEra("令和", #5/1/2019#)
                                             Dim month = Part(selector, "cmbMonth"), day = Part(selector, "cmbDay")
                                             ' Each tuple holds a starting value, the month to
                                             ' type, and the expected number of days. A leap
                                             ' February gives 29 and a common February 28, while
                                             ' 13 and 0, both outside the month list, still leave
                                             ' a 31-day list.
                                             For Each c In {(#1/31/2020#, 2, 29), (#1/31/2021#, 2, 28), (#1/15/2021#, 13, 31), (#3/1/2021#, 0, 31)}
                                                 selector.Value = c.Item1
                                                 month.Focus()
                                                 month.SelectAll()
                                                 Await Type(CStr(c.Item2))
                                                 Await Press("Tab")
                                                 Assert.Equal(c.Item3, day.Items.Count)
                                                 ' The day kept is the smaller of the old day and the
                                                 ' month's length, so 31 becomes 29 or 28, while 15
                                                 ' and 1 are unchanged.
                                                 Assert.Equal(Math.Min(c.Item1.Day, c.Item3).ToString(), day.Text)
                                             Next
                                             ' After the last case, a typed 0 reads back as 1.
                                             Assert.Equal("1", month.Text)
                                         End Function)
    End Sub

    <Fact>
    Public Sub Job13_LimitedTextBoxFiltersTyping()
        Dim box As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Money}
        Run(Host(box), Async Function()
                           box.Focus()
                           ' The Money type keeps the backslash, digits, comma, period and minus
                           ' and drops each letter, so the input loses only "a" and "b".
                           Await Type("\1,2a3.4-b")
                           Assert.Equal("\1,23.4-", box.Text)
                       End Function)
    End Sub

    <Fact>
    Public Sub LimitedTextBoxTypingFollowsEachType()
        ' One string is typed into every box: Integer keeps the minus and digits, the unsigned
        ' types drop the minus, and the decimal types keep the point.
        Dim typed = "-1.5ab"
        Dim cases = {(LimitedTextBox.TextType.Integer, "-15"), (LimitedTextBox.TextType.UnsignedInteger, "15"),
                     (LimitedTextBox.TextType.Decimal, "-1.5"), (LimitedTextBox.TextType.UnsignedDecimal, "1.5"),
                     (LimitedTextBox.TextType.Manual, "1a"), (LimitedTextBox.TextType.None, typed)}
        ' Every box gets the same ManualPattern, but the expected results show that only the
        ' Manual box is affected by it.
        Dim boxes = cases.Select(Function(c) New LimitedTextBox With {.InputTextType = c.Item1, .ManualPattern = "1a"}).ToArray()
        Run(Host(boxes), Async Function()
                             For Each box In boxes
                                 box.Focus()
                                 Await Type(typed)
                             Next
                             Assert.Equal(cases.Select(Function(c) c.Item2), boxes.Select(Function(b) b.Text))
                         End Function)
    End Sub

    <Fact>
    Public Sub Job14_LimitedTextBoxFiltersAssignedAndPastedText()
        Dim number As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Integer}
        Dim halfWidth As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.AlphaNumeric}
        Dim manual As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Manual, .ManualPattern = "12"}
        Run(Host(number, halfWidth, manual), Async Function()
                                              ' Assigned text is filtered just as typed text is:
                                              ' Integer keeps "-" even in the middle of the text,
                                              ' AlphaNumeric drops the hiragana and the full-width
                                              ' digit, and Manual drops letters.
                                              number.Text = "1a2-3"
                                              halfWidth.Text = "aあb１c"
                                              manual.Text = "a1b2"
                                              Assert.Equal({"12-3", "abc", "12"}, {number.Text, halfWidth.Text, manual.Text})
                                              ' When the clipboard text is pasted, Integer keeps
                                              ' only 9, AlphaNumeric keeps "x9", and Manual with
                                              ' pattern "12" keeps nothing.
                                              Clipboard.SetText("x9ア")
                                              For Each box In {number, halfWidth, manual}
                                                  box.Focus()
                                                  ' The text is cleared after focusing, so each paste
                                                  ' lands in an empty box.
                                                  box.Text = ""
                                                  Await Press("ctrl+v")
                                              Next
                                              Assert.Equal({"9", "x9", ""}, {number.Text, halfWidth.Text, manual.Text})
                                          End Function)
    End Sub

    <Fact>
    Public Sub Job15_LimitedTextBoxClampsAndFormatsOnLeaving()
        Dim number As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Integer, .MinValue = -100, .MaxValue = 100, .FormatString = "0000"}
        Dim money As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Money, .MinValue = -99999, .MaxValue = 99999, .FormatString = "#,0", .MinusColor = Color.Red}
        Dim normal = money.ForeColor
        Run(Host(number, money), Async Function()
                                     number.Focus()
                                     Await Type("500")
                                     Await Press("Tab")
                                     ' 500 is above MaxValue, so it is clamped to 100 and then
                                     ' padded to four digits by "0000".
                                     Assert.Equal("0100", number.Text)
                                     ' The Tab moved focus to the money box, so this typing goes
                                     ' there; -1234 is within its range and formats with a
                                     ' thousands separator.
                                     Await Type("-1234")
                                     Await Press("Tab")
                                     Assert.Equal("-1,234", money.Text)
                                     ' MinusColor is applied because the formatted value is
                                     ' negative.
                                     Assert.Equal(Color.Red, money.ForeColor)
                                     money.Focus()
                                     Await Press("Tab")
                                     money.Focus()
                                     money.Text = "5"
                                     Await Press("Tab")
                                     ' The non-negative value puts the original ForeColor back.
                                     Assert.Equal(normal, money.ForeColor)
                                     money.Text = "\"
                                     money.Focus()
                                     Await Press("Tab")
                                     ' A lone backslash has no digits, so leaving the box empties
                                     ' it.
                                     Assert.Equal("", money.Text)
                                     ' Text formatted with literal text is kept when the box is left again.
                                     money.FormatString = "#,0円"
                                     money.Focus()
                                     Await Type("-1234")
                                     Await Press("Tab")
                                     money.Focus()
                                     Await Press("Tab")
                                     ' The text formatted with the 円 suffix survives a second
                                     ' leave unchanged and stays red.
                                     Assert.Equal(("-1,234円", Color.Red), (money.Text, money.ForeColor))
                                     number.Text = "-500"
                                     number.Format()
                                     ' Format applies only the format string here: -500 is below
                                     ' MinValue, yet it is padded rather than clamped.
                                     Assert.Equal("-0500", number.Text)
                                 End Function)
    End Sub

    <Fact>
    Public Sub LimitedTextBoxClampsBelowMinimumAndFormatsMoneyWithoutLeaving()
        Dim number As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Decimal, .MinValue = -1.5, .MaxValue = 1.5}
        Dim money As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Money, .FormatString = "#,0", .MinusColor = Color.Red}
        Dim normal = money.ForeColor
        Run(Host(number, money), Async Function()
                                     number.Focus()
                                     Await Type("-3")
                                     Await Press("Tab")
                                     ' -3 is below MinValue, so leaving the box clamps it to -1.5.
                                     Assert.Equal("-1.5", number.Text)
                                     money.Text = "-40000"
                                     money.Format()
                                     money.Format()
                                     ' Calling Format twice gives the same text as calling it
                                     ' once, so reformatting text that is already formatted is
                                     ' stable.
                                     Assert.Equal("-40,000", money.Text)
                                     Assert.Equal(Color.Red, money.ForeColor)
                                     money.Text = "0"
                                     money.Format()
                                     ' Zero is not negative, so the normal colour returns.
                                     Assert.Equal(normal, money.ForeColor)
                                     money.FormatString = "#,0円"
                                     money.Text = "-5"
                                     money.Format()
                                     ' With a literal suffix in the format, -5 becomes "-5円" and
                                     ' is shown in MinusColor, without the box being left.
                                     Assert.Equal(("-5円", Color.Red), (money.Text, money.ForeColor))
                                 End Function)
    End Sub

    <Fact>
    Public Sub Job16_LimitedTextBoxCopyCutPasteAndSelectAll()
        ' Without its own shortcuts the TextBox leaves the keys to LimitedTextBox.
        Dim box As New LimitedTextBox With {.Text = "hello", .MaxLength = 7, .ShortcutsEnabled = False}
        Run(Host(box), Async Function()
                           box.Focus()
                           box.Select(0, 0)
                           Await Press("ctrl+a")
                           ' Ctrl+A selects all five characters of "hello".
                           Assert.Equal(5, box.SelectionLength)
                           box.Select(1, 2)
                           Await Press("ctrl+c")
                           Assert.Equal("el", Clipboard.GetText())
                           box.Select(2, 2)
                           Await Press("ctrl+x")
                           ' Cut takes the selected "ll" out of the text and puts it on the
                           ' clipboard.
                           Assert.Equal(("heo", "ll"), (box.Text, Clipboard.GetText()))
                           Clipboard.SetText("12345")
                           box.Select(3, 0)
                           Await Press("ctrl+v")
                           ' Five characters are pasted after "heo", but MaxLength 7 leaves room
                           ' for only four, so "1234" is kept.
                           Assert.Equal("heo1234", box.Text)
                       End Function)
    End Sub

    <Fact>
    Public Sub LimitedTextBoxCutsAndPastesOnceAndNothingIntoAFullBox()
        Dim box As New LimitedTextBox With {.MaxLength = 5}
        Run(Host(box), Async Function()
                           Clipboard.SetText("ab")
                           box.Focus()
                           ' Under Mono the TextBox pastes on its own after a Ctrl+V that SendKeys sends.
                           SendKeys.SendWait("^v")
                           Await Task.Delay(150)
                           ' A single "ab" shows that the paste happened once, not twice.
                           Assert.Equal("ab", box.Text)
                           box.Text = "12345"
                           box.Select(5, 0)
                           Await Press("ctrl+v")
                           ' The box is already at MaxLength, so the paste adds nothing.
                           Assert.Equal("12345", box.Text)
                           box.Select(0, 2)
                           Await Press("ctrl+x")
                           Assert.Equal(("345", "12"), (box.Text, Clipboard.GetText()))
                       End Function)
    End Sub

    <Fact>
    Public Sub Job17_InputTextTypeSetsImeAndAlignment()
        Dim box As New LimitedTextBox
        Dim changes = 0
        AddHandler box.TextTypeChanged, Sub() changes += 1
        box.InputTextType = LimitedTextBox.TextType.Integer
        ' Integer raises TextTypeChanged once, disables the IME and aligns the text to the right.
        Assert.Equal((1, ImeMode.Disable, HorizontalAlignment.Right), (changes, box.ImeMode, box.TextAlign))
        box.InputTextType = LimitedTextBox.TextType.AlphaNumeric
        ' AlphaNumeric aligns the text to the left again.
        Assert.Equal(HorizontalAlignment.Left, box.TextAlign)
        box.ImeMode = ImeMode.Hiragana
        ' Setting ImeMode to Hiragana switches InputTextType to None, which raises the third
        ' change.
        Assert.Equal((3, LimitedTextBox.TextType.None), (changes, box.InputTextType))
    End Sub

    <Fact>
    Public Sub LimitedTextBoxKeepsAlignmentWithoutAutoTextAlignAndIgnoresTheSameType()
        Dim box As New LimitedTextBox With {.AutoTextAlign = False}
        Dim changes = 0
        AddHandler box.TextTypeChanged, Sub() changes += 1
        box.InputTextType = LimitedTextBox.TextType.Money
        box.InputTextType = LimitedTextBox.TextType.Money
        ' Setting the same type twice raises only one change; with AutoTextAlign False the
        ' alignment stays Left, although the IME is still disabled.
        Assert.Equal((1, ImeMode.Disable, HorizontalAlignment.Left), (changes, box.ImeMode, box.TextAlign))
        box.ImeMode = ImeMode.Off
        ' Unlike Hiragana, ImeMode Off leaves InputTextType at Money.
        Assert.Equal(LimitedTextBox.TextType.Money, box.InputTextType)
    End Sub
End Class
