''' <summary>
''' A caller's main window that hosts each control of the library, and a button that opens a
''' dialog derived from StandardForm.
''' </summary>
Module Program
    Sub Main()
        ' Setting the thread culture before the form is built makes date and number formatting in
        ' the hosted controls follow Japanese conventions instead of the machine's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Application.Run(New MainForm)
    End Sub

    Class MainForm
        Inherits BaseForm

        Sub New()
            Text = "Fensavex.Controls"
            ClientSize = New Size(320, 240)
            Dim amount As New LimitedTextBox With {.InputTextType = LimitedTextBox.TextType.Integer, .FormatString = "0"}
            ' In this format "gg" writes the era name and "y" writes the year counted within that
            ' era.
            Dim calendar As New CalendarTextBox With {.CultureType = CalendarTextBox.CultureTypes.Japanese, .DateFormat = "ggy年M月d日", .Value = Today}
            Dim dateTime As New DateTimeTextBox
            Dim japanese As New JapaneseDateSelector
            ' The eras are added oldest first, each with a start and an end, except the last,
            ' which is left open-ended.
            japanese.AddEra("明治", #10/23/1868#, #7/29/1912#)
            japanese.AddEra("大正", #7/30/1912#, #12/24/1926#)
            japanese.AddEra("昭和", #12/25/1926#, #1/7/1989#)
            japanese.AddEra("平成", #1/8/1989#, #4/30/2019#)
            japanese.AddEra("令和", #5/1/2019#)
            Dim open As New Button With {.Text = "ダイアログ", .AutoSize = True}
            ' Each click builds a fresh Dialog and shows it modally with this window as its owner.
            AddHandler open.Click, Sub() Call New Dialog().ShowDialog(Me)
            Dim y = 10
            ' The controls are stacked 40 pixels apart starting at y = 10, so the fifth, the
            ' button, lands at y = 170.
            For Each c As Control In {amount, calendar, dateTime, japanese, open}
                c.Location = New Point(10, y)
                Controls.Add(c)
                y += 40
            Next
            japanese.Value = Today
        End Sub
    End Class

    Class Dialog
        Inherits StandardForm

        Sub New()
            Text = "StandardForm"
            HideOwner = True
            Dim close As New Button With {.Text = "閉じる", .Location = New Point(10, 10)}
            AddHandler close.Click, Sub() Me.Close()
            Controls.Add(close)
        End Sub
    End Class
End Module
