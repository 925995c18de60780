' Loads saved frames from .raw and .dat files and paints them on the form, either a single image
' or one frame of a multi-frame file picked with the track bar. Each load runs CreateBitmap, which
' unlocks the previous bitmap, sizes the buffers from m_ArtCam's Width and Height and locks a new
' bitmap. It then reads one frame from the stream and calls replaceDisplayUpper to copy it
' row-reversed into the locked bitmap. For the temperature modes it also calls SetMonoColor to
' scale the samples into an 8-bit grayscale bitmap. m_lConvertMono is the mode shared by all these
' steps: a negative value draws m_Bitmap as it is, while 1, 2 and 3 draw m_bitmapMono, and 2 and 3
' also print the minimum and maximum.
Imports Sample_VB.ArtCamSdk
Imports System.Runtime.InteropServices
Public Class ReplayForm
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Supplies the width and height behind every bitmap, buffer size and seek offset; it has to be
    ''' assigned before the form loads, because the Load handler reads its Height.
    ''' </summary>
    Public m_ArtCam As CArtCam
    ''' <summary>
    ''' Provides the open-file dialog and the GetByteToSingle helper that mode 2 uses to read
    ''' samples.
    ''' </summary>
    Public m_MainFrom As Sample_CB_Form  'メインフォーム

