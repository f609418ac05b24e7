<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxFilePath = New System.Windows.Forms.TextBox()
        Me.CheckBoxIsAddUrlList = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsUnique = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownKaisou = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDownDocumentReadTimer = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxShowProcessEndMessage = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDebugMode2 = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        CType(Me.NumericUpDownKaisou, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDocumentReadTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "キーワードファイル"
        '
        'TextBoxFilePath
        '
        Me.TextBoxFilePath.Location = New System.Drawing.Point(130, 12)
        Me.TextBoxFilePath.Name = "TextBoxFilePath"
        Me.TextBoxFilePath.Size = New System.Drawing.Size(300, 19)
        Me.TextBoxFilePath.TabIndex = 1
        '
        'CheckBoxIsAddUrlList
        '
        Me.CheckBoxIsAddUrlList.AutoSize = True
        Me.CheckBoxIsAddUrlList.Location = New System.Drawing.Point(130, 40)
        Me.CheckBoxIsAddUrlList.Name = "CheckBoxIsAddUrlList"
        Me.CheckBoxIsAddUrlList.TabIndex = 2
        Me.CheckBoxIsAddUrlList.Text = "ファイルにあるキーワードに追加する"
        '
        'CheckBoxIsUnique
        '
        Me.CheckBoxIsUnique.AutoSize = True
        Me.CheckBoxIsUnique.Location = New System.Drawing.Point(130, 62)
        Me.CheckBoxIsUnique.Name = "CheckBoxIsUnique"
        Me.CheckBoxIsUnique.TabIndex = 3
        Me.CheckBoxIsUnique.Text = "ファイルにあるキーワードは追加しない"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "関連検索の階層数"
        '
        'NumericUpDownKaisou
        '
        Me.NumericUpDownKaisou.Location = New System.Drawing.Point(130, 86)
        Me.NumericUpDownKaisou.Name = "NumericUpDownKaisou"
        Me.NumericUpDownKaisou.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownKaisou.Size = New System.Drawing.Size(60, 19)
        Me.NumericUpDownKaisou.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 114)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "読み込み待ち(ミリ秒)"
        '
        'NumericUpDownDocumentReadTimer
        '
        Me.NumericUpDownDocumentReadTimer.Location = New System.Drawing.Point(130, 112)
        Me.NumericUpDownDocumentReadTimer.Name = "NumericUpDownDocumentReadTimer"
        Me.NumericUpDownDocumentReadTimer.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownDocumentReadTimer.Maximum = New Decimal(New Integer() {60000, 0, 0, 0})
        Me.NumericUpDownDocumentReadTimer.Size = New System.Drawing.Size(80, 19)
        Me.NumericUpDownDocumentReadTimer.TabIndex = 7
        '
        'CheckBoxShowProcessEndMessage
        '
        Me.CheckBoxShowProcessEndMessage.AutoSize = True
        Me.CheckBoxShowProcessEndMessage.Location = New System.Drawing.Point(130, 140)
        Me.CheckBoxShowProcessEndMessage.Name = "CheckBoxShowProcessEndMessage"
        Me.CheckBoxShowProcessEndMessage.TabIndex = 8
        Me.CheckBoxShowProcessEndMessage.Text = "終了時にメッセージを表示する"
        '
        'CheckBoxDebugMode2
        '
        Me.CheckBoxDebugMode2.AutoSize = True
        Me.CheckBoxDebugMode2.Location = New System.Drawing.Point(130, 162)
        Me.CheckBoxDebugMode2.Name = "CheckBoxDebugMode2"
        Me.CheckBoxDebugMode2.TabIndex = 9
        Me.CheckBoxDebugMode2.Text = "検索したキーワードも<>付きで出力する"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(274, 194)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 10
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(355, 194)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "キャンセル"
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(442, 229)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "設定変更"
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.CheckBoxDebugMode2)
        Me.Controls.Add(Me.CheckBoxShowProcessEndMessage)
        Me.Controls.Add(Me.NumericUpDownDocumentReadTimer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDownKaisou)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CheckBoxIsUnique)
        Me.Controls.Add(Me.CheckBoxIsAddUrlList)
        Me.Controls.Add(Me.TextBoxFilePath)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form2"
        CType(Me.NumericUpDownKaisou, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDocumentReadTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilePath As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxIsAddUrlList As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxIsUnique As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownKaisou As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDocumentReadTimer As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxShowProcessEndMessage As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDebugMode2 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

End Class
