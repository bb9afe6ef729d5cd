<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarTextBox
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalendarTextBox))
        Me.txtDateTime = New System.Windows.Forms.TextBox()
        Me.btnShowCalendar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtDateTime
        '
        Me.txtDateTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDateTime.Location = New System.Drawing.Point(0, 2)
        Me.txtDateTime.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDateTime.Name = "txtDateTime"
        Me.txtDateTime.Size = New System.Drawing.Size(100, 19)
        Me.txtDateTime.TabIndex = 0
        '
        'btnShowCalendar
        '
        Me.btnShowCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowCalendar.BackgroundImage = CType(resources.GetObject("btnShowCalendar.BackgroundImage"), System.Drawing.Image)
        Me.btnShowCalendar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnShowCalendar.Location = New System.Drawing.Point(100, 0)
        Me.btnShowCalendar.Margin = New System.Windows.Forms.Padding(0)
        Me.btnShowCalendar.Name = "btnShowCalendar"
        Me.btnShowCalendar.Size = New System.Drawing.Size(35, 23)
        Me.btnShowCalendar.TabIndex = 2
        Me.btnShowCalendar.TabStop = False
        Me.btnShowCalendar.UseVisualStyleBackColor = True
        '
        'CalendarTextBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.btnShowCalendar)
        Me.Controls.Add(Me.txtDateTime)
        Me.MinimumSize = New System.Drawing.Size(0, 23)
        Me.Name = "CalendarTextBox"
        Me.Size = New System.Drawing.Size(135, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents btnShowCalendar As System.Windows.Forms.Button
    Private WithEvents txtDateTime As System.Windows.Forms.TextBox

End Class
