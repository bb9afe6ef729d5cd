''' <summary>
''' Base window for the application's forms. KeyPreview is set in the constructor, so the form's
''' KeyPress and KeyDown handlers see keys before the focused control does.
''' </summary>
Public Class BaseForm
    Inherits System.Windows.Forms.Form

#Region "使用可能変数"
    Protected _hideOwner As Boolean = False
    ''' <summary>
    ''' 親ウィンドウのフラグを取得・設定します。
    ''' </summary>
    <System.ComponentModel.Category("BaseForm") _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("親ウィンドウを非表示にする場合はTrueを設定してください。")> _
    Public Property HideOwner() As Boolean
        Get
            Return _hideOwner
        End Get
        Set(ByVal value As Boolean)
            _hideOwner = value
        End Set
    End Property

    Public Enum OwnerPositions
        LeftTop
        Center
    End Enum
    Private _ownerPosition As OwnerPositions = OwnerPositions.Center
    ''' <summary>
    ''' 親ウィンドウを非表示にした場合の再表示ポジションを取得・設定します。
    ''' </summary>
    <System.ComponentModel.Category("BaseForm") _
    , System.ComponentModel.DefaultValue(OwnerPositions.Center) _
    , System.ComponentModel.Description("親フォームを再表示する際の位置を設定できます。")> _
    Public Property OwnerPosition() As OwnerPositions
        Get
            Return _ownerPosition
        End Get
        Set(ByVal value As OwnerPositions)
            _ownerPosition = value
        End Set
    End Property

#Region "編集されたかのフラグを操作する"
    Private _editedFlag As Boolean = False

    ''' <summary>
    ''' 編集されたフラグを設定します(Trueの時に、閉じる時に確認ダイアログが発生する)
    ''' </summary>
    ''' <value>編集されていればTrueを設定する</value>
    ''' <returns>編集されていればTrue</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' [2010/07/29]新規登録
    ''' </history>
    <System.ComponentModel.Browsable(False)> _
    Protected Property EditedFlag() As Boolean
        Get
            Return _editedFlag
        End Get
        Set(ByVal value As Boolean)
            _editedFlag = value
        End Set
    End Property

    Private _editedMessage As String = "内容が編集されています。" & vbLf & vbLf & "保存せずに画面を閉じてもよろしいですか？"

    ''' <summary>
    ''' 編集されている時に、閉じる前に表示する確認メッセージ
    ''' </summary>
    ''' <value>表示するメッセージを設定する</value>
    ''' <returns>表示するメッセージを返す</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' [2010/07/29]新規登録
    ''' </history>
    <System.ComponentModel.Browsable(False)> _
    Protected Property EditedMessage() As String
        Get
            Return _editedMessage
        End Get
        Set(ByVal value As String)
            _editedMessage = value
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' 初期化を InitializeComponent() 呼び出しの後で追加します。
        KeyPreview = True

        ' DoubleBuffered paints the form from an off-screen buffer, which reduces flicker when it
        ' redraws.
        DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' ロードイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2008/09/03
    ''' </history>
    Private Sub BaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' 表示イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2008/09/03
    ''' </history>
    Private Sub BaseForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '親子関係を現すために表示を一時的に最前にする
        Me.TopMost = True

        ' Owner is set only when the form is opened with Show(owner) or ShowDialog(owner). Without
        ' an owner, the icon is not copied and no window is hidden. Shown fires after the first
        ' display, so the owner is hidden only once this form is on screen.
        If Me.Owner IsNot Nothing Then
            Me.Icon = Me.Owner.Icon
            If Me.HideOwner = True Then
                Me.Owner.Hide()
            End If
        End If

        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' 編集されている場合は、閉じる前に確認ダイアログを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2009/05/28
    ''' </history>
    Private Sub BaseForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing asks for confirmation only when EditedFlag is True and EditedMessage is not
        ' empty. With an empty or Nothing message, an edited form closes without asking.
        If EditedFlag = True Then
            If String.IsNullOrEmpty(EditedMessage) = False Then
                ' Any answer other than Yes cancels the close, including closing the dialog
                ' itself.
                If MsgBox(EditedMessage, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                    ' キャンセル
                    e.Cancel = True
                    Return
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 開いた画面が閉じた時に再度親の画面を有効にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2008/09/03
    ''' </history>
    Private Sub BaseForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' This uses the same condition as the hide in Shown, so the owner that was hidden then is
        ' shown again here.
        If Me.Owner IsNot Nothing AndAlso Me.HideOwner = True Then
            Select Case Me.OwnerPosition
                Case OwnerPositions.LeftTop
                    Me.Owner.Left = Me.Left
                    Me.Owner.Top = Me.Top
                Case OwnerPositions.Center
                    ' This centers the owner over this form. "/" gives a Double, which is rounded
                    ' when assigned to the Integer position. Example: Left 100, width 400, owner
                    ' width 600 gives 100 + (400 - 600) / 2 = 0.
                    Me.Owner.Left = Me.Left + (Me.Width - Me.Owner.Width) / 2
                    Me.Owner.Top = Me.Top + (Me.Height - Me.Owner.Height) / 2
                    ' Only the left and top edges are clamped to 0, and only in the Center case.
                    ' The right and bottom edges are not checked.
                    If Me.Owner.Left < 0 Then
                        Me.Owner.Left = 0
                    End If
                    If Me.Owner.Top < 0 Then
                        Me.Owner.Top = 0
                    End If
            End Select

            ' Refresh repaints the owner at once after it becomes visible again.
            Me.Owner.Show()
            Me.Owner.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' EnterキーでTabキーの動作を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2008/09/03
    ''' </history>
    Private Sub BaseForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter (a carriage return) is replaced by a Tab keystroke, so focus follows the tab order.
        ' Handled keeps the Enter character from reaching the focused control.
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send("{TAB}")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' TextBox上でのCtrl+Aを全選択に対応する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' 新規作成 2009/05/28
    ''' </history>
    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' TypeOf also matches classes derived from TextBox. RichTextBox and MaskedTextBox derive
        ' from TextBoxBase, not TextBox, so they are not covered. Handled is not set, so the key
        ' still reaches the control.
        If e.Control = True AndAlso e.KeyCode = Keys.A AndAlso Me.ActiveControl IsNot Nothing AndAlso TypeOf (Me.ActiveControl) Is TextBox Then
            CType(Me.ActiveControl, TextBox).SelectAll()
        End If
    End Sub

End Class
