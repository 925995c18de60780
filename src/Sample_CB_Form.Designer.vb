Partial Class Sample_CB_Form
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'CodeGen: この手順は、Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 次のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents menuDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents menuSetup_ As System.Windows.Forms.MenuItem
    Friend WithEvents menuDevice As System.Windows.Forms.MenuItem
    Friend WithEvents menuSave As System.Windows.Forms.MenuItem
    Friend WithEvents menuRec As System.Windows.Forms.MenuItem
    Friend WithEvents menuClose As System.Windows.Forms.MenuItem
    Friend WithEvents menuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents menuShotCut As System.Windows.Forms.MenuItem
    Friend WithEvents menuStop As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev3 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev4 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev5 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev6 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev7 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDev8 As System.Windows.Forms.MenuItem
    Friend WithEvents menuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents menuSetIp As System.Windows.Forms.MenuItem
    Friend WithEvents statusBarError As System.Windows.Forms.StatusBar
    Friend WithEvents statusBarPanelERROR As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemSETRANGE As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReadData As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarFps As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPoint As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarRawData As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarTempData As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarIntTemp As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuScale1x As System.Windows.Forms.MenuItem
    Friend WithEvents MenuScale2x As System.Windows.Forms.MenuItem
    Friend WithEvents MenuScale3x As System.Windows.Forms.MenuItem
    Friend WithEvents MenuColorMono As System.Windows.Forms.MenuItem
    Friend WithEvents menuDll As System.Windows.Forms.MenuItem
    Friend WithEvents menuDll384p2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuDll640p2 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuFile = New System.Windows.Forms.MenuItem
        Me.menuSave = New System.Windows.Forms.MenuItem
        Me.menuRec = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.menuItemSETRANGE = New System.Windows.Forms.MenuItem
        Me.menuItemReadData = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.menuClose = New System.Windows.Forms.MenuItem
        Me.menuDisplay = New System.Windows.Forms.MenuItem
        Me.menuPreview = New System.Windows.Forms.MenuItem
        Me.menuShotCut = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.menuStop = New System.Windows.Forms.MenuItem
        Me.menuSetup_ = New System.Windows.Forms.MenuItem
        Me.menuSetup = New System.Windows.Forms.MenuItem
        Me.menuSetIp = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuScale1x = New System.Windows.Forms.MenuItem
        Me.MenuScale2x = New System.Windows.Forms.MenuItem
        Me.MenuScale3x = New System.Windows.Forms.MenuItem
        Me.MenuColorMono = New System.Windows.Forms.MenuItem
        Me.menuDll = New System.Windows.Forms.MenuItem
        Me.menuDll384p2 = New System.Windows.Forms.MenuItem
        Me.menuDll640p2 = New System.Windows.Forms.MenuItem
        Me.menuDevice = New System.Windows.Forms.MenuItem
        Me.menuDev1 = New System.Windows.Forms.MenuItem
        Me.menuDev2 = New System.Windows.Forms.MenuItem
        Me.menuDev3 = New System.Windows.Forms.MenuItem
        Me.menuDev4 = New System.Windows.Forms.MenuItem
        Me.menuDev5 = New System.Windows.Forms.MenuItem
        Me.menuDev6 = New System.Windows.Forms.MenuItem
        Me.menuDev7 = New System.Windows.Forms.MenuItem
        Me.menuDev8 = New System.Windows.Forms.MenuItem
        Me.statusBarError = New System.Windows.Forms.StatusBar
        Me.statusBarPanelERROR = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarFps = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPoint = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarRawData = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarTempData = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarIntTemp = New System.Windows.Forms.StatusBarPanel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.statusBarPanelERROR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarFps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarRawData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarTempData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarIntTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuFile, Me.menuDisplay, Me.menuSetup_, Me.MenuColorMono, Me.menuDll, Me.menuDevice})
        '
        'menuFile
        '
        Me.menuFile.Index = 0
        Me.menuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuSave, Me.menuRec, Me.MenuItem1, Me.MenuItem8, Me.menuClose})
        Me.menuFile.Text = "ファイル"
        '
        'menuSave
        '
        Me.menuSave.Enabled = False
        Me.menuSave.Index = 0
        Me.menuSave.Text = "保存"
        '
        'menuRec
        '
        Me.menuRec.Enabled = False
        Me.menuRec.Index = 1
        Me.menuRec.Text = "録画"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuItemSETRANGE, Me.menuItemReadData})
        Me.MenuItem1.Text = "読込"
        '
        'menuItemSETRANGE
        '
        Me.menuItemSETRANGE.Index = 0
        Me.menuItemSETRANGE.Text = "温度テーブル"
        '
        'menuItemReadData
        '
        Me.menuItemReadData.Index = 1
        Me.menuItemReadData.Text = "保存データ"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "-"
        '
        'menuClose
        '
        Me.menuClose.Index = 4
        Me.menuClose.Text = "アプリケージョン終了"
        '
        'menuDisplay
        '
        Me.menuDisplay.Index = 1
        Me.menuDisplay.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuPreview, Me.menuShotCut, Me.MenuItem12, Me.menuStop})
        Me.menuDisplay.Text = "表示"
        '
        'menuPreview
        '
        Me.menuPreview.Index = 0
        Me.menuPreview.Text = "プレビュー"
        '
        'menuShotCut
        '
        Me.menuShotCut.Index = 1
        Me.menuShotCut.Text = "スナップショット"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 2
        Me.MenuItem12.Text = "-"
        '
        'menuStop
        '
        Me.menuStop.Index = 3
        Me.menuStop.Text = "一時停止"
        '
        'menuSetup_
        '
        Me.menuSetup_.Index = 2
        Me.menuSetup_.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuSetup, Me.menuSetIp, Me.MenuItem2, Me.MenuScale1x, Me.MenuScale2x, Me.MenuScale3x})
        Me.menuSetup_.Text = "設定"
        '
        'menuSetup
        '
        Me.menuSetup.Index = 0
        Me.menuSetup.Text = "カメラ設定"
        '
        'menuSetIp
        '
        Me.menuSetIp.Index = 1
        Me.menuSetIp.Text = "IPアドレス設定"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'MenuScale1x
        '
        Me.MenuScale1x.Index = 3
        Me.MenuScale1x.Text = "表示倍率(1x)"
        '
        'MenuScale2x
        '
        Me.MenuScale2x.Index = 4
        Me.MenuScale2x.Text = "表示倍率(2x)"
        '
        'MenuScale3x
        '
        Me.MenuScale3x.Index = 5
        Me.MenuScale3x.Text = "表示倍率(3x)"
        '
        'MenuColorMono
        '
        Me.MenuColorMono.Index = 3
        Me.MenuColorMono.Text = "白黒表示"
        '
        'menuDll
        '
        Me.menuDll.Index = 4
        Me.menuDll.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuDll384p2, Me.menuDll640p2})
        Me.menuDll.Text = "DLL"
        '
        'menuDll384p2
        '
        Me.menuDll384p2.Index = 0
        Me.menuDll384p2.Text = "384P2-THERMO"
        '
        'menuDll640p2
        '
        Me.menuDll640p2.Index = 1
        Me.menuDll640p2.Text = "640P2-THERMO"
        '
        'menuDevice
        '
        Me.menuDevice.Index = 5
        Me.menuDevice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuDev1, Me.menuDev2, Me.menuDev3, Me.menuDev4, Me.menuDev5, Me.menuDev6, Me.menuDev7, Me.menuDev8})
        Me.menuDevice.Text = "デバイス"
        '
        'menuDev1
        '
        Me.menuDev1.Index = 0
        Me.menuDev1.Text = "1"
        '
        'menuDev2
        '
        Me.menuDev2.Index = 1
        Me.menuDev2.Text = "2"
        '
        'menuDev3
        '
        Me.menuDev3.Index = 2
        Me.menuDev3.Text = "3"
        '
        'menuDev4
        '
        Me.menuDev4.Index = 3
        Me.menuDev4.Text = "4"
        '
        'menuDev5
        '
        Me.menuDev5.Index = 4
        Me.menuDev5.Text = "5"
        '
        'menuDev6
        '
        Me.menuDev6.Index = 5
        Me.menuDev6.Text = "6"
        '
        'menuDev7
        '
        Me.menuDev7.Index = 6
        Me.menuDev7.Text = "7"
        '
        'menuDev8
        '
        Me.menuDev8.Index = 7
        Me.menuDev8.Text = "8"
        '
        'statusBarError
        '
        Me.statusBarError.Location = New System.Drawing.Point(0, 497)
        Me.statusBarError.Name = "statusBarError"
        Me.statusBarError.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statusBarPanelERROR, Me.StatusBarFps, Me.StatusBarPoint, Me.StatusBarRawData, Me.StatusBarTempData, Me.StatusBarIntTemp})
        Me.statusBarError.ShowPanels = True
        Me.statusBarError.Size = New System.Drawing.Size(632, 16)
        Me.statusBarError.TabIndex = 2
        '
        'statusBarPanelERROR
        '
        Me.statusBarPanelERROR.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.statusBarPanelERROR.Name = "statusBarPanelERROR"
        Me.statusBarPanelERROR.Width = 115
        '
        'StatusBarFps
        '
        Me.StatusBarFps.Name = "StatusBarFps"
        Me.StatusBarFps.Text = "FPS: "
        '
        'StatusBarPoint
        '
        Me.StatusBarPoint.Name = "StatusBarPoint"
        '
        'StatusBarRawData
        '
        Me.StatusBarRawData.Name = "StatusBarRawData"
        '
        'StatusBarTempData
        '
        Me.StatusBarTempData.Name = "StatusBarTempData"
        '
        'StatusBarIntTemp
        '
        Me.StatusBarIntTemp.Name = "StatusBarIntTemp"
        '
        'Sample_CB_Form
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(632, 513)
        Me.Controls.Add(Me.statusBarError)
        Me.Menu = Me.MainMenu1
        Me.Name = "Sample_CB_Form"
        Me.Text = "Sample_CB_Form"
        CType(Me.statusBarPanelERROR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarFps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarRawData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarTempData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarIntTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
