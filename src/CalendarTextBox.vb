''' <summary>
''' A date entry control that pairs the txtDateTime text box with a button opening a borderless
''' popup month calendar. The date lives only as text: Value parses it back, and Value's setter and
''' Format rewrite it in DateFormat, in the Japanese era calendar when CultureType is Japanese and
''' otherwise in the current culture. Date events from the popup's MonthCalendar go through
''' PopUpCalendar to this control, which writes the date into the text and raises its own
''' DateChanged or DateSelected. At most one popup exists at a time: the calendar field is set when
''' the popup opens and reset to Nothing when it closes.
''' </summary>
<System.ComponentModel.DefaultEvent("DateChanged")> _
Public Class CalendarTextBox
    ''' <summary>
    ''' Carries the date read back from the text box, so it holds the value as it appears after
    ''' formatting.
    ''' </summary>
    Public Class DateChangeEventArgs
        Inherits EventArgs
        Private _value As DateTime
        Public Property Value As DateTime
            Get
                Return _value
            End Get
            Private Set(ByVal value As DateTime)
                _value = value
            End Set
        End Property
        Public Sub New(ByVal value As DateTime)
            Me.Value = value
        End Sub
    End Class

    Private Shared _JapaneseCulture As System.Globalization.CultureInfo
    Public Shared Property JapaneseCulture As System.Globalization.CultureInfo
        Get
            Return _JapaneseCulture
        End Get
        Private Set(ByVal value As System.Globalization.CultureInfo)
            _JapaneseCulture = value
        End Set
    End Property
    ''' <summary>
    ''' Every instance shares one ja-JP culture whose calendar is swapped for JapaneseCalendar, so
    ''' formatting with it writes era years instead of Gregorian years.
    ''' </summary>
    Shared Sub New()
        CalendarTextBox.JapaneseCulture = New System.Globalization.CultureInfo("ja-JP")
        JapaneseCulture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
    End Sub

    <System.ComponentModel.Category("アクション")> _
    <System.ComponentModel.Description("日付の選択が切り替わった時に発生します。")> _
    Public Event DateChanged As EventHandler(Of DateChangeEventArgs)
    <System.ComponentModel.Category("アクション")> _
    <System.ComponentModel.Description("日付がクリックや方向キーにより選択されたときに発生します。")> _
    Public Event DateSelected As EventHandler(Of DateChangeEventArgs)
    Private WithEvents calendar As PopUpCalendar = Nothing
    Private _DateFormat As String = "yyyy年MM月dd日"
    Private _SelectAndClose As Boolean = True
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        selectedCulture = Nothing
    End Sub

    ''' <summary>
    ''' Passes straight through to the base size and only adds designer attributes.
    ''' </summary>
    <System.ComponentModel.Category("配置")> _
    <System.ComponentModel.Description("コントロールのサイズを取得、もしくは設定します。")> _
    Public Shadows Property Size As Drawing.Size
        Get
            Return MyBase.Size
        End Get
        Set(value As Drawing.Size)
            MyBase.Size = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the inner text box's font, so the button's font is not changed by this
    ''' property.
    ''' </summary>
    <System.ComponentModel.Category("表示")> _
    <System.ComponentModel.Description("コントロールでテキストを表示するフォントです。")> _
    Public Shadows Property Font As Drawing.Font
        Get
            Return txtDateTime.Font
        End Get
        Set(value As Drawing.Font)
            txtDateTime.Font = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("日付を選択後、カレンダーを閉じるかどうかを設定します。")> _
    <System.ComponentModel.Category("動作")> _
    Public Property SelectAndClose As Boolean
        Get
            Return Me._SelectAndClose
        End Get
        Set(value As Boolean)
            Me._SelectAndClose = value
        End Set
    End Property
    ''' <summary>
    ''' Setting a new format rewrites any valid text at once through Format.
    ''' </summary>
    Public Property DateFormat As String
        Get
            Return Me._DateFormat
        End Get
        Set(value As String)
            Me._DateFormat = value
            Me.Format()
        End Set
    End Property
    Public ReadOnly Property IsDate As Boolean
        Get
            ' Text in DateFormat is read in selectedCulture's calendar, so an era year reads back as
            ' the same date; other text is read with the current culture. Text that parses in
            ' neither makes Value return Nothing.
            Return Information.IsDate(txtDateTime.Text) OrElse (Me.selectedCulture IsNot Nothing AndAlso
                DateTime.TryParseExact(txtDateTime.Text, Me.DateFormat, Me.selectedCulture, Globalization.DateTimeStyles.None, Nothing))
        End Get
    End Property
    ''' <summary>
    ''' Writes the inner text box directly with no reformatting; Format only runs on leave or on a
    ''' format or culture change.
    ''' </summary>
    Public Overloads Property Text As String
        Get
            Return Me.txtDateTime.Text
        End Get
        Set(value As String)
            txtDateTime.Text = value
        End Set
    End Property

    Public Property Value As DateTime?
        Get
            ' The exact parse with the Japanese culture is tried first, because CDate would read
            ' the same text with the current culture's Gregorian calendar.
            If Me.IsDate Then
                Dim d As DateTime
                If Me.selectedCulture IsNot Nothing AndAlso
                    DateTime.TryParseExact(Me.Text, Me.DateFormat, Me.selectedCulture, Globalization.DateTimeStyles.None, d) Then
                    Return d
                End If
                Return CDate(Me.Text)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As System.DateTime?)
            If value.HasValue = False Then
                Me.Text = ""
            Else
                ' Nothing stands for the English choice, and ToString then uses the current thread
                ' culture rather than a fixed English one.
                If Me.selectedCulture Is Nothing Then
                    Me.Text = CDate(value).ToString(Me.DateFormat)
                Else
                    Me.Text = CDate(value).ToString(Me.DateFormat, Me.selectedCulture)
                End If
            End If
        End Set
    End Property

    Public Enum CultureTypes
        English
        Japanese
    End Enum
    Private _CultureType As CultureTypes = CultureTypes.English
    Public Property CultureType As CultureTypes
        Get
            Return Me._CultureType
        End Get
        Set(value As CultureTypes)
            Me._CultureType = value
            ' Any value other than English selects the shared Japanese culture; the text is then
            ' rewritten in the new calendar.
            If value = CultureTypes.English Then
                Me.selectedCulture = Nothing
            Else
                Me.selectedCulture = JapaneseCulture
            End If

            Me.Format()
        End Set
    End Property
    Private selectedCulture As Globalization.CultureInfo = Nothing

    Private Sub btnShowCalendar_Click(sender As Object, e As EventArgs) Handles btnShowCalendar.Click
        ' The click does nothing while a popup is already open, so repeated clicks never stack
        ' popups.
        If Me.calendar Is Nothing Then
            ' Text that is not a date is replaced by the current date and time, so the popup
            ' always has a start date.
            If Me.IsDate = False Then
                Me.Value = Now
            End If
            Me.calendar = New PopUpCalendar(Me.Value.Value)
            Me.calendar.SelectAndClose = Me.SelectAndClose
            Dim location = New Drawing.Point(0, 0)
            Me.calendar.StartPosition = FormStartPosition.Manual
            ' The popup starts just below the control's bottom-left corner, in screen coordinates.
            Me.calendar.Location = New System.Drawing.Point(Me.PointToScreen(location).X, Me.PointToScreen(location).Y + Me.Height)
            Me.calendar.Show(Me)
            Dim WorkingArea = Screen.GetWorkingArea(Me)
            ' Example: control at screen Y 900, height 24, calendar height 160, working area
            ' bottom 1040; the popup's bottom would be 1084, so its top moves from 924 to 740 and
            ' it sits above the control.
            If WorkingArea.Bottom < Me.calendar.Bottom Then
                Me.calendar.Top -= Me.Height + Me.calendar.Height
            End If
        End If
    End Sub

    Private Sub Calendar_Closed(sender As Object, e As EventArgs) Handles calendar.Closed
        ' Clearing the field lets the next button click create a new popup.
        If Me.calendar.IsDisposed = False Then
            Me.calendar.Dispose()
            Me.calendar = Nothing
        End If
    End Sub

    Private Sub txtDateTime_Leave(sender As Object, e As EventArgs) Handles txtDateTime.Leave
        Me.Format()
    End Sub

    Private Sub txtDateTime_Resize(sender As Object, e As EventArgs) Handles txtDateTime.Resize
        ' Width and height come back as Doubles from the division and are rounded on assignment:
        ' control height 31 and text box height 22 give Top 4.5, stored as 4; the minimum height
        ' becomes 26.
        Me.MinimumSize = New Drawing.Size(0, Me.txtDateTime.Height + 4)
        Me.txtDateTime.Top = (Me.Height - Me.txtDateTime.Height) / 2
        Me.txtDateTime.Width = Me.Width - Me.btnShowCalendar.Width
    End Sub

    Private Sub calendar_DateChanged(sender As Object, e As DateRangeEventArgs) Handles calendar.DateChanged
        ' MaxSelectionCount is 1, so Start is the only selected date; the event then carries the
        ' value parsed back from the text.
        Me.Value = e.Start
        Dim ce = New DateChangeEventArgs(CType(Me.Value, DateTime))
        RaiseEvent DateChanged(Me, ce)
    End Sub

    Private Sub calendar_DateSelected(sender As Object, e As DateRangeEventArgs) Handles calendar.DateSelected
        Me.Value = e.Start
        Dim ce = New DateChangeEventArgs(CType(Me.Value, DateTime))
        RaiseEvent DateSelected(Me, ce)
    End Sub


    Private Class PopUpCalendar
        Inherits Form
        Private WithEvents calendar As MonthCalendar
        Private _selectAndClose As Boolean = False
        <System.ComponentModel.Description("カレンダーの日付を選択したら自動的にカレンダーを閉じる場合はTrue")> _
        <System.ComponentModel.DefaultValue(True)> _
        <System.ComponentModel.Category("動作")> _
        Public Property SelectAndClose As Boolean
            Get
                Return Me._selectAndClose
            End Get
            Set(ByVal value As Boolean)
                Me._selectAndClose = value
            End Set
        End Property


        Public Event DateChanged As EventHandler(Of DateRangeEventArgs)
        Public Event DateSelected As EventHandler(Of DateRangeEventArgs)
#Region "Constructors"
        Public Sub New()
            Me.Init(Now)
        End Sub
        ''' <summary>
        ''' The parameter has no type, so the argument is converted to DateTime when Init is called.
        ''' </summary>
        Public Sub New(ByVal target_date)
            Me.Init(target_date)
        End Sub
        Private Sub Init(ByVal target_date As DateTime)
            Me.ShowInTaskbar = False

            Me.calendar = New MonthCalendar
            Me.calendar.MaxSelectionCount = 1
            Me.calendar.Margin = New Padding(0)
            Me.calendar.Left = 0
            Me.calendar.Top = 0
            ' The date is clamped into MinDate..MaxDate because MonthCalendar throws
            ' ArgumentOutOfRangeException for a SelectionStart outside that range.
            If target_date < Me.calendar.MinDate Then
                Me.calendar.SelectionStart = Me.calendar.MinDate
            ElseIf Me.calendar.MaxDate < target_date Then
                Me.calendar.SelectionStart = Me.calendar.MaxDate
            Else
                Me.calendar.SelectionStart = target_date
            End If
            Me.Controls.Add(Me.calendar)
            Me.FormBorderStyle = FormBorderStyle.None
            Me.AutoSize = True
            Me.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        End Sub