#Region " 定義 "
    ''' <summary>
    ''' Holds the frame in the file's own pixel format; it is the bitmap that is drawn when
    ''' m_lConvertMono is negative.
    ''' </summary>
    Private m_Bitmap As Bitmap                   'ビットマップ
    Private m_BitmapData As Imaging.BitmapData

    ''' <summary>
    ''' 8bpp grayscale target written by SetMonoColor and drawn whenever m_lConvertMono is zero or
    ''' positive.
    ''' </summary>
    Private m_bitmapMono As Bitmap               'ビットマップ
    Private m_bitmapMonoData As Imaging.BitmapData

    ''' <summary>
    ''' True while a lock taken by LockBitmap is considered open; UnLockBitmap clears it even in
    ''' modes where it leaves m_Bitmap locked.
    ''' </summary>
    Private m_LockFlg As Boolean                 'ロックフラグ
    Private m_wBpp As Integer                    '現在のBpp
    'モノクロ変換フラグ
    Private m_lConvertMono As Integer

    '輝度情報
    Private m_fMinT As Double                      'SetMonoColor:最低温度
    Private m_fMaxT As Double                      'SetMonoColor:最高温度

    ''' <summary>
    ''' Mode 3 only: replaceDisplayUpper appends each nonzero frame byte here in copy order, and
    ''' SetMonoColor scans it for the minimum and maximum.
    ''' </summary>
    Private m_pLongsrc() As Byte                  'SetMonoColor:最大最小温度検出用バイト配列
    ''' <summary>
    ''' Set by modes 1 and 3 in SetMonoColor, but DrawImage prints them only in mode 3.
    ''' </summary>
    Private m_lMinT As Short                       'SetMonoColor:最低温度
    Private m_lMaxT As Short                       'SetMonoColor:最高温度

    ''' <summary>
    ''' Height times row stride; for example, a 640x480 frame at 16bpp gives 1280 × 480 = 614400
    ''' bytes.
    ''' </summary>
    Private m_DisplaySize As Long                  '現在のビットマップデータサイズ
    ''' <summary>
    ''' Row stride rounded up to a multiple of 4 bytes, as GDI+ bitmaps use; for example, width 641
    ''' at 24bpp gives 1923 + 3 = 1926, and And -4 gives 1924.
    ''' </summary>
    Private m_DisplayWidthSize As Long             '現在のビットマップ横バイトサイズ

    ''' <summary>
    ''' Captured once at load; replaceDisplayUpper uses it as the row count.
    ''' </summary>
    Private uHeight As Long

    ''' <summary>
    ''' Its extension decides the frame size and mode used by PlayMovie.
    ''' </summary>
    Private m_AviszLoadFile As String						' 読み込んでいる動画ファイル名
    ''' <summary>
    ''' Kept open between track-bar moves so PlayMovie can seek to any frame; movFileClose closes
    ''' it.
    ''' </summary>
    Private m_hAvifs As IO.FileStream                    ' 読み込み中のファイルハンドル

#End Region

#Region "フォームロード "

    ''' <summary>
    ''' Starts in direct-draw mode, and the empty file name makes PlayMovie's extension checks fail
    ''' until a movie is opened.
    ''' </summary>
    Private Sub ReplayForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_lConvertMono = -1
        uHeight = m_ArtCam.Height
        m_wBpp = -1
        m_AviszLoadFile = ""
    End Sub

#End Region

#Region "閉じるボタンクリック"
    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub
#End Region

#Region "画像を開く"
    ''' <summary>
    ''' Any open movie is closed first. The file-name tests run from specific to general: "_I.raw"
    ''' comes before ".raw", and the "_T_*" suffixes come before ".dat", because the general pattern
    ''' also matches the specific names. IndexOf &gt; 0 accepts a match anywhere except at position
    ''' 0.
    ''' </summary>
    Private Sub buttonLoadImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLoadImg.Click
        movFileClose()
        Dim ofd As OpenFileDialog = m_MainFrom.OpenFileDialogProperty("RAWファイル(*.raw)|*.raw|RAWファイル(*.dat)|*.dat")
        ' The file is opened as soon as the dialog closes, so the dialog refuses a missing one.
        ofd.CheckFileExists = True
        If ofd.ShowDialog = DialogResult.OK Then
            Dim fs As System.IO.FileStream
            Dim fileName As String = ofd.FileName
            fs = New System.IO.FileStream(fileName, System.IO.FileMode.Open, IO.FileAccess.Read)
            '温度イメージファイルの場合
            If fileName.IndexOf("_I.raw", StringComparison.OrdinalIgnoreCase) > 0 Then
                '温度イメージ保存ファイルの場合、RGBの３０ｂｐｐの信号処理で出来上がる。
                CreateBitmap(24)
                ' 24bpp image in direct mode: m_Bitmap is drawn unchanged, with no scaling.
                m_lConvertMono = -1
                ' The upper bound m_DisplaySize gives one spare byte; a file shorter than a frame
                ' leaves the end of buf zero.
                Dim buf(m_DisplaySize) As Byte
                fs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                'rawファイルの場合
            ElseIf fileName.IndexOf(".raw", StringComparison.OrdinalIgnoreCase) > 0 Then
                CreateBitmap(16)
                ' Mode 1: the 16-bit samples are then scaled to grayscale by SetMonoColor.
                m_lConvertMono = 1
                Dim buf(m_DisplaySize) As Byte
                fs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                SetMonoColor()

                'モノクロファイルの場合
            ElseIf fileName.IndexOf("_T_C.dat", StringComparison.OrdinalIgnoreCase) > 0 Or fileName.IndexOf("_T_B.dat", StringComparison.OrdinalIgnoreCase) > 0 Then
                '１Ｆｒａｍｅ分表示
                CreateBitmap(8)
                m_wBpp = 8
                m_lConvertMono = -1                      '白黒２５６段階表示の状態
                Dim buf(m_DisplaySize) As Byte
                fs.Read(buf, 0, m_DisplaySize)
                ' Rebuilds the bitmap now that m_lConvertMono is negative, so the 8bpp bitmap
                ' filled and drawn is m_Bitmap. The first call may have built m_bitmapMono if an
                ' earlier load left the mode positive.
                CreateBitmap(8)
                replaceDisplayUpper(buf)
            ElseIf fileName.IndexOf("_T_L.dat", StringComparison.OrdinalIgnoreCase) > 0 Then
                '絶対温度を読み込む
                CreateBitmap(32)
                m_wBpp = 32
                ' Mode 3: the min and max come from the nonzero bytes gathered in m_pLongsrc.
                m_lConvertMono = 3
                Dim buf(m_DisplaySize) As Byte
                fs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                SetMonoColor()
            ElseIf fileName.IndexOf(".dat", StringComparison.OrdinalIgnoreCase) > 0 Then
                '相対温度を読み込む
                CreateBitmap(32)
                m_wBpp = 32
                ' Mode 2: SetMonoColor reads the samples as Single values through the main form.
                m_lConvertMono = 2
                Dim buf(m_DisplaySize) As Byte
                fs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                SetMonoColor()
            End If

            ' Unlocks and paints the result; the file is closed only after this.
            DrawImage()
            fs.Close()
        End If
    End Sub
#End Region

#Region " 動画を開く "
    Private Sub buttonLoadMov_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonLoadMov.Click
        movFileClose()
        Dim ofd As OpenFileDialog = m_MainFrom.OpenFileDialogProperty("RAWファイル(*.raw)|*.raw|RAWファイル(*.dat)|*.dat")
        ' The file is opened as soon as the dialog closes, so the dialog refuses a missing one.
        ofd.CheckFileExists = True
        If ofd.ShowDialog = DialogResult.OK Then
            m_AviszLoadFile = ofd.FileName          ' 再生中の画像ファイル名
            Dim lFrameNum As Long                   ' ファイル中の画像数
            Dim width As Long = m_ArtCam.Width()
            Dim height As Long = m_ArtCam.Height()

            lFrameNum = 0
            m_hAvifs = New IO.FileStream(m_AviszLoadFile, IO.FileMode.Open, IO.FileAccess.Read)
            If m_AviszLoadFile.IndexOf(".raw", StringComparison.OrdinalIgnoreCase) > 0 Then
                ' Integer division drops any partial trailing frame; for example, a 640x480 .raw
                ' file of 6144000 bytes holds 6144000 \ 614400 = 10 frames, which makes the slider
                ' range 0 to 9.
                lFrameNum = m_hAvifs.Length \ (width * height * 2)                                                      ' フレーム数を計算
            ElseIf m_AviszLoadFile.IndexOf(".dat", StringComparison.OrdinalIgnoreCase) > 0 Then
                ' .dat frames take 4 bytes per pixel.
                lFrameNum = m_hAvifs.Length \ (width * height * 4)                                                      ' フレーム数を計算
            End If
            trackBarPlayTime.SetRange(0, lFrameNum - 1)
            trackBarPlayTime.BeginInit()
            trackBarPlayTime.Enabled = True
            trackBarPlayTime.Visible = True
            trackBarPlayTime.Select()
            ' Shows the frame at the slider's current value.
            PlayMovie()
        Else
            ' On cancel the previous movie is already closed, so the slider stays off.
            trackBarPlayTime.Enabled = False
        End If
    End Sub
#End Region

#Region " トラバーを動かした時の動作 "
    ''' <summary>
    ''' Each scroll re-reads the selected frame from the open stream.
    ''' </summary>
    Private Sub trackBarPlayTime_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackBarPlayTime.Scroll
        PlayMovie()
    End Sub

