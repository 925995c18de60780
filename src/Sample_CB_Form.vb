' Runs a thermal camera viewer window on a CArtCam object. A DLL menu item loads the camera
' library and initialises it with this form's handle. After that, camera messages arrive in
' WndProc. On each paint message, DrawImage pulls one frame into three places: two-byte raw values
' into m_RawData, four-byte temperature values into m_TempData, and either the camera's colour
' image or a grey image built from the raw values into a locked bitmap. It then unlocks the bitmap
' and paints it scaled by m_Scale. CreateBitmap must run at the current camera's size before any
' frame is drawn, because the bitmaps and both unmanaged buffers take their sizes from it. Mouse
' moves read those buffers back at one pixel, and the save, record, setup, replay and IP dialogs
' all receive the same camera object.
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Imports Sample_VB.ArtCamSdk

Public Class Sample_CB_Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Camera object created in MainForm_Load and handed to every dialog this form opens, so they
    ''' all act on one camera.
    ''' </summary>
    Public m_ArtCam As CArtCam
    Dim m_Bitmap As Bitmap
    ''' <summary>
    ''' Valid only while m_LockFlg is True; its Scan0 is where GetColor writes the colour frame.
    ''' </summary>
    Dim m_BitmapData As BitmapData
    Dim m_BitmapMono As Bitmap
    Dim m_BitmapMonoData As BitmapData
    ''' <summary>
    ''' Unmanaged buffer of two bytes per pixel, filled by GetRaw and read by SetMonoColor and
    ''' GetDataOnMouse.
    ''' </summary>
    Dim m_RawData As IntPtr
    ''' <summary>
    ''' Unmanaged buffer of four bytes per pixel, filled by GetTemperature and read back one Single
    ''' at a time by GetByteToSingle.
    ''' </summary>
    Dim m_TempData As IntPtr
    Dim m_GetRaw As Boolean
    Dim m_GetTemp As Boolean
    ''' <summary>
    ''' Display magnification of 1 to 3, set by OnChangeScale; it both enlarges the drawing and
    ''' divides mouse coordinates back to pixels.
    ''' </summary>
    Dim m_Scale As Integer
    ''' <summary>
    ''' 1 selects the camera's colour image; any other value selects the grey image built by
    ''' SetMonoColor.
    ''' </summary>
    Dim m_ColorMode As Long
    ''' <summary>
    ''' True while both bitmaps are locked, so that repeated LockBitmap or UnLockBitmap calls do
    ''' nothing.
    ''' </summary>
    Dim m_LockFlg As Boolean
    ''' <summary>
    ''' Set by updateMenu: -1 before any capture, 1 after Preview, 2 after a snapshot; menuStop acts
    ''' only in mode 1.
    ''' </summary>
    Dim m_iDisplayOp As Integer = -1
    ''' <summary>
    ''' True while a running preview is paused, which makes the next menuStop click resume it.
    ''' </summary>
    Dim m_bShowStop As Boolean

    ''' <summary>
    ''' These parameter copies are read once in InitializeArtCam, and nothing in this form updates
    ''' them afterwards.
    ''' </summary>
    Public m_lWaiteTime As Long
    Public m_lRingCount As Long
    Public m_lColorAuto As Long
    Public m_lColorMIN As Long
    Public m_lColorMAX As Long
    Public m_lWaitNuc As Long
    Public m_bAutoNuc As Boolean
    Public m_lRange As Integer
    Public m_ShowMirrorV As Long
    Public m_DataMirrorV As Long

    ''' <summary>
    ''' Stays -1 until a DLL menu item is chosen; menuSetIp uses it to pick the connection path.
    ''' </summary>
    Dim m_CameraType As Integer = -1

    '==================================
    '【　アプリケーションのエントリポイント　】
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop on the form's default instance.
        Application.Run(Sample_CB_Form)
    End Sub

    '==================================
    '【　カメラからのメッセージ　】
    '　メインウィンドウへ送られたカメラからのメッセージ(UserMessage)にたいして処理を行います
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' These messages reach this form because InitializeArtCam passes its handle to
        ' Initialize. For WM_ERROR, LParam carries the error code that DisplayErrorMsg turns into
        ' text.
        If m.Msg = DLL_MESSAGE.WM_ERROR Then
            ' LParam carries the error code, which DisplayErrorMsg turns into status bar text.
            DisplayErrorMsg(m.LParam)
        End If
        If m.Msg = DLL_MESSAGE.WM_GRAPHPAINT Then
            ' The parameter is divided by 100 before display, so a value of 2950 shows as 29.5.
            StatusBarFps.Text = "FPS: " + ((m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_FPS)) / 100).ToString()

            ' DrawImage locks, fills and unlocks by itself; unlocking first releases the lock that
            ' CreateBitmap leaves in place.
            UnLockBitmap()
            DrawImage()
        End If
        ' Every message, camera ones included, still goes on to the base handler.
        MyBase.WndProc(m)
    End Sub
    '==================================

    '==================================
    '【　画像の再描画　】
    '　画面の再描画時(ex.フォームの移動、非アクティブ状態からの復帰時)に表示されている画像に
    '　後から書きかけられた画像を復元するための処理
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Repainting fetches the newest frame from the camera rather than reusing the last image,
        ' so it waits until CreateBitmap has made a bitmap.
        If Not m_Bitmap Is Nothing Or Not m_BitmapMono Is Nothing Then
            DrawImage()
        End If
    End Sub
    '==================================

    '==================================
    '【　メインウィンドウ作成時　】
    '　メインウィンドウ作成時に初期化
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'カメラオブジェクト
        m_ArtCam = New ArtCamSdk.CArtCam()

        m_LockFlg = False
        m_iDisplayOp = -1
        m_bShowStop = False

        ' Setting the scale here gives m_Scale a non-zero value before Form_MouseMove divides by
        ' it.
        OnChangeScale(1)

        '初期状態はカラー画像
        m_ColorMode = 1
    End Sub
    '==================================

    '==================================
    '【　BITMAPをロック　】
    '　ビットマップをロック
    Private Sub LockBitmap()
        If m_LockFlg = True Then Exit Sub

        ' The lock rectangle spans the whole camera frame, so the bitmaps must match the camera's
        ' Width and Height, which CreateBitmap ensures.
        m_BitmapMonoData = m_BitmapMono.LockBits(New Rectangle(0, 0, m_ArtCam.Width, m_ArtCam.Height), ImageLockMode.ReadWrite, PixelFormat.Format8bppIndexed)
        m_BitmapData = m_Bitmap.LockBits(New Rectangle(0, 0, m_ArtCam.Width, m_ArtCam.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        m_LockFlg = True
    End Sub
    '==================================

    '==================================
    '【　BITMAPのロック解除　】
    '　ビットマップのロック解除
    Private Sub UnLockBitmap()
        ' Both bitmaps are unlocked together, mirroring LockBitmap, which always locks both.
        If m_LockFlg = True Then
            m_BitmapMono.UnlockBits(m_BitmapMonoData)
            m_Bitmap.UnlockBits(m_BitmapData)
            m_LockFlg = False
        End If
    End Sub
    '==================================

    '==================================
    '【　中間色の作成　】
    '　パレットを作成(白黒２５６色)
    Private Function setGraysacalePalette() As Integer
        Dim palette As ColorPalette
        Dim i As Integer

        ' Bitmap.Palette returns a copy, so the edited palette only takes effect when it is
        ' assigned back at the end.
        palette = m_BitmapMono.Palette

        For i = 0 To 255
            With palette
                ' Entry i is grey level i, so pixel byte 0 shows black and 255 shows white.
                .Entries(i) = Color.FromArgb(i, i, i)
            End With
        Next i

        m_BitmapMono.Palette = palette
    End Function
    '==================================

    '==================================
    '【　表示領域を取得　】
    Private Function GetDisplaySize() As Long
        ' Each row of three bytes per pixel is rounded up to a multiple of four; for a width of
        ' 382, 1146 + 3 = 1149 masks down to 1148 bytes per row, which is then multiplied by
        ' Height.
        Return m_ArtCam.Height * (CLng((m_ArtCam.Width * 3) + 3) And &HFFFFFFFC)
    End Function
    '==================================

    '==================================
    '【　BITMAPの再作成　】
    '　画像ビットマップを解放して新しい設定の物で再作成します
    Private Sub CreateBitmap()
        '表示ロックの解除
        UnLockBitmap()

        'ビットマップの解放
        If Not IsNothing(m_Bitmap) Then
            ' The old bitmaps are disposed before new ones are made, because a camera or DLL
            ' change can alter the frame size.
            m_Bitmap.Dispose()
        End If

        If Not IsNothing(m_BitmapMono) Then
            m_BitmapMono.Dispose()
        End If

        'データ格納領域の解放
        If Not IsNothing(m_RawData) Then
            Marshal.FreeHGlobal(m_RawData)
        End If

        If Not IsNothing(m_TempData) Then
            Marshal.FreeHGlobal(m_TempData)
        End If

        '８ビットカラービットマップの作成
        m_BitmapMono = New Bitmap(m_ArtCam.Width, m_ArtCam.Height, PixelFormat.Format8bppIndexed)

        '２４ビットカラービットマップの作成
        m_Bitmap = New Bitmap(m_ArtCam.Width, m_ArtCam.Height, PixelFormat.Format24bppRgb)

        'データ格納領域の作成
        m_RawData = Marshal.AllocHGlobal(m_ArtCam.Width * m_ArtCam.Height * 2)
        ' Two bytes per pixel for raw data and four for temperature, matching the lengths
        ' DrawImage passes to GetRaw and GetTemperature; a 320x240 frame gives 153600 and 307200
        ' bytes.
        m_TempData = Marshal.AllocHGlobal(m_ArtCam.Width * m_ArtCam.Height * 4)

        ' The grey palette is set on the new 8-bit bitmap before it is locked; LockBitmap then
        ' leaves both bitmaps locked for the next frame.
        setGraysacalePalette()

        '表示ロック
        LockBitmap()
    End Sub
    '==================================

    '==================================
    '【　画像の再描画(画像取得と描画の手順が異なります)　】
    '　現在、操作をしているビットマップに手動で描画する場合などに使用します
    Private Sub DrawImage()
        ' Asks the camera for its newest frame ID and draws that frame.
        DrawImage(m_ArtCam.GetNewID())
    End Sub
    ''' <summary>
    ''' A NewID of 0 is replaced with the camera's newest ID before any data is fetched.
    ''' </summary>
    Private Sub DrawImage(ByVal NewID As UInteger)
        Dim grap As Graphics

        '表示ロック(フレームはロック中のビットマップに書き込みます)
        LockBitmap()

        '画像の取得
        If NewID = 0 Then NewID = m_ArtCam.GetNewID()

        ' 生データの取得
        m_ArtCam.GetRaw(NewID, m_RawData, m_ArtCam.Width * m_ArtCam.Height * 2)
        ' Raw and temperature data are fetched for every frame in both colour modes, so mouse
        ' readouts always match the displayed frame.
        m_ArtCam.GetTemperature(NewID, m_TempData, m_ArtCam.Width * m_ArtCam.Height * 4)

        If m_ColorMode = 1 Then
            ' The colour frame is written straight into the locked 24-bit bitmap's memory.
            m_ArtCam.GetColor(NewID, m_BitmapData.Scan0, m_ArtCam.Width * m_ArtCam.Height * 3)
        Else
            ' SetMonoColor works from the m_RawData just filled above and writes into the locked
            ' 8-bit bitmap.
            SetMonoColor()
        End If

        '表示ロックの解除(Graphics で描画する前に解除します)
        UnLockBitmap()

        ' The bitmaps were unlocked first because GDI+ cannot draw a bitmap that is still locked.
        grap = Me.CreateGraphics
        If m_ColorMode = 1 Then
            ' The destination is scaled, so a 320x240 frame at scale 2 fills 640x480 client
            ' pixels.
            grap.DrawImage(m_Bitmap, New Rectangle(0, 0, m_ArtCam.Width * m_Scale, m_ArtCam.Height * m_Scale))
        Else
            grap.DrawImage(m_BitmapMono, New Rectangle(0, 0, m_ArtCam.Width * m_Scale, m_ArtCam.Height * m_Scale))
        End If
        grap.Dispose()
    End Sub
    '==================================

    '==================================
    '【　偽カラーの開始　】
    '　一旦停止中のカメラ動作の再開(ex.プレビュー開始)
    Private Sub menuPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuPreview.Click
        'カメラの初期化
        If Not (m_ArtCam.IsInit) Then
            ' Preview needs a camera that InitializeArtCam has initialised.
            System.Windows.Forms.MessageBox.Show("有効なデバイスを選択してください")
            Exit Sub
        End If

        'すでに開始されているかもしれないので
        m_ArtCam.Close()

        'bitmapを作成
        CreateBitmap()

        'プレビュー開始
        m_ArtCam.Preview()
        ' A fresh preview is never paused, so the stop item goes back to its pause caption.
        m_bShowStop = False
        menuStop.Text = "一時停止"

        ' Mode 1 enables Save and Record and lets menuStop work.
        updateMenu(1)
    End Sub
    '==================================

    '==================================
    '【　一時停止　】
    '　動作中のカメラ動作を停止(ex.プレビュー停止)
    Private Sub menuStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuStop.Click
        ' Pause and resume apply only to a preview; after a snapshot or before any capture the
        ' click is ignored.
        If m_iDisplayOp <> 1 Then
            Exit Sub
        End If

        ' Alternates between Start and Pause, with m_bShowStop recording which one comes next.
        If m_bShowStop Then
            'スタート
            'プレビュー開始
            m_ArtCam.Start()

            m_bShowStop = False

            '一時停止
            menuStop.Text = "一時停止"

        Else
            'カメラの停止(プレビュー閉じる)
            m_ArtCam.Pause()

            '動画の停止で、表示している中央の画像を描画中の途中になることがあるので
            '手動で描画する
            DrawImage()

            ' The caption now offers to restart.
            m_bShowStop = True

            'スタート
            menuStop.Text = "開始"

        End If
    End Sub
    '==================================

    '==================================
    '【　デバイスの変更　】
    Private Sub DeviceChange(ByVal Number As Integer)
        'カメラの初期化
        If m_ArtCam.IsInit Then
            m_ArtCam.Close()
        End If

        ' Menu items are numbered from 1, but the camera counts devices from 0.
        m_ArtCam.SetCameraNumber(Number - 1)

        ' All eight items are cleared here, and the calling handler then ticks its own.
        menuDev1.Checked = False
        menuDev2.Checked = False
        menuDev3.Checked = False
        menuDev4.Checked = False
        menuDev5.Checked = False
        menuDev6.Checked = False
        menuDev7.Checked = False
        menuDev8.Checked = False

        ' The caller ticks its own item after this clears all eight. Nothing is drawn until
        ' CreateBitmap has made the bitmaps.
        If Not m_Bitmap Is Nothing Then DrawImage()
    End Sub
    Private Sub menuDev1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev1.Click
        DeviceChange(1)
        menuDev1.Checked = True
    End Sub
    Private Sub menuDev2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev2.Click
        DeviceChange(2)
        menuDev2.Checked = True
    End Sub
    Private Sub menuDev3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev3.Click
        DeviceChange(3)
        menuDev3.Checked = True
    End Sub
    Private Sub menuDev4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev4.Click
        DeviceChange(4)
        menuDev4.Checked = True
    End Sub
    Private Sub menuDev5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev5.Click
        DeviceChange(5)
        menuDev5.Checked = True
    End Sub
    Private Sub menuDev6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev6.Click
        DeviceChange(6)
        menuDev6.Checked = True
    End Sub
    Private Sub menuDev7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev7.Click
        DeviceChange(7)
        menuDev7.Checked = True
    End Sub
    Private Sub menuDev8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDev8.Click
        DeviceChange(8)
        menuDev8.Checked = True
    End Sub
    '==================================

    '==================================
    '【　白黒色の作成　】
    Public Function SetMonoColor() As Integer
        ' Maps each raw value linearly onto 0 to 255 between the camera's COLOR_MIN and COLOR_MAX
        ' parameters, clipping anything outside that range.
        Dim lColorLevel As Long
        Dim lColor As Long

        Dim pColor_Src As IntPtr
        Dim pColor_Dst As IntPtr
        Dim iCount As Integer

        Dim bData() As Byte
        Dim sData() As Short

        Dim lColorMin As Long
        Dim lColorMax As Long

        Dim index As Integer

        lColorMin = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MIN)
        lColorMax = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MAX)

        lColorLevel = lColorMax - lColorMin
        ' An empty range counts as one step, which splits the picture at COLOR_MIN.
        If lColorLevel = 0 Then lColorLevel = 1

        pColor_Src = m_RawData
        pColor_Dst = m_BitmapMonoData.Scan0
        iCount = m_ArtCam.Width() * m_ArtCam.Height()

        ' ReDim with iCount gives iCount + 1 elements; only the first iCount are copied.
        ReDim bData(iCount)
        ReDim sData(iCount)

        ' Copies iCount two-byte values, one per pixel, out of the raw buffer.
        Marshal.Copy(pColor_Src, sData, 0, iCount)

        For index = 0 To iCount - 1
            ' With a minimum of 1000 and a maximum of 2000, a raw value of 1500 gives 127.5, which
            ' CLng rounds to 128; values below the minimum go negative and are clipped to 0 below.
            lColor = CLng(((sData(index) - lColorMin) * 255) / lColorLevel)

            If (lColor <= 0) Then
                lColor = 0
            End If

            If (lColor >= 256) Then
                lColor = 255
            End If

            bData(index) = CType(lColor, Byte)
        Next

        ' Writes the grey bytes back-to-back from Scan0 of the locked 8-bit bitmap.
        Marshal.Copy(bData, 0, pColor_Dst, iCount)

    End Function
    '==================================

    '==================================
    '【　スナップショット　】
    '　カメラ動作中の場合に静止画を１枚取得
    Private Sub menuShotCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuShotCut.Click
        'カメラの初期化
        If Not (m_ArtCam.IsInit) Then
            ' A snapshot needs an initialised camera, just as Preview does.
            MsgBox("有効なデバイスを選択してください")
            Exit Sub
        End If

        'すでに開始されているかもしれないので
        m_ArtCam.Close()

        'bitmapを作成
        CreateBitmap()

        'スナップ表示
        m_ArtCam.OneShot()

        ' Draws at once after OneShot instead of leaving the frame only to a WM_GRAPHPAINT
        ' message.
        DrawImage()

        ' Mode 2 (snapshot) enables Save only.
        updateMenu(2)
    End Sub
    '==================================

    '==================================
    '【　ファイル保存　】
    Private Sub menuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSave.Click
        Dim sDialog As SaveFileDialog
        ' Any value other than 1, 2 or 3 yields the full 14-entry filter list, which
        ' GetLastFileName indexes from 0 to 13.
        sDialog = GetFileHeader(-1)

        Dim result As DialogResult = sDialog.ShowDialog
        Dim ind As Integer

        If DialogResult.OK = result Then
            Dim sFile As String
            Dim sIme As New StringBuilder(1024)

            ' FilterIndex counts from 1; the 0-based value selects both the filename suffix and
            ' the FILESAVETYPE, so the filter order must match both.
            ind = sDialog.FilterIndex - 1
            sFile = sDialog.FileName
            ' Any extension the user typed is dropped; for example, "shot.bmp" saved as
            ' high-quality JPEG (index 2) becomes "shot_I_H.jpg".
            sFile = Path.Combine(Path.GetDirectoryName(sFile), Path.GetFileNameWithoutExtension(sFile))

            sFile = GetLastFileName(sFile, ind)
            sIme.Append(sFile)

            ' The camera writes the file itself, taking the path as a StringBuilder.
            m_ArtCam.Save(sIme, CType(ind, FILESAVETYPE))
        End If
    End Sub

    '【　取得時間とディレクトリ設定　】
    Public Function GetNowDate() As String
        ' Builds a default filename from the current local time.
        Dim dt As DateTime = DateTime.Now

        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDay As Integer
        Dim iHour As Integer
        Dim iM As Integer
        Dim [iS] As Integer

        Dim fname As New StringBuilder(300)

        iYear = dt.Year
        iMonth = dt.Month
        iDay = dt.Day
        iHour = dt.Hour
        iM = dt.Minute
        [iS] = dt.Second

        ' Parts are appended without zero padding, so month 1 with day 12 and month 11 with day 2
        ' both produce "112".
        fname.Append(iYear)
        fname.Append(iMonth)
        fname.Append(iDay)
        fname.Append(iHour)
        fname.Append(iM)
        fname.Append([iS])

        Return fname.ToString
    End Function

    '【　ファイル名設定　】
    Public Function GetFileHeader(ByVal rec As Integer) As Windows.Forms.SaveFileDialog
        Dim ofd As New SaveFileDialog
        Dim sbFilter As New StringBuilder
        ' Values 1, 2 and 3 give a single-entry filter for raw, AVI or temperature files.
        If rec = 1 Then
            sbFilter.Append("センサーデータをRAW(*.raw)|*.raw")
        ElseIf rec = 2 Then
            sbFilter.Append("擬似カラー画像をAVI(*.avi)|*.avi")
        ElseIf rec = 3 Then
            sbFilter.Append("温度データをRAW(*.dat)|*.dat")
        Else
            sbFilter.Append("擬似カラーをビットマップで保存します (*.bmp)|*.bmp|")
            sbFilter.Append("擬似カラーデータをデータ部分だけ保存します (*.raw)|*.raw|")
            sbFilter.Append("擬似カラーをJPEGで保存します（高画質） (*.jpg)|*.jpg|")
            sbFilter.Append("擬似カラーをJPEGで保存します（普通）(*.jpg)|*.jpg|")
            sbFilter.Append("擬似カラーをJPEGで保存します（低画質）(*.jpg)|*.jpg|")
            sbFilter.Append("擬似カラーをPNGで保存します (*.png)|*.png|")
            sbFilter.Append("擬似カラーをTIFFで保存します (*.tif)|*.tif|")
            sbFilter.Append("センサーデータを保存 (*.raw)|*.raw|")
            sbFilter.Append("センサーデータをPNGで保存します (*.png)|*.png|")
            sbFilter.Append("センサーデータをTIFFで保存します (*.tif)|*.tif|")

            sbFilter.Append("温度データをcharで保存 (*.dat)|*.dat|")
            sbFilter.Append("温度データをunsigned charで保存 (*.dat)|*.dat|")
            sbFilter.Append("温度データをlongで保存 (*.dat)|*.dat|")
            sbFilter.Append("温度データをfloatで保存 (*.dat)|*.dat")
        End If

        ofd.Filter = sbFilter.ToString
        ' The timestamp from GetNowDate is offered as the default name.
        ofd.FileName = GetNowDate()
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ' With CheckFileExists off, a new name can be typed.
        ofd.CheckFileExists = False
        Return ofd
    End Function
    '==================================

    '==================================
    '【　録画　】
    Private Sub menuRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuRec.Click
        Dim recForm As New RecordForm
        ' The record dialog runs modally, using this form's camera and a reference back to this
        ' form.
        recForm.m_ArtCam = m_ArtCam
        recForm.m_MainFrom = Me
        recForm.ShowDialog()
    End Sub
    '==================================

    '==================================
    '【　終了　】
    '　カメラの解放処理を行いアプリケーションを終了
    Private Sub menuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuClose.Click
        'カメラの解放
        m_ArtCam.Release()

        'dllのアンロード
        m_ArtCam.FreeLibrary()

        ' The form closes only after the camera is released and its library unloaded.
        Close()
    End Sub
    '==================================

    '==================================
    '【　詳細設定ウィンドウの表示　】
    '　カメラの温度などの各種設定を行うウィンドウを表示します
    Private Sub menuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSetup.Click
        ' The setup dialog gets the same camera and form references as the record and replay
        ' dialogs.
        Dim setup As New SetupForm
        setup.m_ArtCam = m_ArtCam
        setup.m_MainFrom = Me
        setup.ShowDialog()
    End Sub
    '==================================

    Public Function OpenFileDialogProperty(ByVal fileter As String) As Windows.Forms.OpenFileDialog
        Dim ofd As New OpenFileDialog()
        ofd.Filter = fileter
        ofd.FileName = GetNowDate()
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ' With CheckFileExists off, the dialog returns a name even if no such file exists.
        ofd.CheckFileExists = False

        Return ofd
    End Function

    '==================================
    '【　温度テーブルの読込　】
    Private Sub menuItemSETRANGE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemSETRANGE.Click
        Dim sIme As New StringBuilder(1024)
        Dim ofd As OpenFileDialog = OpenFileDialogProperty("温度テーブルファイル(*.*)|*.*")

        If ofd.ShowDialog() = DialogResult.OK Then
            sIme.Append(ofd.FileName)
            ' The chosen path is handed to the camera as its temperature table.
            m_ArtCam.SetTable(sIme)
        End If
    End Sub
    '==================================

    '==================================
    '【　保存データの読込　】
    Private Sub menuItemReadData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemReadData.Click
        ' The replay dialog works on this form's camera, modally.
        Dim replay As New ReplayForm()
        replay.m_ArtCam = m_ArtCam
        replay.m_MainFrom = Me
        replay.ShowDialog()
    End Sub
    '==================================

    '==================================
    '【　エラーメッセージの表示　】
    '　発生したエラーをステータスバーに表示します
    Private Sub DisplayErrorMsg(ByVal mss As System.IntPtr)
        ' A code that matches none of the tests leaves the text empty, which clears the error
        ' panel.
        Dim sIme As String = ""

        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_NOT_INITIALIZE Then '(1 = PARAM_INITIALIZE(Initialize関数、Camera関数を使用してください))
            sIme = "初期化されてません"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_DISABLEDDEVICE Then '(2 = PARAM_LISTED(利用不可能なデバイスにアクセスしようとしました))
            sIme = "利用不可能なデバイスにアクセスしようとしました"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_CAPTURE Then '(3 = PARAM_FAIL(映像取り込みで失敗))
            sIme = "映像取り込みで失敗"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_CAPTURELOST Then '(4 = PARAM_SHORTFALL(デバイスが消失))
            sIme = "デバイスが消失"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_PARAM Then '(5 = PARAM_SEGMENT(引数が異常です))
            sIme = "引数が異常です"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_OUTOFMEMORY Then '(6 = PARAM_MEMORY(イメージ転送に十分なメモリを確保していない又はメモリの確保に失敗))
            sIme = "イメージ転送に十分なメモリを確保していない又はメモリの確保に失敗"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_CREATETHREAD Then '(7 = PARAM_THREAD(画像取り込み用スレッド作成に失敗))
            sIme = "画像取り込み用スレッド作成に失敗"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_CAMERASET Then '(8 = PARAM_SETUPFAIL(カメラ（デバイス）の設定でエラー))
            sIme = "カメラ（デバイス）の設定でエラー"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_FILENOTFOUND Then '(9 = PARAM_FILE(指定したファイルが見つかりません))
            sIme = "指定したファイルが見つかりません"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_UNSUPPORTED Then '(10 = PARAM_NOSUPPORT(この機能はサポートされていません))
            sIme = "この機能はサポートされていません"
        End If
        If mss.ToInt32() = ARTCAMSDK_ERROR.ARTCAMSDK_UNKNOWN Then '(11 = PARAM_UNKNOWN(不明のエラー))
            sIme = "不明のエラー"
        End If

        ' The last matching message, or the empty text, replaces whatever the panel showed before.
        statusBarPanelERROR.Text = sIme
    End Sub
    '==================================

    '==================================
    '【　保存時のサフィックスの作成　】
    Public Function GetLastFileName(ByVal fileName As String, ByVal index As Integer) As String
        'Ｂｉｔｍａｐで保存
        If index = 0 Then
            ' _I marks image outputs, _D sensor data and _T temperature data; an index outside 0
            ' to 13 returns the name with no extension added.
            fileName = fileName + "_I.bmp"

            'ＪＰＥＧで保存
        ElseIf index = 2 Then
            fileName = fileName + "_I_H.jpg"
        ElseIf index = 3 Then
            fileName = fileName + "_I_N.jpg"
        ElseIf index = 4 Then
            fileName = fileName + "_I_L.jpg"

            'ＰＮＧで保存
        ElseIf index = 5 Then
            fileName = fileName + "_I.png"
        ElseIf index = 8 Then
            fileName = fileName + "_D.png"

            'TIFFで保存
        ElseIf index = 6 Then
            fileName = fileName + "_I.tif"
        ElseIf index = 9 Then
            fileName = fileName + "_D.tif"

            'RAWで保存
        ElseIf index = 1 Then
            fileName = fileName + "_I.raw"
        ElseIf index = 7 Then
            fileName = fileName + "_D.raw"
        ElseIf index = 10 Then
            fileName = fileName + "_T_C.dat"
        ElseIf index = 11 Then
            fileName = fileName + "_T_B.dat"
        ElseIf index = 12 Then
            fileName = fileName + "_T_L.dat"
        ElseIf index = 13 Then
            fileName = fileName + "_T_F.dat"
        End If

        Return fileName
    End Function
    '==================================

    Public Sub updateMenu(ByVal op As Integer)
        ' The mode is always recorded, but only 1 and 2 change the menus; any other value leaves
        ' them as they are.
        m_iDisplayOp = op
        If op = 1 Then
            menuSave.Enabled = True
            menuRec.Enabled = True
        ElseIf op = 2 Then
            menuSave.Enabled = True
            menuRec.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns element iCount of a buffer of four-byte floats; index 10 reads bytes 40 to 43.
    ''' </summary>
    Public Function GetByteToSingle(ByVal pSrc As IntPtr, ByVal iCount As Integer) As Single
        Dim pData As IntPtr = Marshal.AllocHGlobal(4)
        Dim bData() As Byte
        Dim fData() As Single

        ReDim bData(3)
        ReDim fData(0)

        Dim i As Integer

        iCount *= 4

        For i = 0 To 3
            bData(i) = Marshal.ReadByte(pSrc, iCount + i)
        Next

        ' The four bytes pass through a small unmanaged block so that Marshal.Copy can reinterpret
        ' them as a Single.
        Marshal.Copy(bData, 0, pData, 4)
        Marshal.Copy(pData, fData, 0, 1)
        Marshal.FreeHGlobal(pData)

        Return fData(0)
    End Function

    '------------------
    'データ取得関連
    '------------------
    Private Sub Form_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' The range test divides with / so it keeps fractions, while the pixel index uses \; at
        ' scale 2, e.X = 101 passes as 50.5 and selects pixel 50.
        If (0 <= e.X / m_Scale And e.X / m_Scale < m_ArtCam.Width()) And (0 <= e.Y / m_Scale And e.Y / m_Scale < m_ArtCam.Height()) Then
            GetDataOnMouse(e.X \ m_Scale, e.Y \ m_Scale)
        End If
    End Sub

    Private Sub GetDataOnMouse(ByVal x As Integer, ByVal y As Integer)
        StatusBarPoint.Text = "X: " + x.ToString() + "  Y: " + y.ToString

        If Not m_RawData.Equals(IntPtr.Zero) Then
            Dim iPos As Integer
            Dim bData0 As Byte, bData1 As Byte
            Dim sData As Integer

            ' Raw pixels are two bytes each in row-major order; with x = 10, y = 2 and a width of
            ' 320, the offset is (10 + 640) * 2 = 1300.
            iPos = (x + (y * m_ArtCam.Width)) * 2

            bData0 = Marshal.ReadByte(m_RawData, iPos)
            bData1 = Marshal.ReadByte(m_RawData, iPos + 1)
            ' The low byte comes first, so bytes 0x34 and 0x12 combine to 0x1234, which is 4660.
            sData = bData0 + (bData1 * 256)

            StatusBarRawData.Text = sData.ToString()
        End If

        If Not m_TempData.Equals(IntPtr.Zero) Then
            Dim iPos As Integer
            Dim sTempData As Single

            ' This is an element index, not a byte offset; GetByteToSingle multiplies it by 4.
            iPos = x + (y * m_ArtCam.Width)

            sTempData = GetByteToSingle(m_TempData, iPos)

            ' The temperature is shown to one decimal place with a degree suffix.
            StatusBarTempData.Text = sTempData.ToString("F1") + "℃"
        End If
    End Sub
    '------------------

    Private Sub MenuScale1x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScale1x.Click
        OnChangeScale(1)
    End Sub

    Private Sub MenuScale2x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScale2x.Click
        OnChangeScale(2)
    End Sub

    Private Sub MenuScale3x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScale3x.Click
        OnChangeScale(3)
    End Sub

    ''' <summary>
    ''' Ticks the matching scale item; a value other than 1 to 3 leaves all three unticked.
    ''' </summary>
    Private Sub OnChangeScale(ByVal Num As Integer)
        m_Scale = Num

        MenuScale1x.Checked = False
        MenuScale2x.Checked = False
        MenuScale3x.Checked = False

        Select Case m_Scale
            Case 1
                MenuScale1x.Checked = True
            Case 2
                MenuScale2x.Checked = True
            Case 3
                MenuScale3x.Checked = True
        End Select

        ' Refresh causes OnPaint to redraw the frame at the new size.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Only the mode changes here; the next DrawImage picks it up. The caption names the mode that
    ''' the next click will switch to.
    ''' </summary>
    Private Sub MenuColorMono_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuColorMono.Click
        If m_ColorMode = 1 Then
            '白黒表示
            m_ColorMode = 0
            MenuColorMono.Text = "カラー表示"
        Else
            'カラー表示
            m_ColorMode = 1
            MenuColorMono.Text = "白黒表示"
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer stops during the read and restarts afterwards, so the next 5-second interval
        ' counts from the end of this read.
        Timer1.Enabled = False

        Dim flg As Boolean = False

        'カメラ内部温度の取得
        Dim SubTemp As Single = m_ArtCam.GetInternalTemperature(flg)

        ' The label changes only when flg comes back True; otherwise the previous reading stays.
        If flg Then
            StatusBarIntTemp.Text = "内部温度:" + SubTemp.ToString("F1")
        End If

        Timer1.Enabled = True
    End Sub

    '--------------------
    ' DLL切り替え処理
    '--------------------