#End Region
        ''' <summary>
        ''' Clicking anywhere outside the popup deactivates it and closes it, which makes the host
        ''' dispose it.
        ''' </summary>
        Private Sub Form_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
            Me.Close()
        End Sub

        Private Sub MonthCalendar_DateChanged(sender As Object, e As DateRangeEventArgs) Handles calendar.DateChanged
            RaiseEvent DateChanged(Me, e)
        End Sub

        Private Sub MonthCalendar_DateSelected(sender As Object, e As DateRangeEventArgs) Handles calendar.DateSelected
            ' The event is raised before closing so the host has already taken the date; with
            ' SelectAndClose off, the popup stays open until it loses activation.
            RaiseEvent DateSelected(Me, e)
            If Me.SelectAndClose = True Then
                Me.Controls.Remove(Me.calendar)
                Me.Close()
            End If
        End Sub
    End Class

    Public Sub Format()
        ' Text that is not a valid date is left unchanged.
        If Me.IsDate Then
            If Me.selectedCulture Is Nothing Then
                Me.Text = Me.Value.Value.ToString(Me.DateFormat)
            Else
                Me.Text = Me.Value.Value.ToString(Me.DateFormat, Me.selectedCulture)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the button on the right edge at full control height when its font changes its size.
    ''' </summary>
    Private Sub btnShowCalendar_FontChanged(sender As Object, e As EventArgs) Handles btnShowCalendar.FontChanged
        Me.btnShowCalendar.Left = Me.Width - Me.btnShowCalendar.Width
        Me.btnShowCalendar.Height = Me.Height
    End Sub

    ''' <summary>
    ''' Behaves exactly like a button click, so it does nothing while a popup is already open.
    ''' </summary>
    Public Sub ShowCalendar()
        btnShowCalendar.PerformClick()
    End Sub

End Class