#End Region

#Region "動画再生"

    ''' <summary>
    ''' Seeks to frame number × frame bytes and decodes that frame. .raw frames use mode 1 and every
    ''' .dat movie uses mode 2; for example, frame 3 of a 640x480 .dat file starts at 3 × 640 × 480
    ''' × 4 = 3686400.
    ''' </summary>
    Private Sub PlayMovie()
        Dim lFrameNo As Long            ' スライダの位置(=0x00000000 <= lFrameNo <= (lFrameNum-1))
        Dim width As Long
        Dim height As Long
        lFrameNo = trackBarPlayTime.Value
        width = m_ArtCam.Width()
        height = m_ArtCam.Height()
        If Not (0 > lFrameNo) Then
            If m_AviszLoadFile.IndexOf(".raw", StringComparison.OrdinalIgnoreCase) > 0 Then
                ' The offset uses width × height × 2, while the read length m_DisplaySize includes
                ' the row padding.
                m_hAvifs.Seek(width * height * 2 * lFrameNo, IO.SeekOrigin.Begin)
                CreateBitmap(16)
                m_lConvertMono = 1
                Dim buf(m_DisplaySize) As Byte
                m_hAvifs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                SetMonoColor()
            ElseIf m_AviszLoadFile.IndexOf(".dat", StringComparison.OrdinalIgnoreCase) > 0 Then
                m_hAvifs.Seek(width * height * 4 * lFrameNo, IO.SeekOrigin.Begin)
                CreateBitmap(32)
                m_wBpp = 32
                m_lConvertMono = 2
                Dim buf(m_DisplaySize) As Byte
                m_hAvifs.Read(buf, 0, m_DisplaySize)
                replaceDisplayUpper(buf)
                SetMonoColor()
            End If
        End If
        ' イメージ表示
        DrawImage()
    End Sub

#End Region

#Region " ファイルクローズ "
    ''' <summary>
    ''' Hides and empties the slider, then closes any stream; it returns True in every case.
    ''' </summary>
    Private Function movFileClose() As Boolean
        trackBarPlayTime.Enabled = False
        trackBarPlayTime.Visible = False
        trackBarPlayTime.SetRange(0, 0)
        trackBarPlayTime.BeginInit()
        If Not (IsNothing(m_hAvifs)) Then
            m_hAvifs.Close()                                                ' 読み込んでいた AVI ファイルをクローズ
        End If
        Return True
    End Function
