<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupForm
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.labelWaitTime = New System.Windows.Forms.Label
        Me.textBoxWaitTime = New System.Windows.Forms.TextBox
        Me.labelRingCount = New System.Windows.Forms.Label
        Me.textBoxRingCount = New System.Windows.Forms.TextBox
        Me.labelWaitNuc = New System.Windows.Forms.Label
        Me.textBoxWaitNuc = New System.Windows.Forms.TextBox
        Me.checkBoxAutoNuc = New System.Windows.Forms.CheckBox
        Me.checkBoxColorAuto = New System.Windows.Forms.CheckBox
        Me.labelColorMin = New System.Windows.Forms.Label
        Me.textBoxColorMin = New System.Windows.Forms.TextBox
        Me.labelColorMax = New System.Windows.Forms.Label
        Me.textBoxColorMax = New System.Windows.Forms.TextBox
        Me.labelRange = New System.Windows.Forms.Label
        Me.comboBoxRange = New System.Windows.Forms.ComboBox
        Me.checkBoxShowMirror = New System.Windows.Forms.CheckBox
        Me.checkBoxDataMirror = New System.Windows.Forms.CheckBox
        Me.buttonNuc = New System.Windows.Forms.Button
        Me.buttonOK = New System.Windows.Forms.Button
        Me.buttonClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labelWaitTime
        '
        Me.labelWaitTime.Location = New System.Drawing.Point(24, 19)
        Me.labelWaitTime.Name = "labelWaitTime"
        Me.labelWaitTime.Size = New System.Drawing.Size(128, 16)
        Me.labelWaitTime.TabIndex = 0
        Me.labelWaitTime.Text = "待ち時間(ms)"
        '
        'textBoxWaitTime
        '
        Me.textBoxWaitTime.Location = New System.Drawing.Point(160, 16)
        Me.textBoxWaitTime.Name = "textBoxWaitTime"
        Me.textBoxWaitTime.Size = New System.Drawing.Size(104, 19)
        Me.textBoxWaitTime.TabIndex = 1
        '
        'labelRingCount
        '
        Me.labelRingCount.Location = New System.Drawing.Point(24, 47)
        Me.labelRingCount.Name = "labelRingCount"
        Me.labelRingCount.Size = New System.Drawing.Size(128, 16)
        Me.labelRingCount.TabIndex = 2
        Me.labelRingCount.Text = "リングバッファ数"
        '
        'textBoxRingCount
        '
        Me.textBoxRingCount.Location = New System.Drawing.Point(160, 44)
        Me.textBoxRingCount.Name = "textBoxRingCount"
        Me.textBoxRingCount.Size = New System.Drawing.Size(104, 19)
        Me.textBoxRingCount.TabIndex = 3
        '
        'labelWaitNuc
        '
        Me.labelWaitNuc.Location = New System.Drawing.Point(24, 75)
        Me.labelWaitNuc.Name = "labelWaitNuc"
        Me.labelWaitNuc.Size = New System.Drawing.Size(128, 16)
        Me.labelWaitNuc.TabIndex = 4
        Me.labelWaitNuc.Text = "NUC間隔"
        '
        'textBoxWaitNuc
        '
        Me.textBoxWaitNuc.Location = New System.Drawing.Point(160, 72)
        Me.textBoxWaitNuc.Name = "textBoxWaitNuc"
        Me.textBoxWaitNuc.Size = New System.Drawing.Size(104, 19)
        Me.textBoxWaitNuc.TabIndex = 5
        '
        'checkBoxAutoNuc
        '
        Me.checkBoxAutoNuc.Location = New System.Drawing.Point(24, 100)
        Me.checkBoxAutoNuc.Name = "checkBoxAutoNuc"
        Me.checkBoxAutoNuc.Size = New System.Drawing.Size(200, 20)
        Me.checkBoxAutoNuc.TabIndex = 6
        Me.checkBoxAutoNuc.Text = "自動NUC"
        '
        'checkBoxColorAuto
        '
        Me.checkBoxColorAuto.Location = New System.Drawing.Point(24, 128)
        Me.checkBoxColorAuto.Name = "checkBoxColorAuto"
        Me.checkBoxColorAuto.Size = New System.Drawing.Size(200, 20)
        Me.checkBoxColorAuto.TabIndex = 7
        Me.checkBoxColorAuto.Text = "表示範囲の自動調整"
        '
        'labelColorMin
        '
        Me.labelColorMin.Location = New System.Drawing.Point(24, 159)
        Me.labelColorMin.Name = "labelColorMin"
        Me.labelColorMin.Size = New System.Drawing.Size(128, 16)
        Me.labelColorMin.TabIndex = 8
        Me.labelColorMin.Text = "表示範囲の最小値"
        '
        'textBoxColorMin
        '
        Me.textBoxColorMin.Location = New System.Drawing.Point(160, 156)
        Me.textBoxColorMin.Name = "textBoxColorMin"
        Me.textBoxColorMin.Size = New System.Drawing.Size(104, 19)
        Me.textBoxColorMin.TabIndex = 9
        '
        'labelColorMax
        '
        Me.labelColorMax.Location = New System.Drawing.Point(24, 187)
        Me.labelColorMax.Name = "labelColorMax"
        Me.labelColorMax.Size = New System.Drawing.Size(128, 16)
        Me.labelColorMax.TabIndex = 10
        Me.labelColorMax.Text = "表示範囲の最大値"
        '
        'textBoxColorMax
        '
        Me.textBoxColorMax.Location = New System.Drawing.Point(160, 184)
        Me.textBoxColorMax.Name = "textBoxColorMax"
        Me.textBoxColorMax.Size = New System.Drawing.Size(104, 19)
        Me.textBoxColorMax.TabIndex = 11
        '
        'labelRange
        '
        Me.labelRange.Location = New System.Drawing.Point(24, 215)
        Me.labelRange.Name = "labelRange"
        Me.labelRange.Size = New System.Drawing.Size(128, 16)
        Me.labelRange.TabIndex = 12
        Me.labelRange.Text = "温度レンジ"
        '
        'comboBoxRange
        '
        Me.comboBoxRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxRange.Location = New System.Drawing.Point(160, 212)
        Me.comboBoxRange.Name = "comboBoxRange"
        Me.comboBoxRange.Size = New System.Drawing.Size(104, 20)
        Me.comboBoxRange.TabIndex = 13
        '
        'checkBoxShowMirror
        '
        Me.checkBoxShowMirror.Location = New System.Drawing.Point(24, 240)
        Me.checkBoxShowMirror.Name = "checkBoxShowMirror"
        Me.checkBoxShowMirror.Size = New System.Drawing.Size(200, 20)
        Me.checkBoxShowMirror.TabIndex = 14
        Me.checkBoxShowMirror.Text = "表示の左右反転"
        '
        'checkBoxDataMirror
        '
        Me.checkBoxDataMirror.Location = New System.Drawing.Point(24, 268)
        Me.checkBoxDataMirror.Name = "checkBoxDataMirror"
        Me.checkBoxDataMirror.Size = New System.Drawing.Size(200, 20)
        Me.checkBoxDataMirror.TabIndex = 15
        Me.checkBoxDataMirror.Text = "データの左右反転"
        '
        'buttonNuc
        '
        Me.buttonNuc.Location = New System.Drawing.Point(280, 100)
        Me.buttonNuc.Name = "buttonNuc"
        Me.buttonNuc.Size = New System.Drawing.Size(96, 32)
        Me.buttonNuc.TabIndex = 16
        Me.buttonNuc.Text = "NUC実行"
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(160, 304)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(104, 32)
        Me.buttonOK.TabIndex = 17
        Me.buttonOK.Text = "設定"
        '
        'buttonClose
        '
        Me.buttonClose.Location = New System.Drawing.Point(280, 304)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(96, 32)
        Me.buttonClose.TabIndex = 18
        Me.buttonClose.Text = "閉じる"
        '
        'SetupForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(400, 352)
        Me.Controls.Add(Me.labelWaitTime)
        Me.Controls.Add(Me.textBoxWaitTime)
        Me.Controls.Add(Me.labelRingCount)
        Me.Controls.Add(Me.textBoxRingCount)
        Me.Controls.Add(Me.labelWaitNuc)
        Me.Controls.Add(Me.textBoxWaitNuc)
        Me.Controls.Add(Me.checkBoxAutoNuc)
        Me.Controls.Add(Me.checkBoxColorAuto)
        Me.Controls.Add(Me.labelColorMin)
        Me.Controls.Add(Me.textBoxColorMin)
        Me.Controls.Add(Me.labelColorMax)
        Me.Controls.Add(Me.textBoxColorMax)
        Me.Controls.Add(Me.labelRange)
        Me.Controls.Add(Me.comboBoxRange)
        Me.Controls.Add(Me.checkBoxShowMirror)
        Me.Controls.Add(Me.checkBoxDataMirror)
        Me.Controls.Add(Me.buttonNuc)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonClose)
        Me.Name = "SetupForm"
        Me.ShowInTaskbar = False
        Me.Text = "カメラ設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labelWaitTime As System.Windows.Forms.Label
    Friend WithEvents textBoxWaitTime As System.Windows.Forms.TextBox
    Friend WithEvents labelRingCount As System.Windows.Forms.Label
    Friend WithEvents textBoxRingCount As System.Windows.Forms.TextBox
    Friend WithEvents labelWaitNuc As System.Windows.Forms.Label
    Friend WithEvents textBoxWaitNuc As System.Windows.Forms.TextBox
    Friend WithEvents checkBoxAutoNuc As System.Windows.Forms.CheckBox
    Friend WithEvents checkBoxColorAuto As System.Windows.Forms.CheckBox
    Friend WithEvents labelColorMin As System.Windows.Forms.Label
    Friend WithEvents textBoxColorMin As System.Windows.Forms.TextBox
    Friend WithEvents labelColorMax As System.Windows.Forms.Label
    Friend WithEvents textBoxColorMax As System.Windows.Forms.TextBox
    Friend WithEvents labelRange As System.Windows.Forms.Label
    Friend WithEvents comboBoxRange As System.Windows.Forms.ComboBox
    Friend WithEvents checkBoxShowMirror As System.Windows.Forms.CheckBox
    Friend WithEvents checkBoxDataMirror As System.Windows.Forms.CheckBox
    Friend WithEvents buttonNuc As System.Windows.Forms.Button
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents buttonClose As System.Windows.Forms.Button
End Class
