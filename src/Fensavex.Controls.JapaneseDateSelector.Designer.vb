<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JapaneseDateSelector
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
        Me.cmbEra = New System.Windows.Forms.ComboBox
        Me.lblYear = New System.Windows.Forms.Label
        Me.lblMonth = New System.Windows.Forms.Label
        Me.lblDay = New System.Windows.Forms.Label
        Me.cmbYear = New System.Windows.Forms.ComboBox
        Me.cmbMonth = New System.Windows.Forms.ComboBox
        Me.cmbDay = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cmbEra
        '
        Me.cmbEra.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbEra.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEra.FormattingEnabled = True
        Me.cmbEra.Location = New System.Drawing.Point(3, 6)
        Me.cmbEra.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbEra.Name = "cmbEra"
        Me.cmbEra.Size = New System.Drawing.Size(50, 20)
        Me.cmbEra.TabIndex = 0
        '
        'lblYear
        '
        Me.lblYear.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblYear.Location = New System.Drawing.Point(87, 7)
        Me.lblYear.Margin = New System.Windows.Forms.Padding(0)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(17, 19)
        Me.lblYear.TabIndex = 2
        Me.lblYear.Text = "年"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMonth
        '
        Me.lblMonth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMonth.Location = New System.Drawing.Point(138, 7)
        Me.lblMonth.Margin = New System.Windows.Forms.Padding(0)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(17, 19)
        Me.lblMonth.TabIndex = 4
        Me.lblMonth.Text = "月"
        Me.lblMonth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDay
        '
        Me.lblDay.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDay.Location = New System.Drawing.Point(189, 7)
        Me.lblDay.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(17, 19)
        Me.lblDay.TabIndex = 6
        Me.lblDay.Text = "日"
        Me.lblDay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbYear
        '
        Me.cmbYear.FormattingEnabled = True
        Me.cmbYear.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbYear.Location = New System.Drawing.Point(53, 4)
        Me.cmbYear.MaxLength = 2
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Size = New System.Drawing.Size(34, 20)
        Me.cmbYear.TabIndex = 1
        Me.cmbYear.Text = "99"
        '
        'cmbMonth
        '
        Me.cmbMonth.FormattingEnabled = True
        Me.cmbMonth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbMonth.Location = New System.Drawing.Point(104, 5)
        Me.cmbMonth.MaxLength = 2
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(34, 20)
        Me.cmbMonth.TabIndex = 3
        Me.cmbMonth.Text = "99"
        '
        'cmbDay
        '
        Me.cmbDay.FormattingEnabled = True
        Me.cmbDay.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.cmbDay.Location = New System.Drawing.Point(155, 6)
        Me.cmbDay.MaxLength = 2
        Me.cmbDay.Name = "cmbDay"
        Me.cmbDay.Size = New System.Drawing.Size(34, 20)
        Me.cmbDay.TabIndex = 5
        Me.cmbDay.Text = "99"
        '
        'JapaneseDateSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.cmbDay)
        Me.Controls.Add(Me.cmbMonth)
        Me.Controls.Add(Me.cmbYear)
        Me.Controls.Add(Me.lblDay)
        Me.Controls.Add(Me.lblMonth)
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me.cmbEra)
        Me.Name = "JapaneseDateSelector"
        Me.Size = New System.Drawing.Size(206, 29)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbEra As System.Windows.Forms.ComboBox
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDay As System.Windows.Forms.ComboBox

End Class
