Imports System.Drawing.Imaging
Imports System.IO
Imports Sample_VB.ArtCamSdk

''' <summary>
''' Save, record, temperature table and replay: what the driver stand-in writes and the forms read.
''' </summary>
Public Class FileTests
    ''' <summary>
    ''' Frame size of the 384P2 driver, which every test in this class loads.
    ''' </summary>
    Private Const W As Integer = 384, H As Integer = 288

    ''' <summary>
    ''' Deletes leftovers from earlier runs whose names start with name, because saved files carry
    ''' added suffixes such as _I or _D. Returns the bare path for use as a dialog answer.
    ''' </summary>
    Private Function NewName(ByVal name As String) As String
        For Each old As String In Directory.GetFiles(TempDir, name + "*")
            File.Delete(old)
        Next
        Return Path.Combine(TempDir, name)
    End Function

    ''' <summary>Rows of a frame in the other order, as the files hold them.</summary>
    Private Function Flip(ByVal data As Byte(), ByVal rowBytes As Integer) As Byte()
        Dim result(data.Length - 1) As Byte
        For y As Integer = 0 To data.Length \ rowBytes - 1
            Array.Copy(data, y * rowBytes, result, data.Length - (y + 1) * rowBytes, rowBytes)
        Next
        Return result
    End Function

    <Fact>
    Public Sub SaveWritesTheFrameUnderTheSuffixOfItsType()
        Dim main = NewMainForm()
        main.menuShotCut.PerformClick()
        Dim id As UInteger = main.m_ArtCam.GetNewID()
        Dim name As String = NewName("save")
        ' The .bmp answer produces name_I.bmp and the .raw answer name_D.raw, so the saved name
        ' gains a suffix for its type.
        WhenFileDialogShown(name + ".bmp", 1)
        main.menuSave.PerformClick()
        WhenFileDialogShown(name + ".raw", 8)
        main.menuSave.PerformClick()

        Using saved As New Bitmap(name + "_I.bmp")
            Assert.Equal(FrameBytes(main.m_ArtCam, id, 2), Pixels(saved, PixelFormat.Format24bppRgb, 3))
        End Using
        ' The raw file holds the counts with their rows bottom-up, so the driver's frame is
        ' flipped before comparing.
        Assert.Equal(Flip(FrameBytes(main.m_ArtCam, id, 0), W * 2), File.ReadAllBytes(name + "_D.raw"))
        ' A file dialog filter alternates description and pattern, so halving the number of
        ' pipe-separated parts gives 14 file types, matching save types 0 to 13.
        Assert.Equal(14, main.GetFileHeader(-1).Filter.Split("|"c).Length \ 2)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub SaveWritesEveryTypeInItsFormatAndFailsOnAPathThatCannotBeWritten()
        Dim main = NewMainForm()
        main.menuShotCut.PerformClick()
        Dim name As String = NewName("types")
        Dim saved As New Dictionary(Of Integer, Byte())
        For type As Integer = 0 To 13
            ' GetLastFileName adds the suffix and extension for each type to name.
            Dim file As String = main.GetLastFileName(name, type)
            Assert.NotEqual(0, main.m_ArtCam.Save(New Text.StringBuilder(file), CType(type, FILESAVETYPE)))
            saved(type) = IO.File.ReadAllBytes(file)
        Next
        Dim head = Function(type As Integer, count As Integer) BitConverter.ToString(saved(type), 0, count)
        ' These are the standard file signatures: BM for the bitmap, FF D8 for JPEG, the PNG
        ' signature, and II*\0 for little-endian TIFF.
        Assert.Equal("42-4D", head(0, 2))
        Assert.Equal({"FF-D8", "FF-D8", "FF-D8"}, {head(2, 2), head(3, 2), head(4, 2)})
        ' The three JPEG types are told apart by size alone, each one smaller than the one before.
        Assert.True(saved(2).Length > saved(3).Length And saved(3).Length > saved(4).Length)
        Assert.Equal({"89-50-4E-47", "89-50-4E-47"}, {head(5, 4), head(8, 4)})
        ' Byte 24 of a PNG is the bit depth in its IHDR chunk: 8 for type 5 and 16 for type 8.
        Assert.Equal({8, 16}, {CInt(saved(5)(24)), CInt(saved(8)(24))})
        Assert.Equal({"49-49-2A-00", "49-49-2A-00"}, {head(6, 4), head(9, 4)})
        ' The headerless types have exact sizes. 1152*H equals W*H*3 colour bytes, type 7 takes
        ' two bytes a pixel, types 10 and 11 one byte, and types 12 and 13 four bytes.
        Assert.Equal({1152 * H, W * H * 2, W * H, W * H, W * H * 4, W * H * 4},
                     {1, 7, 10, 11, 12, 13}.Select(Function(t) saved(t).Length).ToArray())

        ' When the target folder does not exist, Save returns 0 and the file-not-found text
        ' appears once messages are pumped.
        Assert.Equal(0, main.m_ArtCam.Save(New Text.StringBuilder(Path.Combine(TempDir, "none", "x_I.bmp")), FILESAVETYPE.FILETYPE_IMAGE_BITMAP))
        Pump(300)
        Assert.Equal("指定したファイルが見つかりません", main.statusBarPanelERROR.Text)
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub RecordingWritesWholeFramesAndTheDialogReadsItsStateBack()
        Dim main = NewMainForm()
        main.menuPreview.PerformClick()
        Dim name As String = NewName("rec")
        ' Registered before the menu click because the click does not return until the record
        ' dialog closes. The handler then runs inside that dialog's modal loop.
        WhenShown("RecordForm", Sub(f)
                                    Dim rec = CType(f, Sample_VB.RecordForm)
                                    Assert.Equal("録画開始", rec.buttonRec.Text)
                                    rec.comboBoxRec.SelectedIndex = 1
                                    WhenFileDialogShown(name + ".raw")
                                    rec.buttonRec.PerformClick()
                                    Assert.Equal("録画停止", rec.buttonRec.Text)
                                    rec.buttonClose.PerformClick()
                                End Sub)
        main.menuRec.PerformClick()
        ' Preview keeps running for half a second after the dialog has closed, so recording
        ' continues without it.
        Pump(500)
        WhenShown("RecordForm", Sub(f)
                                    Dim rec = CType(f, Sample_VB.RecordForm)
                                    Assert.Equal("録画停止", rec.buttonRec.Text)
                                    ' The reopened dialog shows the running state and the chosen
                                    ' mode again.
                                    Assert.Equal(1, rec.comboBoxRec.SelectedIndex)
                                    rec.buttonRec.PerformClick()
                                    Assert.Equal("録画開始", rec.buttonRec.Text)
                                    rec.buttonClose.PerformClick()
                                End Sub)
        main.menuRec.PerformClick()
        Assert.Equal(0, main.m_ArtCam.GetParam(ARTCAM_PARAM.PARAM_REC))
        Dim length As Long = New FileInfo(name + "_D_M.raw").Length
        ' The file must hold at least two whole frames of 384*288*2 = 221184 bytes each, and no
        ' partial frame.
        Assert.True(length >= 2 * W * H * 2)
        Assert.Equal(0L, length Mod (W * H * 2))
        main.menuClose.PerformClick()
    End Sub

    <Fact>
    Public Sub AviRecordingStopsAtItsMaximumSize()
        Using cam As New CArtCam()
            cam.LoadLibrary(ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P2)
            cam.Initialize(IntPtr.Zero)
            Dim name As String = NewName("movie") + ".avi"
            ' Each frame is 384*288*3 = 331776 bytes. Three frames take 995328 bytes and fit under
            ' 1 MB, while four would take 1327104.
            cam.SetParam(ARTCAM_PARAM.PARAM_AVIMAXSIZE, 1)
            Assert.NotEqual(0, cam.Rec(New Text.StringBuilder(name), RECMODE.REC_IMAGE))
            Assert.Equal(CInt(RECMODE.REC_IMAGE), cam.GetParam(ARTCAM_PARAM.PARAM_RECMODE))
            For i As Integer = 1 To 5
                cam.OneShot()
            Next
            ' 1 MB holds three 384x288 frames; the fourth ends the recording.
            Assert.Equal(0, cam.GetParam(ARTCAM_PARAM.PARAM_REC))
            Dim avi As Byte() = File.ReadAllBytes(name)
            Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(avi, 0, 4))
            ' The RIFF size field counts everything after the first eight bytes. Offset 48 is the
            ' total-frame count in the main AVI header.
            Assert.Equal(avi.Length - 8, BitConverter.ToInt32(avi, 4))
            Assert.Equal(3, BitConverter.ToInt32(avi, 48))
        End Using
    End Sub

    <Fact>
    Public Sub TemperatureTableChangesTheReadoutAndAMissingFileShowsTheError()
        Dim main = NewMainForm()
        Dim table As String = NewName("table") + ".txt"
        ' A two-point table maps count 0 to -100 degrees and count 10000 to 0 degrees, so the
        ' readout is count/100 - 100. For example, a count of 3000 reads -70.0.
        File.WriteAllText(table, "0 -100" & vbLf & "10000 0" & vbLf)
        WhenFileDialogShown(table)
        main.menuItemSETRANGE.PerformClick()
        main.menuShotCut.PerformClick()
        Dim raw As UShort = Counts(main.m_ArtCam, main.m_ArtCam.GetNewID())(0)
        ' Moving the mouse to (0, 0) makes the panels show the first pixel, which is the one read
        ' above.
        Raise(main, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
        Assert.Equal((raw / 100.0 - 100).ToString("F1") + "℃", main.StatusBarTempData.Text)

        ' Choosing a table file that does not exist fails, and its error appears after pumping.
        WhenFileDialogShown(Path.Combine(TempDir, "missing.txt"))
        main.menuItemSETRANGE.PerformClick()
        Pump(300)
        Assert.Equal("指定したファイルが見つかりません", main.statusBarPanelERROR.Text)
        main.menuClose.PerformClick()
    End Sub
End Class
