Imports System.Drawing.Imaging
Imports Sample_VB.ArtCamSdk

''' <summary>
''' The main window's camera jobs, with the driver stand-in behind CArtCam.
''' </summary>
Public Class CameraTests
    ''' <summary>
    ''' Loading the 384P2 driver puts the driver and version in the title, checks its menu item,
    ''' names the first two device items and selects the first. The third keeps the text "1" and
    ''' stays disabled.
    ''' </summary>
    <Fact>
    Public Sub LoadingADriverNamesItsVersionAndDevices()
        Dim main = NewMainForm()
        Assert.Equal("Sample_VB Thermograph Camera 384P2 Ver.1010", main.Text)
        Assert.True(main.menuDll384p2.Checked)
        Assert.Equal("Thermo384-1", main.menuDev1.Text)
        Assert.Equal("Thermo384-2", main.menuDev2.Text)
        Assert.True(main.menuDev2.Enabled)
        Assert.Equal("1", main.menuDev3.Text)
        Assert.False(main.menuDev3.Enabled)
        Assert.True(main.menuDev1.Checked)
        main.menuClose.PerformClick()

        Dim cam As New CArtCam()
        ' A type outside the enum is refused and leaves the object uninitialized.
        Assert.False(cam.LoadLibrary(CType(99, ARTCAM_CAMERATYPE)))
        Assert.False(cam.IsInit())
    End Sub

    <Fact>
    Public Sub EveryListedTypeLoadsWithItsOwnExports()
        ' Checks every member of ARTCAM_CAMERATYPE. The expected width comes from the member's
        ' name: one containing 384 gives 384, one containing 320 gives 320, and any other gives
        ' 640.
        For Each type As ARTCAM_CAMERATYPE In [Enum].GetValues(GetType(ARTCAM_CAMERATYPE))
            Using cam As New CArtCam()
                Assert.True(cam.LoadLibrary(type), type.ToString())
                Assert.Equal(CInt(type), cam.GetDllType())
                cam.Initialize(IntPtr.Zero)
                Assert.Equal(If(type.ToString().Contains("384"), 384, If(type.ToString().Contains("320"), 320, 640)), cam.Width())
                Assert.NotEqual(0, cam.SetCameraType(type))
                ' Switching to an unknown type returns 0 and records the parameter error, even
                ' though a driver is loaded.
                Assert.Equal(0, cam.SetCameraType(CType(99, ARTCAM_CAMERATYPE)))
                Assert.Equal(CInt(ARTCAMSDK_ERROR.ARTCAMSDK_PARAM), cam.GetLastError())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub PreviewPaintsEachFrameAndShowsTheRate()
        Dim main = NewMainForm()
        main.menuPreview.PerformClick()
        Pump(1500)
        ' The panel reads "FPS: " followed by the rate. Removing the prefix leaves the number,
        ' which must lie between 5 and 100 after 1.5 s of pumping.
        Dim fps As Double = Double.Parse(main.StatusBarFps.Text.Substring("FPS: ".Length))
        Assert.InRange(fps, 5, 100)
        Assert.True(main.menuSave.Enabled And main.menuRec.Enabled)
        main.menuStop.PerformClick()
        Pump(100)
        ' The paused frame is on the screen as the driver coloured it.
        Dim shown As New Bitmap(384, 288, PixelFormat.Format24bppRgb)
        Using g = Graphics.FromImage(shown)
            ' Copies the client area from the screen, so the window must be visible and uncovered.
            ' Its top-left 384x288 pixels must equal the driver's colour frame (form 2) for the
            ' newest ID.
            g.CopyFromScreen(main.PointToScreen(Point.Empty), Point.Empty, shown.Size)
        End Using
        Assert.Equal(FrameBytes(main.m_ArtCam, main.m_ArtCam.GetNewID(), 2), Pixels(shown, PixelFormat.Format24bppRgb, 3))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub SnapshotDrawsTheFrameOfItsID()
        Dim main = NewMainForm()
        main.menuShotCut.PerformClick()
        ' The ID is read right after the one-shot. Pumping must not bring a newer frame, because a
        ' snapshot does not start continuous capture.
        Dim id As UInteger = main.m_ArtCam.GetNewID()
        Pump(200)
        Assert.Equal(id, main.m_ArtCam.GetNewID())
        Assert.Equal(FrameBytes(main.m_ArtCam, id, 2), Pixels(Field(main, "m_Bitmap"), PixelFormat.Format24bppRgb, 3))
        ' Recording stays disabled after a snapshot, whereas it is enabled once a preview runs.
        Assert.False(main.menuRec.Enabled)
        ' No memory, or too little, is refused.
        Assert.Equal(0, main.m_ArtCam.GetRaw(id, IntPtr.Zero, 384 * 288 * 2))
        Assert.Equal(CInt(ARTCAMSDK_ERROR.ARTCAMSDK_PARAM), main.m_ArtCam.GetLastError())
        ' A 10-byte size is refused even with a real buffer, because the colour frame needs
        ' 384*288*3 bytes.
        Assert.Equal(0, main.m_ArtCam.GetColor(id, Field(main, "m_TempData"), 10))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub GreyDisplayFollowsTheColourRange()
        Dim main = NewMainForm()
        Dim cam = main.m_ArtCam
        main.MenuColorMono.PerformClick()
        Assert.Equal("カラー表示", main.MenuColorMono.Text)
        ' With a fixed range of 3000..3200, each grey level is (count - 3000) * 255 / 200, rounded
        ' and clamped to 0..255. For example, 3100 gives 127.5, which rounds to 128, and 3250
        ' gives 318.75, which clamps to 255.
        cam.SetParam(ARTCAM_PARAM.PARAM_COLOR_AUTO, 0)
        cam.SetParam(ARTCAM_PARAM.PARAM_COLOR_MIN, 3000)
        cam.SetParam(ARTCAM_PARAM.PARAM_COLOR_MAX, 3200)
        main.menuShotCut.PerformClick()
        Dim raw = Counts(cam, cam.GetNewID())
        Dim expected = raw.Select(Function(v) CByte(Math.Max(0, Math.Min(255, Math.Round((CInt(v) - 3000) * 255 / 200))))).ToArray()
        ' Makes sure some pixel is saturated, so the upper clamp is actually checked.
        Assert.Contains(CByte(255), expected)
        Assert.Equal(expected, Pixels(Field(main, "m_BitmapMono"), PixelFormat.Format8bppIndexed, 1))
        ' An empty range splits the picture at its value.
        cam.SetParam(ARTCAM_PARAM.PARAM_COLOR_MAX, 3000)
        main.menuShotCut.PerformClick()
        ' A count of exactly 3000 maps to 0; only counts above it become 255.
        expected = Counts(cam, cam.GetNewID()).Select(Function(v) CByte(If(v > 3000, 255, 0))).ToArray()
        Assert.Equal(expected, Pixels(Field(main, "m_BitmapMono"), PixelFormat.Format8bppIndexed, 1))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub PauseHoldsTheFrameAndStartResumes()
        Dim main = NewMainForm()
        ' Pressing pause with nothing running leaves the item on its pause label.
        main.menuStop.PerformClick()
        Assert.Equal("一時停止", main.menuStop.Text)
        main.menuPreview.PerformClick()
        Pump(300)
        main.menuStop.PerformClick()
        Assert.Equal("開始", main.menuStop.Text)
        ' Pausing a running preview switches the label to the start text and sets PARAM_PAUSE to
        ' 1. The frame ID then stays fixed until capture resumes.
        Assert.Equal(1, main.m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_PAUSE))
        Dim held As UInteger = main.m_ArtCam.GetNewID()
        Pump(300)
        Assert.Equal(held, main.m_ArtCam.GetNewID())
        main.menuStop.PerformClick()
        Assert.Equal("一時停止", main.menuStop.Text)
        Pump(300)
        ' Frame IDs grow as frames arrive, so a larger ID shows that capture has resumed.
        Assert.True(main.m_ArtCam.GetNewID() > held)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub ChoosingADeviceSwitchesTheCamera()
        Dim main = NewMainForm()
        main.menuShotCut.PerformClick()
        ' The first pixel reads about 20 degrees on device 1 and about 23 on device 2, which is
        ' how the assertions tell the two cameras apart.
        Assert.InRange(Temperatures(main.m_ArtCam, main.m_ArtCam.GetNewID())(0), 19.5, 20.5)
        main.menuDev2.PerformClick()
        Assert.True(main.menuDev2.Checked)
        Assert.False(main.menuDev1.Checked)
        main.menuShotCut.PerformClick()
        Assert.InRange(Temperatures(main.m_ArtCam, main.m_ArtCam.GetNewID())(0), 22.5, 23.5)
        ' Camera number 2 is refused, which matches the disabled third device item.
        Assert.Equal(0, main.m_ArtCam.SetCameraNumber(2))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub ADeviceOrAnotherDriverCanBeChosenBeforeAnyPicture()
        ' Starts without a driver. Device and driver choices must be accepted in any order, even
        ' before any frame exists, and switching to 640P2 rebuilds the bitmap 640 pixels wide.
        Dim main = NewMainForm(False)
        main.menuDev2.PerformClick()
        Assert.True(main.menuDev2.Checked)
        main.menuDll384p2.PerformClick()
        main.menuShotCut.PerformClick()
        main.menuDll640p2.PerformClick()
        main.menuDev1.PerformClick()
        Assert.Equal(640, CType(Field(main, "m_Bitmap"), Bitmap).Width)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub CursorShowsRawValueAndTemperatureOfThePixelAtEachScale()
        Dim main = NewMainForm()
        main.menuShotCut.PerformClick()
        Dim id As UInteger = main.m_ArtCam.GetNewID()
        Dim raw = Counts(main.m_ArtCam, id)
        Dim temp = Temperatures(main.m_ArtCam, id)
        ' The pixel at (10, 20) in a 384-wide row-major frame has index 20*384+10 = 7690. At 2x
        ' scale, the mouse point (21, 41) maps to (10, 20) by integer halving.
        Dim i As Integer = 20 * 384 + 10
        main.MenuScale2x.PerformClick()
        Raise(main, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 21, 41, 0))
        Assert.Equal("X: 10  Y: 20", main.StatusBarPoint.Text)
        Assert.Equal(raw(i).ToString(), main.StatusBarRawData.Text)
        Assert.Equal(temp(i).ToString("F1") + "℃", main.StatusBarTempData.Text)
        ' Past the picture nothing changes.
        Raise(main, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 384 * 2, 5, 0))
        Assert.Equal("X: 10  Y: 20", main.StatusBarPoint.Text)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub InternalTemperatureIsPolled()
        Dim main = NewMainForm()
        ' A 100 ms interval lets several ticks fit in the 400 ms pump. Substring(5) skips the
        ' five-character label before the temperature.
        main.Timer1.Interval = 100
        Pump(400)
        Assert.StartsWith("内部温度:", main.StatusBarIntTemp.Text)
        Assert.InRange(Double.Parse(main.StatusBarIntTemp.Text.Substring(5)), 25, 40)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub AFailingCallShowsItsErrorInTheStatusBar()
        Dim main = NewMainForm()
        ' Camera number 5 fails at once with 0. The status text is checked only after messages
        ' have been pumped.
        Assert.Equal(0, main.m_ArtCam.SetCameraNumber(5))
        Pump(300)
        Assert.Equal("利用不可能なデバイスにアクセスしようとしました", main.statusBarPanelERROR.Text)
        ' A width of 1 is rejected as a parameter error, and its message replaces the previous
        ' one.
        main.m_ArtCam.SetParam(ARTCAM_PARAM.PARAM_WIDTH, 1)
        Pump(300)
        Assert.Equal("引数が異常です", main.statusBarPanelERROR.Text)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub ExitReleasesTheCameraAndCloses()
        Dim main = NewMainForm()
        Dim cam = main.m_ArtCam
        main.menuPreview.PerformClick()
        ' Closing during a preview must stop capture and release the driver. Afterwards IsInit is
        ' false and GetNewID returns 0.
        main.menuClose.PerformClick()
        Assert.True(main.IsDisposed)
        Assert.False(cam.IsInit())
        Assert.Equal(0, cam.GetNewID())
    End Sub
End Class
