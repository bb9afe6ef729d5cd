<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateTimeTextBox
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DateTimeTextBox))
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.btnShowCalendar = New System.Windows.Forms.Button()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'dtpDate
        '
        Me.dtpDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpDate.Location = New System.Drawing.Point(0, 2)
        Me.dtpDate.Margin = New System.Windows.Forms.Padding(0)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(100, 19)
        Me.dtpDate.TabIndex = 2
        Me.dtpDate.TabStop = False
        '
        'btnShowCalendar
        '
        Me.btnShowCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowCalendar.AutoSize = True
        Me.btnShowCalendar.BackgroundImage = CType(resources.GetObject("btnShowCalendar.BackgroundImage"), System.Drawing.Image)
        Me.btnShowCalendar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnShowCalendar.Location = New System.Drawing.Point(100, 0)
        Me.btnShowCalendar.Name = "btnShowCalendar"
        Me.btnShowCalendar.Size = New System.Drawing.Size(35, 23)
        Me.btnShowCalendar.TabIndex = 1
        Me.btnShowCalendar.TabStop = False
        Me.btnShowCalendar.UseVisualStyleBackColor = True
        '
        'txtDate
        '
        Me.txtDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDate.Location = New System.Drawing.Point(0, 2)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(100, 19)
        Me.txtDate.TabIndex = 0
        '
        'DateTimeTextBox
        '
        Me.Controls.Add(Me.btnShowCalendar)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.dtpDate)
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Name = "DateTimeTextBox"
        Me.Size = New System.Drawing.Size(137, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Private WithEvents btnShowCalendar As System.Windows.Forms.Button
    Friend WithEvents txtDate As TextBox
End Class