#End Region

#Region "ビットマップロック"

    ''' <summary>
    ''' 8bpp always locks, even while another lock is open, because SetMonoColor needs the 16/32bpp
    ''' source and the grayscale target locked at the same time. Other formats lock only when no
    ''' lock is marked open.
    ''' </summary>
    Private Sub LockBitmap(ByVal bpp As Integer)
        If m_LockFlg And bpp <> 8 Then Exit Sub

        Select Case bpp
            Case 8                              'データ型byte
                If m_lConvertMono > 0 Then
                    m_bitmapMonoData = m_bitmapMono.LockBits(New Rectangle(0, 0, m_ArtCam.Width(), m_ArtCam.Height()), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
                Else
                    m_BitmapData = m_Bitmap.LockBits(New Rectangle(0, 0, m_ArtCam.Width(), m_ArtCam.Height()), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
                End If
            Case 16
                ' libgdiplus can neither create nor lock a 16bpp bitmap, so the 16-bit samples are
                ' kept in a 32bpp one: replaceDisplayUpper writes them at the 16bpp row size from
                ' Scan0, in the layout SetMonoColor reads. This bitmap is never drawn.
                m_BitmapData = m_Bitmap.LockBits(New Rectangle(0, 0, m_ArtCam.Width(), m_ArtCam.Height()), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppRgb)
            Case 24
                m_BitmapData = m_Bitmap.LockBits(New Rectangle(0, 0, m_ArtCam.Width(), m_ArtCam.Height()), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Case 32
                m_BitmapData = m_Bitmap.LockBits(New Rectangle(0, 0, m_ArtCam.Width(), m_ArtCam.Height()), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppRgb)
        End Select
        m_LockFlg = True
    End Sub
#End Region

#Region " ビットマップのロック解除 "

    Private Sub UnLockBitmap()
        If Not (m_LockFlg) Then Exit Sub

        ' In the positive modes m_Bitmap stays locked, so its Scan0 stays readable in
        ' SetMonoColor. It is never drawn in those modes, and CreateBitmap disposes it later.
        If m_lConvertMono < 0 Then
            m_Bitmap.UnlockBits(m_BitmapData)
        End If
        m_LockFlg = False
    End Sub
#End Region


#Region " 表示サイズ取得 "
    Private Function GetDisplaySize(ByVal wBpp As Integer) As Long
        ' Height × stride. With the / operator, wBpp / 8 is floating-point, so 24bpp gives exactly
        ' 3 bytes per pixel.
        Return m_ArtCam.Height * (((m_ArtCam.Width * (wBpp / 8) + 3) And -4L))
    End Function
#End Region

#Region " ビットマップ作成 "
    ''' <summary>
    ''' The previous lock is released before any bitmap is replaced. For bpp 8, m_Bitmap is not
    ''' disposed, because in the positive modes the locked 16/32bpp source must survive for
    ''' SetMonoColor.
    ''' </summary>
    Private Sub CreateBitmap(ByVal bpp As Integer)
        UnLockBitmap()
        m_DisplaySize = GetDisplaySize(bpp)
        m_DisplayWidthSize = (m_ArtCam.Width * (bpp / 8) + 3) And -4L
        If Not (IsNothing(m_Bitmap)) And bpp <> 8 Then
            m_Bitmap.Dispose()
        End If

        Select Case bpp
            Case 8                              'データ型byte
                If m_lConvertMono > 0 Then
                    If Not IsNothing(m_bitmapMono) Then m_bitmapMono.Dispose()
                    m_bitmapMono = New Bitmap(m_ArtCam.Width(), m_ArtCam.Height(), Imaging.PixelFormat.Format8bppIndexed)
                    ' The palette has to be set before drawing, or the indexed bytes would not
                    ' show as gray levels.
                    setGraysacalePalette(m_bitmapMono)
                Else
                    m_Bitmap = New Bitmap(m_ArtCam.Width(), m_ArtCam.Height(), Imaging.PixelFormat.Format8bppIndexed)
                    setGraysacalePalette(m_Bitmap)
                End If
            Case 16
                m_Bitmap = New Bitmap(m_ArtCam.Width(), m_ArtCam.Height(), Imaging.PixelFormat.Format32bppRgb)
            Case 24
                m_Bitmap = New Bitmap(m_ArtCam.Width(), m_ArtCam.Height(), Imaging.PixelFormat.Format24bppRgb)
            Case 32
                m_Bitmap = New Bitmap(m_ArtCam.Width(), m_ArtCam.Height(), Imaging.PixelFormat.Format32bppRgb)
        End Select
        LockBitmap(bpp)
    End Sub
