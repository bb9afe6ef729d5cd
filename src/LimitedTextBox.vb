' Extends the standard text box so that the characters a user can enter depend on InputTextType.
' Key presses are screened against a per-type character list in OnKeyPress, and every text change
' is also stripped of disallowed characters in OnTextChanged, which covers pasted and assigned
' text. On leaving, numeric and Money text is parsed, clamped into MinValue..MaxValue and
' rewritten through FormatString, and a negative Money value switches ForeColor to MinusColor;
' Format applies the same formatting on demand. Setting a new InputTextType raises
' TextTypeChanged, whose handler disables the IME and may align the text, while switching the IME
' to a composing mode resets the type to None. The same source also holds the project's
' My.Resources and My.Settings helpers.
Imports System.Text

Public Class LimitedTextBox
    Inherits TextBox

    ''' <summary>InputTextTypeプロパティで定義されている値の構成を示す列挙型</summary>
    Public Enum TextType
        ''' <summary>TextBoxの動作を変更しません。</summary>
        None = 0
        ''' <summary>半角英数字のみ入力可能にします。</summary>
        AlphaNumeric = 1
        ''' <summary>整数のみ使用できるようにする場合は、このプロパティにLimitedTextBox.TextTypeのIntegerを設定します。</summary>
        [Integer] = 2
        ''' <summary>符号なし整数値のみ使用できるようにする場合は、このプロパティにLimitedTextBox.TextTypeのUnsignedIntegerを設定します。</summary>
        UnsignedInteger = 3
        ''' <summary>小数を含む数値のみ使用できるようにする場合は、このプロパティにLimitedTextBox.TextTypeのDecimalを設定します。</summary>
        [Decimal] = 4
        ''' <summary>符号のない小数を含む数値のみ使用できるようにする場合は、このプロパティにLimitedTextBox.TextTypeのUnsignedDecimalを設定します。</summary>
        UnsignedDecimal = 5
        ''' <summary>半角文字の入力を可能にします。</summary>
        HalfChar = 6
        ''' <summary>金額以外の入力を無効にします。</summary>
        Money = 7
        ''' <summary>許可する文字を手動設定します。ManualPatternプロパティに設定してください。</summary>
        Manual = 8
    End Enum

    ''' <summary>値の構成が変更されたときに発生。</summary>
    Public Event TextTypeChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Backing field for InputTextType; None leaves the box unrestricted, since no filter in
    ''' OnTextChanged or OnKeyPress matches it.
    ''' </summary>
    Private _textType As TextType = TextType.None
    <System.ComponentModel.Description("入力される値の種類を設定もしくは取得します。"), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue(TextType.None)> _
    Public Property InputTextType() As TextType
        Get
            Return _textType
        End Get
        Set(ByVal value As TextType)
            Dim old As TextType = _textType
            _textType = value
            ' The event fires only on a real change, so assigning the current type again does not
            ' rerun OnTextTypeChanged or reset ImeMode and TextAlign.
            If old <> value Then
                RaiseEvent TextTypeChanged(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lower clamp bound used by OnLeave, starting at -32768. If it is set above MaxValue, OnLeave
    ''' tests it first, so a value below it becomes MinValue even though that exceeds MaxValue.
    ''' </summary>
    Private _minValue As Double = Short.MinValue
    <System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("入力される値が数値型の場合の上限値")> _
    Public Property MinValue() As Double
        Get
            Return _minValue
        End Get
        Set(ByVal value As Double)
            _minValue = value
        End Set
    End Property

    ''' <summary>
    ''' Upper clamp bound used by OnLeave, starting at 32767.
    ''' </summary>
    Private _maxValue As Double = Short.MaxValue
    <System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("入力される値が数値型の場合の下限値")> _
    Public Property MaxValue() As Double
        Get
            Return _maxValue
        End Get
        Set(ByVal value As Double)
            _maxValue = value
        End Set
    End Property

    Private _manualPattern As String = ""
    <System.ComponentModel.Description("InputTextTypeがManualの場合の入力許可文字列。" & ControlChars.CrLf & _
     "半角文字のみを指定してください。"), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property ManualPattern() As String
        Get
            Return _manualPattern
        End Get
        Set(ByVal value As String)
            ' Only characters that encode to one byte in Shift-JIS are kept, so full-width input
            ' is dropped: "a1あ" is stored as "a1". The stored string then serves as a character
            ' set for OnKeyPress and ManualPatternTextBox_TextChanged; duplicates are kept and do
            ' no harm.
            Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")
            Dim result As String = ""
            Dim s As String
            For Each s In value
                If encode.GetByteCount(s) = 1 Then
                    result &= s
                End If
            Next
            _manualPattern = result
        End Set
    End Property

    ''' <summary>
    ''' Read only inside OnTextTypeChanged, so changing it does not realign the text until
    ''' InputTextType changes again.
    ''' </summary>
    Private _autoTextAlign As Boolean = True
    <System.ComponentModel.Description("入力形式によって自動的にTextAlignを変更します。"), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Property AutoTextAlign() As Boolean
        Get
            Return _autoTextAlign
        End Get
        Set(ByVal value As Boolean)
            _autoTextAlign = value
        End Set
    End Property

    ''' <summary>
    ''' Consumed by GetFormattedString; an empty string means the plain Decimal-to-String conversion
    ''' is used.
    ''' </summary>
    Private _formatString As String = ""
    <System.ComponentModel.Description("InputTextTypeが数値型の場合に、自動的にTextをフォーマットします。"), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue("")> _
    Public Property FormatString() As String
        Get
            Return _formatString
        End Get
        Set(ByVal value As String)
            _formatString = value
        End Set
    End Property

    ''' <summary>
    ''' Captured from ForeColor when the field initializers run, so if MinusColor is never set,
    ''' negative Money values keep that initial color.
    ''' </summary>
    Private _minusColor As Color = Me.ForeColor
    <System.ComponentModel.Description("InputTextTypeが数値型の場合、値がマイナスの場合の色を指定できます。"), _
    System.ComponentModel.Category("表示")> _
    Public Property MinusColor() As Color
        Get
            Return _minusColor
        End Get
        Set(ByVal value As Color)
            _minusColor = value
        End Set
    End Property

    ''' <summary>
    ''' Restored as ForeColor whenever a non-negative Money value is shown. It starts as the initial
    ''' ForeColor, so a ForeColor set later, before any negative value, is replaced by that initial
    ''' color the first time OnLeave or Format shows a non-negative Money value.
    ''' </summary>
    Private _foreColor As Color = Me.ForeColor

    ''' <summary>
    ''' Holds the value last formatted, so text that a FormatString with literal text made
    ''' unparsable still reads back as that value on leaving.
    ''' </summary>
    Private _formattedValue As Decimal = 0

    ''' <summary>
    ''' Filtering runs before the base call so TextChanged subscribers see filtered text.
    ''' Reassigning Text inside a filter re-enters here once; the second pass finds nothing to
    ''' remove and stops. Money is not filtered here, only at key press.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        Select Case Me.InputTextType
            ' None and Money match no case here and pass through unchanged.
            Case TextType.Integer, TextType.UnsignedInteger, TextType.Decimal, TextType.UnsignedDecimal
                NumericTextBox_TextChanged(Me, e)
            Case TextType.AlphaNumeric, TextType.HalfChar
                SingleByteTextBox_TextChanged(Me, e)
            Case TextType.Manual
                ManualPatternTextBox_TextChanged(Me, e)
        End Select
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Ctrl+A, C, X and V are handled here so that cut and paste go through Text or SelectedText,
    ''' which raises TextChanged and runs the type filter, and so that paste respects MaxLength.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.A
                    Me.SelectAll()
                Case Keys.C
                    ' An empty selection is skipped because Clipboard.SetText throws on an empty
                    ' string.
                    If 0 < Me.SelectionLength Then
                        Clipboard.SetText(Me.SelectedText)
                    End If
                Case Keys.X
                    Dim start As Integer = Me.SelectionStart
                    Dim removeLen As Integer = Me.SelectionLength
                    If 0 < removeLen Then
                        Clipboard.SetText(Me.SelectedText)
                        Me.Text = Me.Text.Remove(start, removeLen)
                        ' Assigning Text moves the caret to the start, so it is put back where the
                        ' removed range began.
                        Me.SelectionStart = start
                    End If
                    e.SuppressKeyPress = True
                Case Keys.V
                    Dim clipText As String = Clipboard.GetText
                    ' Room left for the paste, counting the selection it will replace. With
                    ' MaxLength 10, an 8-character Text and 2 selected characters, addLen is 10 -
                    ' 8 + 2 = 4, so a 6-character clipboard text is cut to its first 4 characters.
                    Dim addLen As Integer = Me.MaxLength - Me.Text.Length + Me.SelectedText.Length
                    If 0 < addLen Then
                        If clipText.Length <= addLen Then
                            ' An empty clipboard gives an empty clipText, so this branch then just
                            ' deletes the selection.
                            Me.SelectedText = clipText
                        Else
                            Me.SelectedText = clipText.Substring(0, addLen)
                        End If
                    End If
                    e.SuppressKeyPress = True
            End Select
        End If

        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '各TextTypeでのValidation

        Select Case Me.InputTextType

            ' Setting Handled drops the character before the control inserts it. Membership is the
            ' only test, so a second '-' or '.', or a sign placed mid-number, is still accepted;
            ' OnLeave then empties the box if the text no longer parses.
            Case TextType.Integer, TextType.UnsignedInteger, TextType.Decimal, TextType.UnsignedDecimal, TextType.Money
                Dim acceptString As New List(Of Char)
                acceptString.AddRange("0123456789".ToCharArray)
                acceptString.Add(ControlChars.Back)
                ' CrLf is a String; adding it to a List(Of Char) converts it to its first
                ' character, the carriage return, so Enter is accepted.
                acceptString.Add(ControlChars.CrLf)

                Select Case Me.InputTextType
                    'コマンド文字の追加
                    Case TextType.Integer
                        acceptString.Add("-"c)
                    Case TextType.UnsignedInteger
                    ' Unsigned integers accept digits and Backspace only.
                    Case TextType.Decimal
                        acceptString.AddRange("-.".ToCharArray)
                    Case TextType.UnsignedDecimal
                        acceptString.Add("."c)
                    Case TextType.Money
                        acceptString.Add("."c)
                        acceptString.Add("-"c)
                        acceptString.Add("\"c)
                        acceptString.Add(","c)
                End Select

                If Not acceptString.Contains(e.KeyChar) Then
                    e.Handled = True
                End If
            Case TextType.Manual
                Dim acceptString As New List(Of Char)
                ' With an empty ManualPattern only Backspace and Enter remain, so no printable
                ' character can be typed.
                If 0 < Me.ManualPattern.Length Then
                    acceptString.AddRange(Me.ManualPattern.ToCharArray)
                End If
                acceptString.Add(ControlChars.Back)
                acceptString.Add(ControlChars.CrLf)

                If Not acceptString.Contains(e.KeyChar) Then
                    e.Handled = True
                End If

        End Select
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overridable Sub OnTextTypeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.TextTypeChanged
        Select Case Me.InputTextType
            Case TextType.None
            ' HalfChar, Manual and None leave ImeMode and TextAlign untouched, so switching to
            ' them keeps whatever the previous type set. ImeMode.Disable is not one of the modes
            ' OnImeModeChanged reacts to, so setting it here does not reset the type.
            Case TextType.AlphaNumeric, TextType.Integer, TextType.UnsignedInteger, TextType.Decimal, TextType.UnsignedDecimal, TextType.Money
                Me.ImeMode = Windows.Forms.ImeMode.Disable
                If Me.AutoTextAlign Then
                    ' Numeric and Money types are right-aligned and AlphaNumeric is left-aligned.
                    Select Case Me.InputTextType
                        Case TextType.Integer, TextType.UnsignedInteger, TextType.Decimal, TextType.UnsignedDecimal, TextType.Money
                            Me.TextAlign = HorizontalAlignment.Right
                        Case TextType.AlphaNumeric, TextType.HalfChar
                            Me.TextAlign = HorizontalAlignment.Left
                    End Select
                End If
            Case Else
        End Select
    End Sub

    Protected Overrides Sub OnImeModeChanged(ByVal e As System.EventArgs)
        ' Only these composing modes reset InputTextType to None, lifting all restrictions once
        ' Japanese or Korean input is turned on. Other modes, including the Disable set by
        ' OnTextTypeChanged, keep the current type, so the two handlers do not keep triggering
        ' each other.
        If Me.ImeMode = Windows.Forms.ImeMode.Hangul _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.HangulFull _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.Hiragana _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.Katakana _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.KatakanaHalf _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.On _
        OrElse Me.ImeMode = Windows.Forms.ImeMode.OnHalf Then
            Me.InputTextType = TextType.None
        End If
        MyBase.OnImeModeChanged(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        Select Case Me.InputTextType
            ' Text that parses, or the box's own formatted text, is clamped into MinValue..MaxValue
            ' and reformatted; anything else, including an empty box, ends up empty. With the
            ' default range, 40000 becomes 32767.
            Case TextType.Integer, TextType.UnsignedInteger, TextType.Decimal, TextType.UnsignedDecimal, TextType.Money
                Dim str As String = Me.Text
                ' Seeded with the last formatted value because a failed parse never assigns to the
                ' ByRef argument. With FormatString "0 pcs" and a stored 12, the text "12 pcs"
                ' fails CDec but equals GetFormattedString(12), so 12 is kept.
                Dim value As Decimal = _formattedValue
                If NumericTryParse(str, value) OrElse (str <> "" AndAlso str = Me.GetFormattedString(value)) Then
                    If value < Me.MinValue Then
                        value = Me.MinValue
                    ElseIf Me.MaxValue < value Then
                        value = Me.MaxValue
                    End If
                    ' Assigning Text runs the OnTextChanged filter, so for the four numeric types
                    ' any formatted character outside their set is stripped at once: "#,##0" turns
                    ' 1234 into "1,234", which an Integer box cuts back to "1234". Money is not
                    ' filtered and keeps the full format.
                    Me.Text = Me.GetFormattedString(value)
                    _formattedValue = value
                    ' Only Money changes color; the current color is captured right before
                    ' switching to MinusColor, unless MinusColor is already shown.
                    If Me.InputTextType = TextType.Money Then
                        If value < 0 Then
                            If Me.ForeColor <> Me.MinusColor Then _foreColor = Me.ForeColor
                            Me.ForeColor = Me.MinusColor
                        Else
                            Me.ForeColor = _foreColor
                        End If
                    End If
                Else
                    ' _formattedValue is left as it was, so it still holds the last good value.
                    Me.Text = ""
                End If
        End Select
        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' 数値に変換して可能か確認します。
    ''' </summary>
    Private Function NumericTryParse(ByVal str As String, ByRef val As Decimal) As Boolean
        Try
            ' CDec follows the current culture and throws on an empty string, so "" returns False.
            val = CDec(str)
            NumericTryParse = True
        Catch ex As Exception
            NumericTryParse = False
        End Try
    End Function

    ''' <summary>
    ''' FormatStringプロパティを適用した文字列を返します。
    ''' </summary>
    Private Function GetFormattedString(ByVal val As Decimal) As String
        ' Implicit Decimal-to-String conversion in the current culture, kept as the result when
        ' FormatString is empty or invalid.
        Dim str As String = val
        Try
            If FormatString <> "" Then
                ' An invalid format string throws a FormatException, which the empty Catch
                ' swallows, leaving the plain conversion.
                str = val.ToString(Me.FormatString)
            End If
        Catch
        End Try
        Return str
    End Function

    Private Sub NumericTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim tb As TextBox = DirectCast(sender, TextBox)

        Dim buf As String = ""
        Dim acceptString As String = ""

        '許可する文字の設定
        Select Case Me.InputTextType
            Case TextType.Integer
                acceptString = "0123456789-"
            Case TextType.UnsignedInteger
                acceptString = "0123456789"
            Case TextType.Decimal
                acceptString = "0123456789-."
            Case TextType.UnsignedDecimal
                acceptString = "0123456789."
        End Select

        '許可する文字以外をカットする
        Dim s As String
        For Each s In tb.Text
            ' s is a one-character String, so this is a substring test against the allowed set.
            If acceptString.Contains(s) Then
                buf &= s
            End If
        Next

        '許可する文字以外があった場合
        If buf <> tb.Text Then
            ' Taken before Text is replaced, since the assignment moves the caret. It assumes one
            ' character was removed before the caret: typing 'a' into "123" after the '2' gives
            ' caret 3, and the caret returns to 2, between '2' and '3'.
            Dim l As Integer = tb.SelectionStart - 1
            tb.Text = buf

            If 0 <= l Then
                tb.SelectionStart = l
            End If
        End If
    End Sub

    ''' <summary>
    ''' 1バイト文字以外をカットします。
    ''' </summary>
    Private Sub SingleByteTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' AlphaNumeric and HalfChar share this filter, and OnKeyPress screens neither, so both
        ' accept any character that is one byte in Shift-JIS, half-width katakana and symbols
        ' included.
        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim buf As String = ""

        Dim s As String

        For Each s In tb.Text
            If encode.GetByteCount(s) = 1 Then
                buf &= s
            End If
        Next

        If buf <> tb.Text Then
            Dim l As Integer = tb.SelectionStart - 1
            tb.Text = buf
            If 0 <= l Then
                tb.SelectionStart = l
            End If
        End If
    End Sub

    Private Sub ManualPatternTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim buf As String = ""

        Dim s As String

        For Each s In tb.Text
            ' An empty ManualPattern contains no character, so every character is removed.
            If Me.ManualPattern.Contains(s) Then
                buf &= s
            End If
        Next

        If buf <> tb.Text Then
            Dim l As Integer = tb.SelectionStart - 1
            tb.Text = buf
            If 0 <= l Then
                tb.SelectionStart = l
            End If
        End If
    End Sub

    ''' <summary>FormatStringプロパティを適用してTextをフォーマットします。</summary>
    Public Sub Format()
        ' Nothing happens when FormatString is empty or IsNumeric rejects the text. Unlike
        ' OnLeave, no clamp to MinValue..MaxValue is applied, and it runs for any InputTextType;
        ' the Text assignment still passes through the OnTextChanged filter.
        If Me.FormatString <> "" AndAlso IsNumeric(Me.Text) Then
            ' The sign is taken from the value before formatting, since a FormatString with
            ' literal text or a percent sign gives text that does not parse back.
            Dim val As Decimal = CDec(Me.Text)
            Me.Text = Me.GetFormattedString(val)
            _formattedValue = val
            If Me.InputTextType = TextType.Money Then
                If val < 0 Then
                    If Me.ForeColor <> Me.MinusColor Then _foreColor = Me.ForeColor
                    Me.ForeColor = Me.MinusColor
                Else
                    Me.ForeColor = _foreColor
                End If
            End If
        End If
    End Sub

End Class

Namespace My.Resources

    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        ''' <summary>
        ''' Created on first use by ResourceManager and reused afterwards.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Left as Nothing, lookups use the calling thread's CurrentUICulture.
        ''' </summary>
        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' Built on first access from the base name "Resources" in this assembly and
                ' cached.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the settings so that access to them is serialized across threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings 自動保存機能"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saves only if the application is configured to save settings on exit.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Double-checked under the lock so the Shutdown handler is attached exactly
                   ' once, however many callers reach Default.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Fensavex.Controls.My.MySettings
            Get
                ' Returns the shared instance, so the first access in a WindowsForms build also
                ' attaches the auto-save handler.
                Return Global.Fensavex.Controls.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
