<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLicense
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelText = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxCode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownYear = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownMonth = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownDay = New System.Windows.Forms.NumericUpDown()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        CType(Me.NumericUpDownYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelText
        '
        Me.LabelText.AutoSize = True
        Me.LabelText.Location = New System.Drawing.Point(12, 12)
        Me.LabelText.Name = "LabelText"
        Me.LabelText.TabIndex = 0
        Me.LabelText.Text = "ライセンスキーを入力してください。"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ライセンスキー"
        '
        'TextBoxCode
        '
        Me.TextBoxCode.Location = New System.Drawing.Point(110, 37)
        Me.TextBoxCode.Name = "TextBoxCode"
        Me.TextBoxCode.Size = New System.Drawing.Size(240, 19)
        Me.TextBoxCode.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "誕生日(年/月/日)"
        '
        'NumericUpDownYear
        '
        Me.NumericUpDownYear.Location = New System.Drawing.Point(110, 66)
        Me.NumericUpDownYear.Name = "NumericUpDownYear"
        Me.NumericUpDownYear.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDownYear.Size = New System.Drawing.Size(60, 19)
        Me.NumericUpDownYear.TabIndex = 4
        '
        'NumericUpDownMonth
        '
        Me.NumericUpDownMonth.Location = New System.Drawing.Point(176, 66)
        Me.NumericUpDownMonth.Name = "NumericUpDownMonth"
        Me.NumericUpDownMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumericUpDownMonth.Size = New System.Drawing.Size(45, 19)
        Me.NumericUpDownMonth.TabIndex = 5
        '
        'NumericUpDownDay
        '
        Me.NumericUpDownDay.Location = New System.Drawing.Point(227, 66)
        Me.NumericUpDownDay.Name = "NumericUpDownDay"
        Me.NumericUpDownDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericUpDownDay.Size = New System.Drawing.Size(45, 19)
        Me.NumericUpDownDay.TabIndex = 6
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(194, 100)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(275, 100)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "キャンセル"
        '
        'FormLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(362, 135)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ライセンス認証"
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.NumericUpDownDay)
        Me.Controls.Add(Me.NumericUpDownMonth)
        Me.Controls.Add(Me.NumericUpDownYear)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelText)
        Me.Name = "FormLicense"
        CType(Me.NumericUpDownYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelText As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDownDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

End Class
