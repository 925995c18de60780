Imports System.Text
Imports Sample_VB.ArtCamSdk

''' <summary>
''' The camera settings dialog, the IP address dialog, and the calls of LAN, GigE and table cameras.
''' </summary>
Public Class SetupAndNetworkTests
    <Fact>
    Public Sub CameraSettingsShowTheFieldsAndWriteNewValues()
        Dim main = NewMainForm()
        Dim cam = main.m_ArtCam
        ' Kept to show that a blank wait-time box changes neither the camera nor the main window.
        Dim waitTime As Long = main.m_lWaiteTime
        ' Registered before the click because the settings dialog blocks it. The first assertions
        ' check that Load copied the main window's fields into the controls.
        WhenShown("SetupForm", Sub(f)
                                   Dim setup = CType(f, Sample_VB.SetupForm)
                                   Assert.Equal(main.m_lColorMAX.ToString(), setup.textBoxColorMax.Text)
                                   Assert.True(setup.checkBoxColorAuto.Checked)
                                   Assert.True(setup.checkBoxShowMirror.Checked)
                                   Assert.Equal(0, setup.comboBoxRange.SelectedIndex)
                                   ' TypeKey checks only the key filter; the texts are then set
                                   ' directly.
                                   TypeKey(setup.textBoxColorMin, "7"c, True)
                                   TypeKey(setup.textBoxColorMin, "x"c, False)
                                   ' Auto colour is turned off so the fixed 3000..3500 range is
                                   ' used, and index 2 selects the high range.
                                   setup.checkBoxColorAuto.Checked = False
                                   setup.textBoxColorMin.Text = "3000"
                                   setup.textBoxColorMax.Text = "3500"
                                   setup.comboBoxRange.SelectedIndex = 2
                                   setup.checkBoxAutoNuc.Checked = True
                                   setup.textBoxWaitTime.Text = ""
                                   setup.buttonOK.PerformClick()
                               End Sub)
        main.menuSetup.PerformClick()
        Assert.Equal(0, cam.GetParam(ARTCAM_PARAM.PARAM_COLOR_AUTO))
        Assert.Equal(3000, cam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MIN))
        Assert.Equal(3500, cam.GetParam(ARTCAM_PARAM.PARAM_COLOR_MAX))
        Assert.Equal(CInt(RANGE.RANGE_HI), cam.GetRange())
        Assert.True(cam.IsNucAuto())
        ' The main window's fields hold what the camera read back, not the raw control values.
        Assert.Equal({0L, 3000L, 3500L, 2L}, {main.m_lColorAuto, main.m_lColorMIN, main.m_lColorMAX, CLng(main.m_lRange)})
        Assert.True(main.m_bAutoNuc)
        Assert.Equal(waitTime, main.m_lWaiteTime)
        Assert.Equal(waitTime, cam.GetParam(ARTCAM_PARAM.PARAM_WAITTIME))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub IpAddressItemOpensTheDialogForTheLoadedType()
        Dim main = NewMainForm()
        Assert.Same(main.menuSetup_, main.menuSetIp.Parent)
        Dim boxes As TextBox() = Nothing
        WhenShown("IpSetForm", Sub(f)
                                   ' Collected before OK is pressed. For the 384P2 type all ten
                                   ' address boxes are disabled.
                                   boxes = f.Controls.OfType(Of TextBox)().ToArray()
                                   CType(f, Sample_VB.IpSetForm).buttonOK.PerformClick()
                               End Sub)
        main.menuSetIp.PerformClick()
        Assert.Equal(10, boxes.Length)
        Assert.All(boxes, Sub(b) Assert.False(b.Enabled))
        main.menuClose.PerformClick()
    End Sub

    ''' <summary>
    ''' m_CameraType is set before Show, so the boxes are enabled for that type when the dialog
    ''' loads.
    ''' </summary>
    Private Function OpenIpSet(ByVal type As Integer) As Sample_VB.IpSetForm
        Dim form As New Sample_VB.IpSetForm()
        form.m_CameraType = type
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub IpSetFormTakesAnIpAddressForALanType()
        ' Type 3 enables the IP boxes and disables the MAC boxes.
        Dim form = OpenIpSet(3)
        Assert.True(form.textBoxIp_1.Enabled And form.textBoxIp_4.Enabled)
        Assert.False(form.textBoxMac_1.Enabled Or form.textBoxMac_6.Enabled)
        TypeKey(form.textBoxIp_1, "5"c, True)
        TypeKey(form.textBoxIp_1, "a"c, False)
        ' Backspace passes the filter as a control key.
        TypeKey(form.textBoxIp_1, ControlChars.Back, True)
        form.textBoxIp_1.Text = "127"
        form.textBoxIp_2.Text = "0"
        form.textBoxIp_3.Text = "0"
        form.textBoxIp_4.Text = "1"
        form.buttonOK.PerformClick()
        Dim address() As Byte = Nothing
        ' The second argument is the expected length: 4 succeeds for an IP address, and 5 fails.
        Assert.True(form.GetAddress(address, 4))
        Assert.Equal(New Byte() {127, 0, 0, 1}, address)
        Assert.False(form.GetAddress(address, 5))

        ' An empty box, or a part above 255, keeps the address that was there before.
        For Each part As String In {"", "300"}
            form = OpenIpSet(3)
            ' m_IpAdd seeds the earlier address. An empty part does not parse and 300 does not fit
            ' in a byte, so either way the whole address is kept.
            form.m_IpAdd = New Byte() {127, 0, 0, 2}
            form.textBoxIp_3.Text = part
            form.buttonOK.PerformClick()
            form.GetAddress(address, 4)
            Assert.Equal(New Byte() {127, 0, 0, 2}, address)
        Next
    End Sub

    <Fact>
    Public Sub IpSetFormTakesAMacAddressForAGigEType()
        Dim form = OpenIpSet(6)
        Assert.False(form.textBoxIp_1.Enabled Or form.textBoxIp_4.Enabled)
        Assert.True(form.textBoxMac_1.Enabled And form.textBoxMac_6.Enabled)
        ' Type 6 enables the six MAC boxes, which start filled so that the third reads C1. Hex
        ' digits pass the key filter and 'g' does not.
        Assert.Equal("C1", form.textBoxMac_3.Text)
        TypeKey(form.textBoxMac_1, "f"c, True)
        TypeKey(form.textBoxMac_1, "g"c, False)
        ' MAC parts are read as hex, so "0a" becomes &HA. The untouched boxes keep their initial
        ' values.
        form.textBoxMac_6.Text = "0a"
        form.buttonOK.PerformClick()
        Dim address() As Byte = Nothing
        Assert.True(form.GetAddress(address, 6))
        Assert.Equal(New Byte() {0, &H26, &HC1, 0, 0, &HA}, address)

        ' A part above FF keeps the address that was there before.
        form = OpenIpSet(6)
        form.textBoxMac_1.Text = "100"
        form.buttonOK.PerformClick()
        form.GetAddress(address, 6)
        ' With no earlier address, the rejected entry yields six zero bytes.
        Assert.Equal(New Byte() {0, 0, 0, 0, 0, 0}, address)
    End Sub

    ''' <summary>
    ''' Loads and initializes a driver of the given type with no window handle.
    ''' </summary>
    Private Function Camera(ByVal type As ARTCAM_CAMERATYPE) As CArtCam
        Dim cam As New CArtCam()
        Assert.True(cam.LoadLibrary(type))
        cam.Initialize(IntPtr.Zero)
        Return cam
    End Function

    <Fact>
    Public Sub LanCameraTakesItsAddress()
        Using cam = Camera(ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN)
            ' After the address is set, device 0 reports a name that contains it.
            Assert.NotEqual(0, cam.SetIpAddress(127, 0, 0, 1))
            Dim name As New StringBuilder(256)
            Assert.True(cam.IsCameraEnable(0, name, 256))
            Assert.Contains("127.0.0.1", name.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub GigECamerasAreListedAndConnectedByMac()
        Using cam = Camera(ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640GIGE)
            ' Two cameras are listed, so index 2 is beyond them and GetDeviceName fails.
            Assert.Equal(2, cam.EnumDevice(New StringBuilder(256)))
            Dim name As New StringBuilder(256)
            Assert.NotEqual(0, cam.GetDeviceName(0, name, 256))
            Assert.Contains("00-26-C1-00-00-01", name.ToString())
            Assert.Equal(0, cam.GetDeviceName(2, name, 256))
            ' Connecting to a listed MAC succeeds. An unlisted MAC fails with the disabled-device
            ' error, and device number 2 is refused.
            Assert.NotEqual(0, cam.ConnectToCamera(New Byte() {0, &H26, &HC1, 0, 0, 2}))
            Assert.NotEqual(0, cam.SetDeviceNumber(0))
            Assert.Equal(0, cam.ConnectToCamera(New Byte() {0, &H26, &HC1, 0, 0, 9}))
            Assert.Equal(CInt(ARTCAMSDK_ERROR.ARTCAMSDK_DISABLEDDEVICE), cam.GetLastError())
            Assert.Equal(0, cam.SetDeviceNumber(2))
        End Using
    End Sub

    <Fact>
    Public Sub OffsetAndThermoTablesAreKeptAndUsed()
        Using cam = Camera(ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P)
            Dim found As Boolean
            ' An offset of 3.0 stored for count 100 reads back with found set, while an unset
            ' count reports not found.
            Assert.NotEqual(0, cam.SetOffsetValue(100, 3.0))
            Assert.Equal(3, cam.GetOffsetValue(100, found))
            Assert.True(found)
            cam.GetOffsetValue(101, found)
            Assert.False(found)

            Dim id As UInteger = cam.OneShot()
            Dim counts As UShort = Helpers.Counts(cam, id)(0)
            ' Confirms the pixel is not already 99, so the table's effect can be seen. After 99
            ' degrees is set for its count, the converted temperature becomes exactly 99.
            Assert.NotEqual(99.0F, Temperatures(cam, id)(0))
            Assert.NotEqual(0, cam.SetThermoTable(counts, 99.0))
            Assert.Equal(99, cam.GetThermoTable(counts, found))
            Assert.True(found)
            Assert.Equal(99.0F, Temperatures(cam, id)(0))

            ' Once the driver is unloaded, no table call reaches it.
            cam.FreeLibrary()
            ' After FreeLibrary, both the offset and thermo-table calls return 0.
            Assert.Equal(0, cam.SetOffsetValue(100, 3.0))
            Assert.Equal(0, cam.GetThermoTable(counts, found))
        End Using
    End Sub
End Class
