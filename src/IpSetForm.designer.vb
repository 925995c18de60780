<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IpSetForm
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
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.textBoxIp_1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.textBoxIp_2 = New System.Windows.Forms.TextBox()
        Me.textBoxIp_3 = New System.Windows.Forms.TextBox()
        Me.textBoxIp_4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.textBoxMac_1 = New System.Windows.Forms.TextBox()
        Me.textBoxMac_2 = New System.Windows.Forms.TextBox()
        Me.textBoxMac_3 = New System.Windows.Forms.TextBox()
        Me.textBoxMac_4 = New System.Windows.Forms.TextBox()
        Me.textBoxMac_5 = New System.Windows.Forms.TextBox()
        Me.textBoxMac_6 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'buttonOK
        '
        Me.buttonOK.Location = New System.Drawing.Point(301, 78)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 0
        Me.buttonOK.Text = "OK"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "IPアドレス（LANタイプのみ）"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "MACアドレス(GigEタイプのみ)"
        '
        'textBoxIp_1
        '
        Me.textBoxIp_1.Location = New System.Drawing.Point(163, 10)
        Me.textBoxIp_1.Name = "textBoxIp_1"
        Me.textBoxIp_1.Size = New System.Drawing.Size(32, 19)
        Me.textBoxIp_1.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(197, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(7, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "."
        '
        'textBoxIp_2
        '
        Me.textBoxIp_2.Location = New System.Drawing.Point(209, 10)
        Me.textBoxIp_2.Name = "textBoxIp_2"
        Me.textBoxIp_2.Size = New System.Drawing.Size(32, 19)
        Me.textBoxIp_2.TabIndex = 5
        '
        'textBoxIp_3
        '
        Me.textBoxIp_3.Location = New System.Drawing.Point(255, 10)
        Me.textBoxIp_3.Name = "textBoxIp_3"
        Me.textBoxIp_3.Size = New System.Drawing.Size(32, 19)
        Me.textBoxIp_3.TabIndex = 6
        '
        'textBoxIp_4
        '
        Me.textBoxIp_4.Location = New System.Drawing.Point(301, 10)
        Me.textBoxIp_4.Name = "textBoxIp_4"
        Me.textBoxIp_4.Size = New System.Drawing.Size(32, 19)
        Me.textBoxIp_4.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(243, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(7, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(289, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(7, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "."
        '
        'textBoxMac_1
        '
        Me.textBoxMac_1.Location = New System.Drawing.Point(161, 40)
        Me.textBoxMac_1.Name = "textBoxMac_1"
        Me.textBoxMac_1.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_1.TabIndex = 10
        '
        'textBoxMac_2
        '
        Me.textBoxMac_2.Location = New System.Drawing.Point(197, 40)
        Me.textBoxMac_2.Name = "textBoxMac_2"
        Me.textBoxMac_2.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_2.TabIndex = 11
        '
        'textBoxMac_3
        '
        Me.textBoxMac_3.Location = New System.Drawing.Point(233, 40)
        Me.textBoxMac_3.Name = "textBoxMac_3"
        Me.textBoxMac_3.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_3.TabIndex = 12
        '
        'textBoxMac_4
        '
        Me.textBoxMac_4.Location = New System.Drawing.Point(269, 40)
        Me.textBoxMac_4.Name = "textBoxMac_4"
        Me.textBoxMac_4.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_4.TabIndex = 13
        '
        'textBoxMac_5
        '
        Me.textBoxMac_5.Location = New System.Drawing.Point(305, 40)
        Me.textBoxMac_5.Name = "textBoxMac_5"
        Me.textBoxMac_5.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_5.TabIndex = 14
        '
        'textBoxMac_6
        '
        Me.textBoxMac_6.Location = New System.Drawing.Point(341, 40)
        Me.textBoxMac_6.Name = "textBoxMac_6"
        Me.textBoxMac_6.Size = New System.Drawing.Size(32, 19)
        Me.textBoxMac_6.TabIndex = 15
        '
        'IpSetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 117)
        Me.Controls.Add(Me.textBoxMac_6)
        Me.Controls.Add(Me.textBoxMac_5)
        Me.Controls.Add(Me.textBoxMac_4)
        Me.Controls.Add(Me.textBoxMac_3)
        Me.Controls.Add(Me.textBoxMac_2)
        Me.Controls.Add(Me.textBoxMac_1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.textBoxIp_4)
        Me.Controls.Add(Me.textBoxIp_3)
        Me.Controls.Add(Me.textBoxIp_2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.textBoxIp_1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.buttonOK)
        Me.Name = "IpSetForm"
        Me.Text = "IpSetForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textBoxIp_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents textBoxIp_2 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxIp_3 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxIp_4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents textBoxMac_1 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxMac_2 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxMac_3 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxMac_4 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxMac_5 As System.Windows.Forms.TextBox
    Friend WithEvents textBoxMac_6 As System.Windows.Forms.TextBox
End Class
