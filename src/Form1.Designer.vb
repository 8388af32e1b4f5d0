<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container()
        Me.btnSetPW = New System.Windows.Forms.Button()
        Me.LabelZIPFile = New System.Windows.Forms.Label()
        Me.LabelUSAGE = New System.Windows.Forms.Label()
        Me.btnGenPW = New System.Windows.Forms.Button()
        Me.TextPW1 = New System.Windows.Forms.TextBox()
        Me.btnPWCopy = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextPW2 = New System.Windows.Forms.TextBox()
        Me.chkMailer = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbPWLevel = New System.Windows.Forms.ComboBox()
        Me.txtPWPreset = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnSetPW
        '
        Me.btnSetPW.Location = New System.Drawing.Point(345, 139)
        Me.btnSetPW.Name = "btnSetPW"
        Me.btnSetPW.Size = New System.Drawing.Size(108, 23)
        Me.btnSetPW.TabIndex = 5
        Me.btnSetPW.Text = "実行"
        Me.ToolTip1.SetToolTip(Me.btnSetPW, "ファイルにパスワードを掛けます")
        Me.btnSetPW.UseVisualStyleBackColor = True
        '
        'LabelZIPFile
        '
        Me.LabelZIPFile.AutoSize = True
        Me.LabelZIPFile.Location = New System.Drawing.Point(53, 31)
        Me.LabelZIPFile.Name = "LabelZIPFile"
        Me.LabelZIPFile.Size = New System.Drawing.Size(0, 12)
        Me.LabelZIPFile.TabIndex = 0
        '
        'LabelUSAGE
        '
        Me.LabelUSAGE.AutoSize = True
        Me.LabelUSAGE.Location = New System.Drawing.Point(12, 9)
        Me.LabelUSAGE.Name = "LabelUSAGE"
        Me.LabelUSAGE.Size = New System.Drawing.Size(238, 12)
        Me.LabelUSAGE.TabIndex = 0
        Me.LabelUSAGE.Text = "パスワードを掛けたいファイルをドロップしてください。"
        '
        'btnGenPW
        '
        Me.btnGenPW.Location = New System.Drawing.Point(14, 55)
        Me.btnGenPW.Name = "btnGenPW"
        Me.btnGenPW.Size = New System.Drawing.Size(108, 26)
        Me.btnGenPW.TabIndex = 0
        Me.btnGenPW.Text = "パスワード作成"
        Me.ToolTip1.SetToolTip(Me.btnGenPW, "新しいパスワードを作ります")
        Me.btnGenPW.UseVisualStyleBackColor = True
        '
        'TextPW1
        '
        Me.TextPW1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextPW1.Location = New System.Drawing.Point(122, 87)
        Me.TextPW1.Name = "TextPW1"
        Me.TextPW1.Size = New System.Drawing.Size(331, 20)
        Me.TextPW1.TabIndex = 2
        '
        'btnPWCopy
        '
        Me.btnPWCopy.Location = New System.Drawing.Point(345, 56)
        Me.btnPWCopy.Name = "btnPWCopy"
        Me.btnPWCopy.Size = New System.Drawing.Size(108, 25)
        Me.btnPWCopy.TabIndex = 1
        Me.btnPWCopy.Text = "パスワードCopy"
        Me.ToolTip1.SetToolTip(Me.btnPWCopy, "パスワードを Clipboard にコピーします")
        Me.btnPWCopy.UseVisualStyleBackColor = True
        '
        'TextPW2
        '
        Me.TextPW2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextPW2.Location = New System.Drawing.Point(122, 113)
        Me.TextPW2.Name = "TextPW2"
        Me.TextPW2.Size = New System.Drawing.Size(331, 20)
        Me.TextPW2.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TextPW2, "指定しない場合、書き出しパスワードは設定されません")
        '
        'chkMailer
        '
        Me.chkMailer.AutoSize = True
        Me.chkMailer.Location = New System.Drawing.Point(255, 143)
        Me.chkMailer.Name = "chkMailer"
        Me.chkMailer.Size = New System.Drawing.Size(84, 16)
        Me.chkMailer.TabIndex = 4
        Me.chkMailer.Text = "メーラー起動"
        Me.ToolTip1.SetToolTip(Me.chkMailer, "ファイル送信用にメーラーを起動します")
        Me.chkMailer.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(53, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "読み取りPW"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "書き出しPW"
        '
        'cmbPWLevel
        '
        Me.cmbPWLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPWLevel.DropDownWidth = 150
        Me.cmbPWLevel.FormattingEnabled = True
        Me.cmbPWLevel.Items.AddRange(New Object() {"推奨", "日付  (文字列＋日付)", "固定  (非推奨です)"})
        Me.cmbPWLevel.Location = New System.Drawing.Point(14, 141)
        Me.cmbPWLevel.Name = "cmbPWLevel"
        Me.cmbPWLevel.Size = New System.Drawing.Size(50, 20)
        Me.cmbPWLevel.TabIndex = 6
        Me.cmbPWLevel.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmbPWLevel, "パスワードの作成基準の変更")
        '
        'txtPWPreset
        '
        Me.txtPWPreset.Location = New System.Drawing.Point(70, 141)
        Me.txtPWPreset.Name = "txtPWPreset"
        Me.txtPWPreset.Size = New System.Drawing.Size(111, 19)
        Me.txtPWPreset.TabIndex = 7
        Me.txtPWPreset.TabStop = False
        '
        'Form1
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 168)
        Me.Controls.Add(Me.txtPWPreset)
        Me.Controls.Add(Me.cmbPWLevel)
        Me.Controls.Add(Me.chkMailer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPWCopy)
        Me.Controls.Add(Me.TextPW2)
        Me.Controls.Add(Me.TextPW1)
        Me.Controls.Add(Me.btnGenPW)
        Me.Controls.Add(Me.LabelUSAGE)
        Me.Controls.Add(Me.LabelZIPFile)
        Me.Controls.Add(Me.btnSetPW)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "パスワードセット"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSetPW As System.Windows.Forms.Button
    Friend WithEvents LabelZIPFile As System.Windows.Forms.Label
    Friend WithEvents LabelUSAGE As System.Windows.Forms.Label
    Friend WithEvents btnGenPW As System.Windows.Forms.Button
    Friend WithEvents TextPW1 As System.Windows.Forms.TextBox
    Friend WithEvents btnPWCopy As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TextPW2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkMailer As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPWLevel As System.Windows.Forms.ComboBox
    Friend WithEvents txtPWPreset As System.Windows.Forms.TextBox

End Class
