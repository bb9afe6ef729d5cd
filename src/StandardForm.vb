' Serves as a base dialog form: Enter moves focus as Tab does, Ctrl+A selects all in a focused
' TextBox, and keys registered in ShortCutControl open a combo box, click a button or focus a
' grid. KeyPreview lets the form see keys before its controls. With HideOwner set, the owner
' becomes transparent once this form is shown and, on closing, is re-centred over it, kept off
' negative coordinates and made opaque again.
Imports System.Windows.Forms

Public Class StandardForm
    Inherits Form

    Private _shortCutControl As Dictionary(Of Keys, Control)
    Public Property ShortCutControl() As Dictionary(Of Keys, Control)
        Get
            Return _shortCutControl
        End Get
        Set(ByVal value As Dictionary(Of Keys, Control))
            _shortCutControl = value
        End Set
    End Property
    Private _hideOwner As Boolean = False
    <System.ComponentModel.Description("親ウィンドウを非表示にする場合はTrueを設定してください。"), _
    System.ComponentModel.Category("動作"), _
    System.ComponentModel.DefaultValue(False)> _
    Public Property HideOwner() As Boolean
        Get
            Return _hideOwner
        End Get
        Set(value As Boolean)
            _hideOwner = value
        End Set
    End Property
    ''' <summary>
    ''' Shadowed so the designer default reads False, matching what the constructor sets.
    ''' </summary>
    <System.ComponentModel.Category("ウィンドウ スタイル"), System.ComponentModel.DefaultValue(False)> _
    Public Shadows Property ShowInTaskbar() As Boolean
        Get
            Return MyBase.ShowInTaskbar
        End Get
        Set(value As Boolean)
            MyBase.ShowInTaskbar = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' OnKeyDown calls ContainsKey on this dictionary, so it must stay non-Nothing; keys are
        ' matched on KeyData, e.g. Keys.Control Or Keys.S.
        ShortCutControl = New Dictionary(Of Keys, Control)
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' KeyPreview makes this run before the focused control, so Enter never reaches it and
        ' becomes a Tab keystroke.
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Control AndAlso e.KeyCode = Keys.A Then
            If Me.ActiveControl IsNot Nothing AndAlso TypeOf Me.ActiveControl Is TextBox Then
                CType(Me.ActiveControl, TextBox).SelectAll()
            End If
        End If
        If ShortCutControl.ContainsKey(e.KeyData) Then
            Dim target As Control = ShortCutControl.Item(e.KeyData)
            Select Case True
                Case TypeOf target Is ComboBox
                    target.Focus()
                    DirectCast(target, ComboBox).DroppedDown = True
                Case TypeOf target Is Button
                    DirectCast(target, Button).PerformClick()
                Case TypeOf target Is DataGridView
                    target.Focus()
                    target.Select()
            End Select
            ' A registered key bound to any other control type does nothing, yet is still marked
            ' handled and skips the base handler.
            e.Handled = True
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub

    Private Sub StandardForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Me.Owner IsNot Nothing Then
            Me.Icon = Me.Owner.Icon
        End If
    End Sub

    ''' <summary>親ウィンドウを透明にします。</summary>
    Private Sub StandardForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Me.Owner IsNot Nothing AndAlso _hideOwner Then
            ' Opacity 0 only makes the owner transparent; it stays open and in place.
            Me.Owner.Opacity = 0.0
            Me.Owner.Refresh()
        End If
    End Sub

    ''' <summary>親ウィンドウを不透明にします。</summary>
    Private Sub StandardForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.Owner IsNot Nothing AndAlso _hideOwner Then
            ' Centres the owner on this form. A form at Left 100 and 400 wide with an 800-wide
            ' owner gives 100 + (400 - 800) / 2 = -100, which the check below raises to 0.
            Me.Owner.Left = Me.Left + (Me.Width - Me.Owner.Width) / 2
            Me.Owner.Top = Me.Top + (Me.Height - Me.Owner.Height) / 2
            If Me.Owner.Left < 0 Then
                Me.Owner.Left = 0
            End If
            If Me.Owner.Top < 0 Then
                Me.Owner.Top = 0
            End If
            Me.Owner.Opacity = 1.0
            Me.Owner.Refresh()
        End If
    End Sub
End Class
