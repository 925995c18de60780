<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecordForm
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
        Me.textBoxAvi = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.buttonClose = New System.Windows.Forms.Button
        Me.buttonRec = New System.Windows.Forms.Button
        Me.comboBoxRec = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'textBoxAvi
        '
        Me.textBoxAvi.Enabled = False
        Me.textBoxAvi.Location = New System.Drawing.Point(96, 64)
        Me.textBoxAvi.Name = "textBoxAvi"
        Me.textBoxAvi.Size = New System.Drawing.Size(88, 19)
        Me.textBoxAvi.TabIndex = 11
        Me.textBoxAvi.Text = ""
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(24, 64)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(64, 32)
        Me.label2.TabIndex = 10
        Me.label2.Text = "ＡＶＩの保存サイズ"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(24, 32)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 9
        Me.label1.Text = "保存形式"
        '
        'buttonClose
        '
        Me.buttonClose.Location = New System.Drawing.Point(240, 104)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(96, 32)
        Me.buttonClose.TabIndex = 8
        Me.buttonClose.Text = "閉じる"
        '
        'buttonRec
        '
        Me.buttonRec.Location = New System.Drawing.Point(96, 104)
        Me.buttonRec.Name = "buttonRec"
        Me.buttonRec.Size = New System.Drawing.Size(104, 32)
        Me.buttonRec.TabIndex = 7
        Me.buttonRec.Text = "録画"
        '
        'comboBoxRec
        '
        Me.comboBoxRec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxRec.ItemHeight = 12
        Me.comboBoxRec.Location = New System.Drawing.Point(88, 24)
        Me.comboBoxRec.Name = "comboBoxRec"
        Me.comboBoxRec.Size = New System.Drawing.Size(288, 20)
        Me.comboBoxRec.TabIndex = 6
        '
        'RecordForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(400, 157)
        Me.Controls.Add(Me.textBoxAvi)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonRec)
        Me.Controls.Add(Me.comboBoxRec)
        Me.Name = "RecordForm"
        Me.ShowInTaskbar = False
        Me.Text = "RecordForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents textBoxAvi As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents buttonClose As System.Windows.Forms.Button
    Friend WithEvents buttonRec As System.Windows.Forms.Button
    Friend WithEvents comboBoxRec As System.Windows.Forms.ComboBox
End Class