#Region "DLL切り替え処理"
    Private Sub menuDll384p2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDll384p2.Click
        ' Each DLL item stores its camera type, which menuSetIp later checks, before reloading the
        ' library.
        m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P2
        InitializeArtCam(m_CameraType)
    End Sub

    Private Sub menuDll640p2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDll640p2.Click
        m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640P2
        InitializeArtCam(m_CameraType)
    End Sub

    ''' <summary>
    ''' Reloads the camera library for the given type, reinitialises the camera against this form
    ''' and rebuilds the device menu.
    ''' </summary>
    Private Sub InitializeArtCam(ByVal Type As Integer)
        'DLLのロード
        m_ArtCam.FreeLibrary()
        menuDll384p2.Checked = False
        menuDll640p2.Checked = False

        Dim ch As Integer
        Dim num As Integer
        Dim dllName As String = "DLL Type Unknown"
        Dim ver As Long = 0

        If m_ArtCam.LoadLibrary(CType(Type, ARTCAM_CAMERATYPE)) Then
            ' Only the low 16 bits of the DLL version are shown in the title.
            ver = m_ArtCam.GetDllVersion() And &HFFFF

            Select Case Type
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P2
                    dllName = "384P2"
                    ' From here on, Type is reused as the 1-based position of the DLL menu item,
                    ' not as a camera type.
                    Type = 1
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640P2
                    dllName = "640P2"
                    Type = 2
            End Select
            Me.Text = "Sample_VB Thermograph Camera " + dllName + " Ver." + ver.ToString
        Else
            Me.Text = "Sample_VB DLL load Error"
            ' When loading fails, no DLL item is ticked and the camera is not initialised.
            Exit Sub
        End If

        ' Type is now 1 or 2, so this ticks the DLL item matching the library just loaded.
        menuDll.MenuItems(Type - 1).Checked = True


        'カメラの初期化
        m_ArtCam.Initialize(Me.Handle)

        If 1 = Type Or 2 = Type Or 7 = Type Or 8 = Type Then
            'スナップ表示させて画面を表示されるように
            If (m_ArtCam.IsInit) Then
                ' The bitmaps are made at this camera's size before its frame is drawn.
                CreateBitmap()
                ' The bitmaps are built at the new camera's size, and the single frame gives the
                ' window something to show.
                m_ArtCam.OneShot()
            End If
        End If

        'パラメータ取得
        m_lWaiteTime = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_WAITTIME)
        m_lRingCount = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_RINGCOUNT)
        m_lColorAuto = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_COLOR_AUTO)
        m_lColorMIN = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MIN)
        m_lColorMAX = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MAX)
        m_lWaitNuc = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_WAITNUC)
        m_bAutoNuc = m_ArtCam.IsNucAuto()
        m_lRange = m_ArtCam.GetRange()

        ' The show-mirror parameter is set to 1 and then read back, so m_ShowMirrorV holds the
        ' value the camera kept.
        m_ArtCam.SetParam(ARTCAM_PARAM.PARAM_SHOW_MIRROR, 1)
        m_ShowMirrorV = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_SHOW_MIRROR)

        m_DataMirrorV = m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_DATA_MIRROR)

        ' num numbers the unavailable slots in order, labelling them "1", "2", and so on; it ends
        ' at 9 only if all eight are unavailable.
        num = 1

        For ch = 0 To 7
            Dim devName As New StringBuilder(256)

            If (Type = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320GIGE Or Type = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640GIGE) Then
                ' A non-zero return means a device was found in this slot, and its name fills the
                ' menu item.
                If (0 <> m_ArtCam.GetDeviceName(ch, devName, 256)) Then
                    menuDevice.MenuItems(ch).Text = devName.ToString()
                    menuDevice.MenuItems(ch).Enabled = True
                Else
                    menuDevice.MenuItems(ch).Text = num.ToString()
                    menuDevice.MenuItems(ch).Enabled = False
                    num = num + 1
                End If

            Else
                If (0 <> m_ArtCam.IsCameraEnable(ch, devName, 256)) Then
                    menuDevice.MenuItems(ch).Text = devName.ToString
                    menuDevice.MenuItems(ch).Enabled = True
                Else
                    menuDevice.MenuItems(ch).Text = num.ToString()
                    menuDevice.MenuItems(ch).Enabled = False
                    num = num + 1
                End If
            End If

        Next

        ' For example, with three of eight slots unavailable, num ends at 4 and the first device
        ' item is ticked.
        If (num <> 9) Then
            menuDev1.Checked = True
        End If

        ' Starts the internal-temperature readout every 5000 ms.
        Timer1.Interval = 5000
        Timer1.Enabled = True
    End Sub
