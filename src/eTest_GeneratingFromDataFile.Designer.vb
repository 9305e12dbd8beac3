<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class eTest_GeneratingFromDataFile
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
        Me.TextDevice = New System.Windows.Forms.TextBox()
        Me.ButtonInit = New System.Windows.Forms.Button()
        Me.ButtonInputData = New System.Windows.Forms.Button()
        Me.ButtonStart = New System.Windows.Forms.Button()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckRepeat = New System.Windows.Forms.CheckBox()
        Me.ComboRange = New System.Windows.Forms.ComboBox()
        Me.TextClock = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelRepeat = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextInf = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "デバイス名"
        '
        'TextDevice
        '
        Me.TextDevice.Location = New System.Drawing.Point(83, 27)
        Me.TextDevice.Name = "TextDevice"
        Me.TextDevice.Size = New System.Drawing.Size(61, 19)
        Me.TextDevice.TabIndex = 1
        Me.TextDevice.Text = "AIO000"
        '
        'ButtonInit
        '
        Me.ButtonInit.Location = New System.Drawing.Point(24, 57)
        Me.ButtonInit.Name = "ButtonInit"
        Me.ButtonInit.Size = New System.Drawing.Size(120, 25)
        Me.ButtonInit.TabIndex = 2
        Me.ButtonInit.Text = "初期化処理"
        Me.ButtonInit.UseVisualStyleBackColor = True
        '
        'ButtonInputData
        '
        Me.ButtonInputData.Location = New System.Drawing.Point(24, 88)
        Me.ButtonInputData.Name = "ButtonInputData"
        Me.ButtonInputData.Size = New System.Drawing.Size(120, 25)
        Me.ButtonInputData.TabIndex = 3
        Me.ButtonInputData.Text = "波形データ読み込み"
        Me.ButtonInputData.UseVisualStyleBackColor = True
        '
        'ButtonStart
        '
        Me.ButtonStart.Location = New System.Drawing.Point(24, 119)
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.Size = New System.Drawing.Size(120, 25)
        Me.ButtonStart.TabIndex = 4
        Me.ButtonStart.Text = "出力開始"
        Me.ButtonStart.UseVisualStyleBackColor = True
        '
        'ButtonStop
        '
        Me.ButtonStop.Location = New System.Drawing.Point(24, 150)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(120, 25)
        Me.ButtonStop.TabIndex = 5
        Me.ButtonStop.Text = "出力停止"
        Me.ButtonStop.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(24, 181)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(120, 25)
        Me.ButtonExit.TabIndex = 6
        Me.ButtonExit.Text = "終了"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CheckRepeat)
        Me.GroupBox1.Controls.Add(Me.ComboRange)
        Me.GroupBox1.Controls.Add(Me.TextClock)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(175, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(263, 128)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DAボード設定"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(208, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "usec"
        '
        'CheckRepeat
        '
        Me.CheckRepeat.AutoSize = True
        Me.CheckRepeat.Location = New System.Drawing.Point(25, 93)
        Me.CheckRepeat.Name = "CheckRepeat"
        Me.CheckRepeat.Size = New System.Drawing.Size(123, 16)
        Me.CheckRepeat.TabIndex = 4
        Me.CheckRepeat.Text = "波形出力を繰り返す"
        Me.CheckRepeat.UseVisualStyleBackColor = True
        '
        'ComboRange
        '
        Me.ComboRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRange.FormattingEnabled = True
        Me.ComboRange.Location = New System.Drawing.Point(111, 59)
        Me.ComboRange.Name = "ComboRange"
        Me.ComboRange.Size = New System.Drawing.Size(121, 20)
        Me.ComboRange.TabIndex = 3
        '
        'TextClock
        '
        Me.TextClock.Location = New System.Drawing.Point(111, 28)
        Me.TextClock.Name = "TextClock"
        Me.TextClock.Size = New System.Drawing.Size(76, 19)
        Me.TextClock.TabIndex = 2
        Me.TextClock.Text = "1000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "出力レンジ"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "クロック周期"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(173, 194)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "出力波形数"
        '
        'LabelRepeat
        '
        Me.LabelRepeat.AutoSize = True
        Me.LabelRepeat.Location = New System.Drawing.Point(312, 194)
        Me.LabelRepeat.Name = "LabelRepeat"
        Me.LabelRepeat.Size = New System.Drawing.Size(11, 12)
        Me.LabelRepeat.TabIndex = 9
        Me.LabelRepeat.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(383, 194)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "回"
        '
        'TextInf
        '
        Me.TextInf.Location = New System.Drawing.Point(24, 230)
        Me.TextInf.Multiline = True
        Me.TextInf.Name = "TextInf"
        Me.TextInf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextInf.Size = New System.Drawing.Size(414, 92)
        Me.TextInf.TabIndex = 11
        '
        'eTest_GeneratingFromDataFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(462, 336)
        Me.Controls.Add(Me.TextInf)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LabelRepeat)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.ButtonStop)
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.ButtonInputData)
        Me.Controls.Add(Me.ButtonInit)
        Me.Controls.Add(Me.TextDevice)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.Name = "eTest_GeneratingFromDataFile"
        Me.Text = "波形データファイルの読み込みと出力"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextDevice As System.Windows.Forms.TextBox
    Friend WithEvents ButtonInit As System.Windows.Forms.Button
    Friend WithEvents ButtonInputData As System.Windows.Forms.Button
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckRepeat As System.Windows.Forms.CheckBox
    Friend WithEvents ComboRange As System.Windows.Forms.ComboBox
    Friend WithEvents TextClock As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelRepeat As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextInf As System.Windows.Forms.TextBox

End Class
