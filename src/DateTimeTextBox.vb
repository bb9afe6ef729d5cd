''' <summary>
''' A date entry control built from a text box (txtDate), a date picker (dtpDate) and a calendar
''' button. When the text box loses focus, typed text is rewritten in MaskedFormat, and short digit
''' strings are expanded using the current year and month. The button seeds the picker from the text
''' (or today), clamps it to the picker's range and opens the drop-down. While the picker has focus,
''' its value changes are written back into the text. Each txtDate text change raises ValueChanged
''' and the base TextChanged, and the control's height is kept equal to the button's.
''' </summary>
Public Class DateTimeTextBox

    Private Event Textchanged As EventHandler
    <System.ComponentModel.Category("プロパティ変更")> _
    Public Event ValueChanged As EventHandler
    Private _maskedFormat As String = "yyyy年MM月dd日"
    Private _readOnly As Boolean = False
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public ReadOnly Property UnmaskedText() As String
        Get
            Dim buf As String = Me.txtDate.Text
            ' Each character of the fixed letter set and of MaskedFormat is removed from the text.
            ' With the default format, "2024年05月06日" becomes "20240506", because the kanji are in
            ' the format but digits never are.
            Dim maskStr As String = "dDtTfFgGyYmMrRoOsuU" & MaskedFormat
            For i = 0 To maskStr.Length - 1
                Dim str As String = maskStr(i)
                buf = buf.Replace(str, "")
            Next
            Return buf
        End Get
    End Property
    Public Overrides Property Text() As String
        Get
            Return Me.txtDate.Text
        End Get
        Set(ByVal value As String)
            ' ValueChanged comes from the text box's TextChanged, so it is raised only when the
            ' text actually differs.
            Me.txtDate.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Bindings added through this property go to the inner text box, so they track txtDate's
    ''' properties rather than this control's.
    ''' </summary>
    Public ReadOnly Property DataBindings() As System.Windows.Forms.ControlBindingsCollection
        Get
            Return Me.txtDate.DataBindings
        End Get
    End Property
    ''' <summary>
    ''' This is the .NET date format used for all text the control writes. Changing it does not
    ''' reformat text already shown.
    ''' </summary>
    Public Property MaskedFormat() As String
        Get
            Return _maskedFormat
        End Get
        Set(ByVal value As String)
            _maskedFormat = value
        End Set
    End Property
    Public Property [ReadOnly]() As Boolean
        Get
            Return _readOnly
        End Get
        Set(ByVal value As Boolean)
            Me.txtDate.ReadOnly = value
            Me.dtpDate.Enabled = Not value
            Me.btnShowCalendar.Enabled = Not value
            _readOnly = value
        End Set
    End Property

    Public ReadOnly Property IsDate() As Boolean
        Get
            ' This tests the text box's text, so partial input typed by the user reports False.
            Return Microsoft.VisualBasic.IsDate(Me.Text)
        End Get
    End Property
    Private Sub btnShowCalendar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowCalendar.Click
        Dim str As String = ""
        If Microsoft.VisualBasic.IsDate(Me.txtDate.Text) Then str = Me.txtDate.Text

        Dim current As Date = Now
        ' When the text is not a date, today is used, and the text is replaced with today's
        ' formatted date.
        If Microsoft.VisualBasic.IsDate(str) Then
            current = CDate(str)
        Else
            Me.Text = current.ToString(Me.MaskedFormat)
        End If
        ' Assigning a Value outside MinDate..MaxDate throws, so the date is clamped first, and the
        ' text shows the clamped date.
        If current < Me.dtpDate.MinDate Then
            current = Me.dtpDate.MinDate
            Me.Text = current.ToString(Me.MaskedFormat)
        ElseIf Me.dtpDate.MaxDate < current Then
            current = Me.dtpDate.MaxDate
            Me.Text = current.ToString(Me.MaskedFormat)
        End If
        ' The picker does not have focus yet, so its ValueChanged handler is not attached and this
        ' assignment does not write back into the text.
        Me.dtpDate.Value = current
        Me.dtpDate.Focus()
        ' F4 opens the picker's drop-down calendar, so the picker must have focus first. The key
        ' goes to the picker as a WM_KEYDOWN (&H100), since SendKeys cannot send F4 under Mono.
        Dim f4 As Message = Message.Create(Me.dtpDate.Handle, &H100, New IntPtr(Keys.F4), IntPtr.Zero)
        Me.dtpDate.WindowTarget.OnMessage(f4)
    End Sub


    Private Sub dtpDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.Enter
        ' The handler is attached only while the picker has focus, so only changes made there by
        ' the user update the text.
        AddHandler dtpDate.ValueChanged, AddressOf dtpDate_ValueChanged
    End Sub

    Private Sub dtpDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.Leave
        RemoveHandler dtpDate.ValueChanged, AddressOf dtpDate_ValueChanged
    End Sub
    Private Sub dtpDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Text = Me.dtpDate.Value.ToString(Me.MaskedFormat)
    End Sub

    Private Sub btnShowCalendar_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowCalendar.SizeChanged
        Me.Height = Me.btnShowCalendar.Height
    End Sub

    Private Sub DateTimeTextBox_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' This reverts any height change that differs from the button's, so the control always
        ' keeps the button's height.
        If Me.Height <> Me.btnShowCalendar.Height Then Me.Height = Me.btnShowCalendar.Height
    End Sub
    Public Overridable Sub OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Textchanged
    End Sub

    Private Sub RaiseValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        ' This fires on every keystroke, not only when the text is a valid date, and the sender is
        ' this control.
        RaiseEvent ValueChanged(Me, e)
    End Sub

    Private Sub DateTimeTextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Enter
        Me.txtDate.Focus()
    End Sub

    Private Sub txtDate_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.Leave
        If Microsoft.VisualBasic.IsDate(Me.txtDate.Text) Then
            Me.Text = CDate(Me.txtDate.Text).ToString(Me.MaskedFormat)
        Else
            Dim val As String = Me.txtDate.Text
            ' Text that is neither a date nor numeric is left untouched.
            If Not IsNumeric(val) Then Return
            Dim leng As Integer = val.Length
            If leng <= 2 Then
                '日
                val = CInt(val).ToString("00")
                ' For example, "5" becomes "05", then "yyyy/MM/05" with the current year and
                ' month.
                val = Now.ToString("yyyy/MM/") & val
            ElseIf leng <= 4 Then
                '月日
                val = CInt(val).ToString("0000")
                ' For example, "506" becomes "0506", then "yyyy/05/06".
                val = Now.ToString("yyyy/") & val.Insert(2, "/")
            ElseIf leng <= 6 Then
                '年月日
                val = (CInt(val) + 20000000).ToString("00000000")
                val = val.Insert(6, "/").Insert(4, "/")
            End If

            ' Results such as a month of 13 fail this check, and the typed text is kept.
            If Microsoft.VisualBasic.IsDate(val) Then
                Me.Text = CDate(val).ToString(Me.MaskedFormat)
            End If
        End If
    End Sub

    Private Sub txtDate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDate.TextChanged
        RaiseEvent Textchanged(Me, New EventArgs)
        ' This raises the UserControl's own TextChanged, so outside subscribers see edits made in
        ' the inner text box.
        MyBase.OnTextChanged(e)
    End Sub
End Class