#End Region


#Region " OnPaint "
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not (m_Bitmap Is Nothing) Or Not (m_bitmapMono Is Nothing) Then
            ' Repaints from the stored bitmaps, so the image survives the window being covered or
            ' resized.
            DrawImage()
        End If
    End Sub
#End Region

#Region "イメージ表示"
    Private Sub DrawImage()
        ' GDI+ cannot draw a locked bitmap, so any lock still open is released first.
        UnLockBitmap()
        Dim e As Graphics = CreateGraphics()
        If m_lConvertMono < 0 Then
            e.DrawImage(m_Bitmap, New Rectangle(0, 0, m_ArtCam.Width, m_ArtCam.Height))
        Else
            e.DrawImage(m_bitmapMono, New Rectangle(0, 0, m_ArtCam.Width, m_ArtCam.Height))
        End If
        If m_lConvertMono = 2 Then
            ' The relative mode prints Single values with one decimal place; the absolute mode
            ' prints integers.
            e.DrawString(String.Format("min: {0:F1}" & vbTab & "     max: {1:F1}", m_fMinT, m_fMaxT), Font, Brushes.White, 0, 0)
        ElseIf m_lConvertMono = 3 Then
            e.DrawString(String.Format("min: {0:D1}" & vbTab & "     max: {1:D1}", m_lMinT, m_lMaxT), Font, Brushes.White, 0, 0)
        End If
        e.Dispose()
    End Sub
#End Region

