<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReplayForm
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents buttonLoadMov As System.Windows.Forms.CheckBox

    Friend WithEvents trackBarPlayTime As System.Windows.Forms.TrackBar
	Friend WithEvents buttonClose As System.Windows.Forms.Button
	Friend WithEvents buttonLoadImg As System.Windows.Forms.Button
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.buttonLoadMov = New System.Windows.Forms.CheckBox
		Me.trackBarPlayTime = New System.Windows.Forms.TrackBar
		Me.buttonClose = New System.Windows.Forms.Button
		Me.buttonLoadImg = New System.Windows.Forms.Button
		CType(Me.trackBarPlayTime, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'buttonLoadMov
		'
		Me.buttonLoadMov.Appearance = System.Windows.Forms.Appearance.Button
		Me.buttonLoadMov.AutoCheck = False
		Me.buttonLoadMov.Location = New System.Drawing.Point(344, 534)
		Me.buttonLoadMov.Name = "buttonLoadMov"
		Me.buttonLoadMov.Size = New System.Drawing.Size(80, 24)
		Me.buttonLoadMov.TabIndex = 8
		Me.buttonLoadMov.Text = "動画表示"
		Me.buttonLoadMov.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'trackBarPlayTime
		'
		Me.trackBarPlayTime.Enabled = False
		Me.trackBarPlayTime.Location = New System.Drawing.Point(72, 513)
		Me.trackBarPlayTime.Name = "trackBarPlayTime"
		Me.trackBarPlayTime.Size = New System.Drawing.Size(248, 45)
		Me.trackBarPlayTime.TabIndex = 5
		Me.trackBarPlayTime.TickStyle = System.Windows.Forms.TickStyle.None
		Me.trackBarPlayTime.Visible = False
		'
		'buttonClose
		'
		Me.buttonClose.Location = New System.Drawing.Point(513, 534)
		Me.buttonClose.Name = "buttonClose"
		Me.buttonClose.Size = New System.Drawing.Size(80, 24)
		Me.buttonClose.TabIndex = 7
		Me.buttonClose.Text = "閉じる"
		'
		'buttonLoadImg
		'
		Me.buttonLoadImg.Location = New System.Drawing.Point(344, 494)
		Me.buttonLoadImg.Name = "buttonLoadImg"
		Me.buttonLoadImg.Size = New System.Drawing.Size(80, 24)
		Me.buttonLoadImg.TabIndex = 6
		Me.buttonLoadImg.Text = "静止画表示"
		'
		'ReplayForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.ClientSize = New System.Drawing.Size(724, 581)
		Me.Controls.Add(Me.buttonLoadMov)
		Me.Controls.Add(Me.trackBarPlayTime)
		Me.Controls.Add(Me.buttonClose)
		Me.Controls.Add(Me.buttonLoadImg)
		Me.Name = "ReplayForm"
		Me.Text = "映像再生"
		CType(Me.trackBarPlayTime, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
