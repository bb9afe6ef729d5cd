' A composite date entry control that reads and writes a nullable Date through four combo boxes:
' an era box bound to a sorted list of EraInfo entries, then year, month and day boxes. Eras come
' in through AddEra or EraList, and that list's Added and Removed events re-sort and rebind the
' era box. Picking an era refills the year range, and committing or leaving the year or month box
' rebuilds the day list through SetDay. Value's getter joins the boxes into Japanese era text and
' parses it with ParseEraDate, while its setter finds the covering era and splits the date back
' into the boxes.
Imports System.Globalization

''' <summary>
''' 和暦入力用コンボボックス
''' </summary>
Partial Public Class JapaneseDateSelector

  ''' <summary>
  ''' 日本カルチャ
  ''' </summary>
  Public Shared Property JapaneseCulture As CultureInfo
    Private Set(value As CultureInfo)
      _JapaneseCulture = value
    End Set
    Get
      Return _JapaneseCulture
    End Get
  End Property
  Private Shared _JapaneseCulture As CultureInfo
  Shared Sub New()
    ' The calendar is replaced on the culture's DateTimeFormat so that era-prefixed text is read
    ' in Japanese eras; ParseEraDate falls back to this culture.
    JapaneseCulture = New CultureInfo("ja-JP")
    JapaneseCulture.DateTimeFormat.Calendar = New JapaneseCalendar
  End Sub

  Public Sub New()
    InitializeComponent()
    Me.AdjustSizeLocation()

    ' A blank era with no dates sorts first, so index 0 of the era box is an empty choice; months
    ' are fixed at 1 to 12, while the year and day lists are built later.
    Me.AddEra("", Nothing)
    For m As Integer = 1 To 12
      Me.cmbMonth.Items.Add(m)
    Next
  End Sub

  ''' <summary>
  '''元号
  ''' </summary>
  <Serializable()> _
  Public Class EraInfo
    Private _StartDate As Date?
    Private _EndDate As Date?

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal startDate As Date?, ByVal endDate As Date?)
      Me.Name = name
      If startDate.HasValue Then
        Me.StartDate = CType(startDate, Date).Date
      Else
        Me.StartDate = Nothing
      End If
      If endDate.HasValue Then
        Me.EndDate = CType(endDate, Date).Date
      Else
        Me.EndDate = Nothing
      End If
    End Sub

    Public Property Name As String
    ''' <summary>
    ''' The setter drops the time of day, so every stored boundary is a pure date, whether it is set
    ''' here or through the constructor.
    ''' </summary>
    Public Property StartDate As Date?
      Set(value As Date?)
        If value.HasValue Then
          Me._StartDate = CType(value, Date).Date
        Else
          Me._StartDate = Nothing
        End If
      End Set
      Get
        Return Me._StartDate
      End Get
    End Property
    Public Property EndDate As Date?
      Set(value As Date?)
        If value.HasValue Then
          Me._EndDate = CType(value, Date).Date
        Else
          Me._EndDate = Nothing
        End If
      End Set
      Get
        Return Me._EndDate
      End Get
    End Property

    ''' <summary>
    ''' 文字列をNameを比較し、一致すればTrue
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
      ' A string equals this era when it matches Name exactly; anything else falls back to
      ' Object's reference equality.
      If TypeOf (obj) Is String Then
        Return (CType(obj, String) = Me.Name)
      End If
      Return MyBase.Equals(obj)
    End Function
  End Class

  ''' <summary>
  ''' 元号比較
  ''' </summary>
  Private Class EraInfoCompare
    Implements IComparer(Of EraInfo)

    ''' <summary>
    ''' Nothing sorts before any era, and an era without a start date sorts before one that has a
    ''' start date; two eras without start dates compare equal. The blank era from the constructor
    ''' therefore lands at index 0, ahead of every dated era.
    ''' </summary>
    Public Function Compare(ByVal x As EraInfo, ByVal y As EraInfo) As Integer Implements IComparer(Of EraInfo).Compare
      If x Is Nothing AndAlso y Is Nothing Then
        Return 0
      ElseIf x Is Nothing Then
        Return -1
      ElseIf y Is Nothing Then
        Return 1
      End If
      If x.StartDate.HasValue AndAlso y.StartDate.HasValue Then
        Return (CType(x.StartDate, Date).Date).CompareTo(CType(y.StartDate, Date).Date)
      ElseIf x.StartDate.HasValue Then
        Return 1
      ElseIf y.StartDate.HasValue Then
        Return -1
      End If
      Return 0
    End Function
  End Class

  ''' <summary>
  ''' Each mutating member hides the List method by signature and raises Added or Removed after the
  ''' change, so the owning selector can rebind; calls made through a List(Of EraInfo) reference
  ''' reach the base methods and raise nothing.
  ''' </summary>
  Public Class EraInfoList
    Inherits List(Of EraInfo)
    Public Event Added As EventHandler
    Public Event Removed As EventHandler
    Public Overloads Sub Add(item As EraInfo)
      MyBase.Add(item)
      RaiseEvent Added(Me, EventArgs.Empty)
    End Sub
    Public Overloads Sub AddRange(collection As IEnumerable(Of EraInfo))
      MyBase.AddRange(collection)
      RaiseEvent Added(Me, EventArgs.Empty)
    End Sub
    Public Overloads Sub Remove(item As EraInfo)
      MyBase.Remove(item)
      RaiseEvent Removed(Me, EventArgs.Empty)
    End Sub
    Public Overloads Sub RemoveAt(index As Integer)
      MyBase.RemoveAt(index)
      RaiseEvent Removed(Me, EventArgs.Empty)
    End Sub
    Public Overloads Sub Clear()
      MyBase.Clear()
      RaiseEvent Removed(Me, EventArgs.Empty)
    End Sub
  End Class

  ''' <summary>
  ''' Declared WithEvents so the Added and Removed handlers below stay attached to this list.
  ''' </summary>
  Private WithEvents _EraList As EraInfoList = New EraInfoList
  Public Property EraList As EraInfoList
    Private Set(value As EraInfoList)
      _EraList = value
    End Set
    Get
      Return _EraList
    End Get
  End Property


  Public Property Value As Date?
    Set(value As Date?)
      If Not value.HasValue Then
        Me.cmbEra.SelectedItem = Nothing
        Me.cmbYear.Text = ""
        Me.cmbMonth.Text = ""
        Me.cmbDay.Text = ""
      Else
        Dim d As Date = CType(value, Date).Date
        ' A date that no era covers leaves the boxes empty.
        Me.Value = Nothing
        ' The list is sorted by start date, so going backwards the latest era that has begun by d
        ' comes first; an era without an end date ends where a later one begins.
        For Each era As EraInfo In Enumerable.Reverse(Me.EraList)
          Dim s As Date = If(era.StartDate.HasValue, CType(era.StartDate, Date), Date.MaxValue)
          Dim e As Date = If(era.EndDate.HasValue, CType(era.EndDate, Date), Date.MaxValue)

          If s <= d AndAlso d <= e Then
            Me.cmbEra.SelectedItem = era.Name
            ' The year counts from the era's start year as year 1, by calendar year only: an era
            ' starting in year Y shows any date in year Y+1 as year 2.
            Me.cmbYear.Text = CStr(d.Year - s.Year + 1)
            Me.cmbMonth.Text = CStr(d.Month)
            Me.cmbDay.Text = CStr(d.Day)
            Exit For
          End If
        Next
      End If
      ' The day list is rebuilt for the month just shown, which also clamps the day to that
      ' month's length.
      SetDay()
    End Set
    Get
      ' Any blank or non-numeric box makes the whole value Nothing rather than a partial date.
      If Me.cmbEra.SelectedItem Is Nothing Then
        Return Nothing
      End If
      If Not IsNumeric(Me.cmbYear.Text) Then
        Return Nothing
      End If
      If Not IsNumeric(Me.cmbMonth.Text) Then
        Return Nothing
      End If
      If Not IsNumeric(Me.cmbDay.Text) Then
        Return Nothing
      End If

      Dim era As String = DirectCast(Me.cmbEra.SelectedItem, EraInfo).Name
      Dim year As Integer = CInt(Me.cmbYear.Text)
      Dim month As Integer = CInt(Me.cmbMonth.Text)
      Dim day As Integer = CInt(Me.cmbDay.Text)
      ' The text takes the Japanese era form, the era name followed by, say, 2年3月10日; an
      ' impossible day such as 2月30日 fails to parse, and the result is Nothing.
      Dim s As String = String.Format("{0}{1}年{2}月{3}日", era, year, month, day)

      Return ParseEraDate(s)
    End Get
  End Property

  ''' <summary>
  ''' Reads era text with the current culture, or in the Japanese calendar where the current
  ''' culture has no Japanese eras; Nothing when neither reads it.
  ''' </summary>
  Private Shared Function ParseEraDate(ByVal s As String) As Date?
    Dim d As Date
    If IsDate(s) Then
      Return CDate(s)
    ElseIf Date.TryParse(s, JapaneseCulture, DateTimeStyles.None, d) Then
      Return d
    End If
    Return Nothing
  End Function

  Private Sub EraList_Removed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _EraList.Removed
    ReloadEra()
  End Sub
  Private Sub EraList_Added(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _EraList.Added
    ReloadEra()
  End Sub
  Private Sub JapaneseDateSelector_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.FontChanged
    Me.AdjustSizeLocation()
  End Sub
  Private Sub cmbEra_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbEra.SelectedIndexChanged
    Dim item As Object = Me.cmbEra.SelectedItem
    If item Is Nothing Then
      Exit Sub
    ElseIf Not TypeOf (item) Is EraInfo Then
      Exit Sub
    End If

    Dim era As EraInfo = DirectCast(item, EraInfo)

    ' Counts calendar years from the start year through the end year inclusive, so an era from
    ' year Y to year Y+30 gives 31 choices; an era open at either end gets 99.
    Dim maxYear As Integer = 1
    If era.StartDate.HasValue AndAlso era.EndDate.HasValue Then
      Dim d As Date = CType(era.StartDate, Date)
      While d.Year < CType(era.EndDate, Date).Year
        d = d.AddYears(1)
        maxYear += 1
      End While
    Else
      maxYear = 99
    End If

    ' Clearing the year text forces a fresh year pick for the new era.
    Me.cmbYear.Items.Clear()
    For y As Integer = 1 To maxYear
      Me.cmbYear.Items.Add(y)
    Next
    Me.cmbYear.Text = ""
  End Sub

  Private Sub cmbDate_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbYear.Leave, cmbMonth.Leave, cmbDay.Leave
    With DirectCast(sender, ComboBox)
      If .Items.Count <= 0 Then
        Exit Sub
      ElseIf String.IsNullOrEmpty(.Text) Then
        Exit Sub
      End If
      ' The KeyPress handler limits typing to digits, and the item lists hold ascending integers,
      ' so the first and last items bound the range: 45 typed in the month box becomes 12, and 0
      ' becomes 1.
      Dim inputValue As Integer = CInt(.Text)
      Dim min As Integer = CInt(.Items(0))
      Dim max As Integer = CInt(.Items(.Items.Count - 1))

      If inputValue < min Then
        .Text = CStr(min)
      ElseIf max < inputValue Then
        .Text = CStr(max)
      End If
    End With
    ' Leaving the day box only clamps it; leaving the year or month box may change the month
    ' length, so the day list is rebuilt.
    If Not (sender Is cmbDay) Then
      SetDay()
    End If
  End Sub

  Private Sub cmbDate_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmbYear.KeyPress, cmbMonth.KeyPress, cmbDay.KeyPress
    ' Any non-digit key is swallowed by setting Handled, so from the keyboard the boxes receive
    ' only digits and Backspace.
    If e.KeyChar < "0"c OrElse "9"c < e.KeyChar Then
      ' Backspace is let through so typed digits can be deleted.
      If e.KeyChar <> ControlChars.Back Then
        e.Handled = True
      End If
    End If
  End Sub

  Private Sub cmbDate_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cmbYear.SelectionChangeCommitted, cmbMonth.SelectionChangeCommitted
    SetDay()
  End Sub

  ''' <summary>
  ''' 必要な大きさ、配置を計算し設定。
  ''' </summary>
  Private Sub AdjustSizeLocation()
    ' Ordering by TabIndex makes the tab order also the left-to-right layout order.
    Dim orderedControls = (From ctrl As Control In Me.Controls Select ctrl Order By ctrl.TabIndex)

    'バランス取るため最も大きい物に高さを合わせる
    Dim h As Integer = 0
    For Each ctrl As Control In orderedControls
      If h < ctrl.Height Then h = ctrl.Height
    Next
    Me.Height = h
    Me.Width = 10
    Dim w As Integer = 0

    For Each ctrl As Control In orderedControls
      '左にあるコントロールの幅を足した位置が次の位置(1pxずらす)
      ctrl.Left = w + 1
      '幅を足す(1pxずらすため＋1)
      w += ctrl.Width + 1
      ' Each child is centered vertically within the tallest height: a 16-pixel box beside a
      ' 20-pixel one gets Top 2.
      ctrl.Top = CInt(Math.Floor((h - ctrl.Height) / 2))
    Next
  End Sub

  Public Sub AddEra(ByVal name As String, ByVal startDate As Date?)
    AddEra(name, startDate, Nothing)
  End Sub

  Public Sub AddEra(ByVal name As String, ByVal startDate As Date?, ByVal endDate As Date?)
    Dim era As EraInfo = New EraInfo(name, startDate, endDate)
    ' Adding through EraList raises Added, whose handler already runs ReloadEra, so the era box is
    ' sorted and rebound before the explicit call below as well.
    Me.EraList.Add(era)

    ReloadEra()
  End Sub

  Private Sub ReloadEra()
    Dim cp As New EraInfoCompare()
    ' Sorting keeps start-date order, which the backward scan in the Value setter relies on.
    Me.EraList.Sort(cp)

    Me.cmbEra.BeginUpdate()
    ' Setting DataSource to Nothing first makes the box rebind to the same list instance, so
    ' sorted or added items show up.
    Me.cmbEra.DataSource = Nothing
    Me.cmbEra.DisplayMember = "Name"
    Me.cmbEra.DataSource = Me.EraList
    Me.cmbEra.EndUpdate()

    ' After rebinding, an empty selection falls back to the first era, which is the blank era
    ' while it exists.
    If Me.cmbEra.SelectedItem Is Nothing AndAlso 0 < Me.EraList.Count Then
      Me.cmbEra.SelectedIndex = 0
    End If
  End Sub

  Private Sub SetDay()
    ' 31 stays the limit whenever any box is blank or non-numeric, the day box included, so the
    ' list is narrowed only once a day has been entered.
    Dim maxDay As Integer = 31
    If Me.cmbEra.SelectedItem Is Nothing Then
    ElseIf Not IsNumeric(Me.cmbYear.Text) Then
    ElseIf Not IsNumeric(Me.cmbMonth.Text) Then
    ElseIf Not IsNumeric(Me.cmbDay.Text) Then
    Else
      Dim era As String = DirectCast(Me.cmbEra.SelectedItem, EraInfo).Name
      ' The selected item is preferred over the typed text when one exists.
      Dim year As Integer = CInt(If(Me.cmbYear.SelectedItem, Me.cmbYear.Text))
      Dim month As Integer = CInt(If(Me.cmbMonth.SelectedItem, Me.cmbMonth.Text))

      Dim s As String = String.Format("{0}{1}年{2}月{3}日", era, year, month, 1)
      Dim oneMonth As Date? = ParseEraDate(s)
      If oneMonth.HasValue Then
        ' Adding a month to day 1 and stepping back a day gives the month's last day: February
        ' yields 29 in a leap year and 28 otherwise.
        Dim nextMonth As Date = oneMonth.Value.AddMonths(1)
        Dim nextMonthLastDay As Date = nextMonth.AddDays(-1)

        maxDay = nextMonthLastDay.Day
      End If
    End If

    ' The typed day is saved before the list is cleared and is then clamped to the new range: a
    ' day of 31 becomes 30 after switching to April.
    Dim itemValue As Object = Me.cmbDay.Text
    Me.cmbDay.Items.Clear()
    For d As Integer = 1 To maxDay
      Me.cmbDay.Items.Add(d)
    Next
    Me.cmbDay.Text = ""

    If String.IsNullOrEmpty(CStr(itemValue)) Then
      Exit Sub
    End If
    If itemValue < 1 Then
      itemValue = 1
    ElseIf maxDay < itemValue Then
      itemValue = maxDay
    End If
    If Me.cmbDay.Items.Contains(CInt(itemValue)) Then
      Me.cmbDay.Text = CStr(itemValue)
    Else
      Me.cmbDay.Text = Nothing
    End If
  End Sub

End Class