#Region " グレースケールバレット作成 "
    ''' <summary>
    ''' Maps each index i to the gray color (i, i, i), so a byte value is shown directly as its
    ''' brightness.
    ''' </summary>
    Private Function setGraysacalePalette(ByVal bitmap As Bitmap) As Integer
        Dim pallet As Imaging.ColorPalette = bitmap.Palette
        Dim i As Integer = 0
        For i = 0 To 255
            pallet.Entries(i) = Color.FromArgb(i, i, i)
        Next
        bitmap.Palette = pallet
    End Function
#End Region

#Region " モノクロ化 "
    ''' <summary>
    ''' Needs m_Bitmap locked and holding the frame. The first pass finds the minimum and maximum,
    ''' and the second maps each sample linearly onto 0 to 255. For example, with min 1000 and max
    ''' 3000, a sample of 2000 gives 1000 × 255 / 2000 = 127.5, which becomes 128 when stored in a
    ''' Long.
    ''' </summary>
    Public Function SetMonoColor() As Integer
        CreateBitmap(8)
        Dim pd As IntPtr
        Dim pm As IntPtr
        Dim dw As Integer

        Dim lMaxTemp As Long
        Dim lMinTemp As Long
        Dim lDeltaTemp As Long
        Dim lReadData As Long
        Dim lNewData As Long
        Dim fMaxTemp As Single
        Dim fMinTemp As Single
        Dim fDeltaTemp As Single
        Dim fReadData As Single
        Dim fNewData As Single
        Dim wWriteData As Byte

        dw = 0
        lMaxTemp = 0
        ' Integer modes start at min 10000 and max 0, so frames whose samples all exceed 10000
        ' keep the minimum at 10000.
        lMinTemp = 10000
        lDeltaTemp = 0

        fMaxTemp = -10000
        fMinTemp = 10000
        fDeltaTemp = 0

        pd = m_BitmapData.Scan0
        pm = m_bitmapMonoData.Scan0

        If m_lConvertMono = 1 Then
            'テンポラリ
            For dw = 0 To (m_DisplaySize - 1)
                ' Reads the dw-th signed 16-bit sample, found at byte offset dw × 2.
                lReadData = Marshal.ReadInt16(pd, (dw * 2))
                If (lReadData < lMinTemp) Then
                    lMinTemp = lReadData
                End If
                If (lReadData > lMaxTemp) Then
                    lMaxTemp = lReadData
                End If
            Next
            lDeltaTemp = lMaxTemp - lMinTemp
        ElseIf m_lConvertMono = 2 Then
            '相対
            For dw = 0 To (m_DisplaySize - 1)
                fReadData = m_MainFrom.GetByteToSingle(pd, dw)
                If (fReadData < fMinTemp) Then
                    fMinTemp = fReadData
                End If
                If (fReadData > fMaxTemp) Then
                    fMaxTemp = fReadData
                End If
            Next
            fDeltaTemp = fMaxTemp - fMinTemp
        ElseIf m_lConvertMono = 3 Then
            '絶対
            For dw = 0 To (m_DisplaySize - 1)
                ' The array is zero past the bytes that were copied, and those zeros also count
                ' toward the minimum.
                lReadData = m_pLongsrc(dw)
                If (lReadData < lMinTemp) Then
                    lMinTemp = lReadData
                End If
                If (lReadData > lMaxTemp) Then
                    lMaxTemp = lReadData
                End If
            Next
            lDeltaTemp = lMaxTemp - lMinTemp
        End If

        If (m_lConvertMono = 1) Then
            '16bppの双極子から8ビットモノクロ化作成
            If (lDeltaTemp <> 0) Then
                For dw = 0 To (m_DisplaySize - 1)
                    lReadData = Marshal.ReadInt16(pd, (dw * 2))
                    lNewData = ((lReadData - lMinTemp) * Byte.MaxValue) / lDeltaTemp
                    If (lNewData <= 0) Then
                        lNewData = 0
                    End If
                    If (lNewData >= 256) Then
                        lNewData = Byte.MaxValue
                    End If
                    wWriteData = Convert.ToByte(lNewData)
                    Marshal.WriteByte(pm, dw, wWriteData)
                Next
                'エリアに最小・最大温度を記憶
                m_lMinT = lMinTemp
                m_lMaxT = lMaxTemp
            End If
        ElseIf (m_lConvertMono = 2) Then
            '32bppの相対双極子から8ビットモノクロ化作成
            If (fDeltaTemp <> 0) Then
                For dw = 0 To (m_DisplaySize - 1)
                    fReadData = m_MainFrom.GetByteToSingle(pd, dw)
                    fNewData = ((fReadData - fMinTemp) * Byte.MaxValue) / fDeltaTemp
                    ' A negative reading is written as 0 whatever its scaled value. For example,
                    ' with min -5 and max 15, a reading of -1 scales to 51 but is written as 0.
                    If (fReadData < 0) Then
                        wWriteData = 0
                    ElseIf (fNewData > Byte.MaxValue) Then
                        wWriteData = Byte.MaxValue
                    Else
                        ' CByte rounds to the nearest value, so 127.5 becomes 128.
                        wWriteData = CByte(fNewData)
                    End If
                    Marshal.WriteByte(pm, dw, wWriteData)
                Next
                'エリアに最小・最大温度を記憶
                m_fMinT = fMinTemp
                m_fMaxT = fMaxTemp
            End If
        ElseIf (m_lConvertMono = 3) Then
            '32bppの絶対双極子から8ビットモノクロ化作成
            If (lDeltaTemp <> 0) Then
                For dw = 0 To (m_DisplaySize - 1)
                    lReadData = m_pLongsrc(dw)
                    lNewData = ((lReadData - lMinTemp) * Byte.MaxValue) / lDeltaTemp
                    If (lNewData <= 0) Then
                        lNewData = 0
                    End If
                    If (lNewData >= 256) Then
                        lNewData = Byte.MaxValue
                    End If
                    wWriteData = Convert.ToByte(lNewData)
                    Marshal.WriteByte(pm, dw, wWriteData)
                Next
            End If
            'エリアに最小・最大温度を記憶
            m_lMinT = lMinTemp
            m_lMaxT = lMaxTemp
        End If
        ' Releases the grayscale bitmap so DrawImage can draw it.
        m_bitmapMono.UnlockBits(m_bitmapMonoData)
    End Function