#End Region

    Private Sub menuSetIp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuSetIp.Click
        Dim ipaddress(10) As Byte
        Dim ipset As New IpSetForm()

        ipset.m_CameraType = m_CameraType
        ' The dialog is shown modally, and the address it holds is read back once it closes.
        ipset.ShowDialog()

        ' For these LAN types, the first four bytes from the dialog go to SetIpAddress.
        If m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN _
        Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN2 Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN2 _
        Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN3 Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN3 Then
            m_ArtCam.Close()

            ipset.GetAddress(ipaddress, 4)
            If (m_ArtCam.SetIpAddress(ipaddress(0), ipaddress(1), ipaddress(2), ipaddress(3)) <> 0) Then
                If m_ArtCam.IsInit() Then
                    ' After a successful address change, automatic NUC is turned off if the camera
                    ' reports it is initialised.
                    m_ArtCam.SetParam(ARTCAM_PARAM.PARAM_NUC_AUTO, 0)
                End If

            End If

        ElseIf m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320GIGE Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640GIGE Then
            m_ArtCam.Close()

            ' For these GigE types, six bytes from the dialog are passed to ConnectToCamera, and a
            ' successful connection is followed by one snapshot.
            ipset.GetAddress(ipaddress, 6)

            'ConnectToCamera関数にCamera IPアドレスを設定(SetIP関数は使わない)
            If (m_ArtCam.ConnectToCamera(ipaddress) <> 0) Then
                If m_ArtCam.IsInit Then
                    m_ArtCam.OneShot()
                End If
            End If
        End If

    End Sub

End Class
