Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports Sample_VB.ArtCamSdk

''' <summary>
''' ReplayForm opens each kind of file the driver stand-in writes and shows the saved frame.
''' </summary>
Public Class ReplayTests
    ''' <summary>ReplayForm's stretch of 16-bit counts to grey, its lowest start being 10000.</summary>
    Private Function Grey(ByVal raw As UShort()) As Byte()
        ' lo is the smaller of 10000 and the frame minimum, and hi is the maximum. With counts
        ' 12000..14000, lo is 10000, so 12000 maps to round(2000*255/4000) = round(127.5) = 128.
        Dim lo As Integer = Math.Min(10000, CInt(raw.Min())), hi As Integer = raw.Max()
        Return raw.Select(Function(v) CByte(Math.Round((CInt(v) - lo) * 255.0 / (hi - lo)))).ToArray()
    End Function

    Private Function Mono(ByVal replay As Form) As Byte()
        Return Pixels(Field(replay, "m_bitmapMono"), PixelFormat.Format8bppIndexed, 1)
    End Function

    <Fact>
    Public Sub ReplayShowsEachKindOfSavedAndRecordedFile()
        Dim main = NewMainForm()
        Dim cam = main.m_ArtCam
        Dim name As String = Path.Combine(TempDir, "replay")
        Dim frames As New List(Of UInteger)
        ' Three frames go to a counts movie, then starting a second recording sends three more to
        ' a temperature movie. REC_NONE with an empty name ends recording.
        cam.Rec(New StringBuilder(name + "_D_M.raw"), RECMODE.REC_DATA)
        For i As Integer = 1 To 3
            frames.Add(cam.OneShot())
        Next
        cam.Rec(New StringBuilder(name + "_T_M.dat"), RECMODE.REC_T)
        For i As Integer = 1 To 3
            frames.Add(cam.OneShot())
        Next
        cam.Rec(New StringBuilder(), RECMODE.REC_NONE)
        ' The Save calls write the sixth frame, so every single-frame file is compared against
        ' that ID.
        Dim id As UInteger = frames.Last()
        ' Types 1, 7 and 10 to 13 give the _I.raw, _D.raw and _T_*.dat files that the replay
        ' window opens below.
        For Each type As Integer In {1, 7, 10, 11, 12, 13}
            Assert.NotEqual(0, cam.Save(New StringBuilder(main.GetLastFileName(name, type)), CType(type, FILESAVETYPE)))
        Next
        Dim temps = Temperatures(cam, id)
        ' Rounding away from zero turns 20.5 into 21, where the default rounding to even would
        ' give 20.
        Dim rounded = temps.Select(Function(t) CByte(Math.Round(t, MidpointRounding.AwayFromZero))).ToArray()
        ' Two of them again under upper-case extensions.
        File.Copy(name + "_I.raw", name + "_upper_I.RAW", True)
        File.Copy(name + "_D_M.raw", name + "_upper_D_M.RAW", True)

        ' All checks run inside the replay window's modal loop. Each open registers the dialog
        ' answer first, then clicks.
        WhenShown("ReplayForm", Sub(f)
                                    Dim replay = CType(f, Sample_VB.ReplayForm)
                                    Dim open = Sub(file As String, button As Control)
                                                   WhenFileDialogShown(name + file)
                                                   Raise(button, "OnClick", EventArgs.Empty)
                                               End Sub
                                    ' The upper-case extension must be recognised in the same way
                                    ' as the lower-case one.
                                    open("_upper_I.RAW", replay.buttonLoadImg)
                                    Assert.Equal(FrameBytes(cam, id, 2), Pixels(Field(replay, "m_Bitmap"), PixelFormat.Format24bppRgb, 3))
                                    open("_I.raw", replay.buttonLoadImg)
                                    Assert.Equal(FrameBytes(cam, id, 2), Pixels(Field(replay, "m_Bitmap"), PixelFormat.Format24bppRgb, 3))
                                    open("_D.raw", replay.buttonLoadImg)
                                    Assert.Equal(Grey(Counts(cam, id)), Mono(replay))
                                    open("_T_C.dat", replay.buttonLoadImg)
                                    ' Both 8-bit temperature files hold whole degrees, which show
                                    ' directly as the bitmap's byte values.
                                    Assert.Equal(rounded, Pixels(Field(replay, "m_Bitmap"), PixelFormat.Format8bppIndexed, 1))
                                    open("_T_B.dat", replay.buttonLoadImg)
                                    Assert.Equal(rounded, Pixels(Field(replay, "m_Bitmap"), PixelFormat.Format8bppIndexed, 1))
                                    open("_T_L.dat", replay.buttonLoadImg)
                                    ' The four-byte integer file's range matches the rounded
                                    ' temperatures, while the float file's range matches the exact
                                    ' ones.
                                    Assert.Equal({rounded.Min(), rounded.Max()}, {CByte(Field(replay, "m_lMinT")), CByte(Field(replay, "m_lMaxT"))})
                                    open("_T_F.dat", replay.buttonLoadImg)
                                    Assert.Equal({CDbl(temps.Min()), CDbl(temps.Max())}, {Field(replay, "m_fMinT"), Field(replay, "m_fMaxT")})
                                    ' A name that does not exist is refused by the dialog, which is then cancelled.
                                    WhenShown("MessageBoxForm", Sub(box)
                                                                    box.Close()
                                                                    ' Cancelling leaves the form unchanged, so the float
                                                                    ' range from the previous file is still in place.
                                                                    WhenShown("DialogForm", Sub(d) CType(Field(Field(d, "owner"), "cancelButton"), Button).PerformClick())
                                                                End Sub)
                                    open("_missing.raw", replay.buttonLoadImg)
                                    Assert.Equal({CDbl(temps.Min()), CDbl(temps.Max())}, {Field(replay, "m_fMinT"), Field(replay, "m_fMaxT")})

                                    ' Recordings: the slider moves through the frames.
                                    open("_D_M.raw", replay.buttonLoadMov)
                                    ' Three recorded frames give slider positions 0..2. Setting
                                    ' Value raises no Scroll event, so OnScroll is called to
                                    ' redraw position 1 as the second frame.
                                    Assert.Equal(2, replay.trackBarPlayTime.Maximum)
                                    Assert.Equal(Grey(Counts(cam, frames(0))), Mono(replay))
                                    replay.trackBarPlayTime.Value = 1
                                    Raise(replay.trackBarPlayTime, "OnScroll", EventArgs.Empty)
                                    Assert.Equal(Grey(Counts(cam, frames(1))), Mono(replay))
                                    open("_upper_D_M.RAW", replay.buttonLoadMov)
                                    Assert.Equal(2, replay.trackBarPlayTime.Maximum)
                                    open("_T_M.dat", replay.buttonLoadMov)
                                    replay.trackBarPlayTime.Value = 2
                                    Raise(replay.trackBarPlayTime, "OnScroll", EventArgs.Empty)
                                    ' Position 2 of the temperature movie is the sixth frame
                                    ' recorded, frames(5).
                                    Assert.Equal(CDbl(Temperatures(cam, frames(5)).Max()), Field(replay, "m_fMaxT"))

                                    ' Below 0 C each long of a frame has four nonzero bytes.
                                    File.WriteAllText(name + "_table.txt", "0 -100" & vbLf & "10000 0" & vbLf)
                                    ' With this table, count 10000 maps to 0 degrees. A long file
                                    ' saved under it must set m_lConvertMono to 3.
                                    cam.SetTable(New StringBuilder(name + "_table.txt"))
                                    Assert.NotEqual(0, cam.Save(New StringBuilder(name + "_cold_T_L.dat"), FILESAVETYPE.FILETYPE_T_LONG))
                                    open("_cold_T_L.dat", replay.buttonLoadImg)
                                    Assert.Equal(3, Field(replay, "m_lConvertMono"))
                                    replay.buttonClose.PerformClick()
                                End Sub)
        ' The replay window opens from the main menu, and the handler registered above runs while
        ' it is shown.
        main.menuItemReadData.PerformClick()
        main.menuClose.PerformClick()
    End Sub
End Class