#End Region

#Region "上下反転表示"
    ''' <summary>
    ''' Copies the source rows last-first into the locked bitmap, flipping the image vertically. pos
    ''' advances without gaps, which relies on the bitmap stride matching m_DisplayWidthSize. For
    ''' example, with a stride of 1280, the first bitmap row comes from source bytes starting at
    ''' (uHeight - 1) × 1280.
    ''' </summary>
    Private Function replaceDisplayUpper(ByVal srcBuf As Byte()) As Integer
        Dim y, sum, pos As Integer
        Dim pDst As IntPtr = m_BitmapData.Scan0

        If m_lConvertMono = 3 Then
            ' A pixel's long can have four nonzero bytes, so the array holds every byte of the frame.
            ' ReDim takes an upper bound, so it has m_DisplaySize+1 bytes.
            ReDim m_pLongsrc(m_DisplaySize)
        End If

        sum = 0
        pos = 0
        For y = uHeight - 1 To 0 Step -1
            For x As Integer = 0 To m_DisplayWidthSize - 1
                Dim w As Integer = y * m_DisplayWidthSize

                Dim wReadData As Byte = srcBuf(w + x)

                Marshal.WriteByte(pDst, pos, wReadData)

                pos += 1
                '最大・最小温度
                If (m_lConvertMono = 3 And wReadData > 0) Then
                    m_pLongsrc(sum) = wReadData
                    sum += 1
                End If
            Next
        Next
    End Function
#End Region

End Class
