Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Sample_VB.ArtCamSdk

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's windows on the test's own thread, as its message loop would.
''' </summary>
Module Helpers
    ''' <summary>
    ''' The folder is created, or found if it already exists, once when the module is first used.
    ''' All tests share it.
    ''' </summary>
    Public ReadOnly TempDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "SampleVB.Tests")).FullName

    ''' <summary>
    ''' Processes queued messages every 10 ms until the time is up, so form timers, paints and
    ''' WhenShown callbacks run on this thread. The loop runs at least once, even for 0.
    ''' </summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>
    ''' Runs action on the next window whose class is named typeName once it is shown, from the
    ''' modal loop of whatever opens it.
    ''' </summary>
    Public Sub WhenShown(ByVal typeName As String, ByVal action As Action(Of Form))
        ' A Windows Forms timer ticks only while this thread pumps messages, and a modal dialog's
        ' own loop counts. That is what lets the action reach a dialog that blocks its caller.
        Dim timer As New System.Windows.Forms.Timer()
        timer.Interval = 50
        AddHandler timer.Tick, Sub()
                                   ' Copied with ToArray because the action may open or close
                                   ' forms, which would change OpenForms during the loop.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       If f.GetType().Name = typeName AndAlso f.Visible Then
                                           ' Stopped before the action runs, so a slow action that
                                           ' pumps messages is not entered a second time by the
                                           ' next tick.
                                           timer.Stop()
                                           action(f)
                                           Exit Sub
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next file dialog (Mono's own window) with a file name and filter.
    ''' </summary>
    Public Sub WhenFileDialogShown(ByVal fileName As String, Optional ByVal filterIndex As Integer = 1)
        ' Reaches the file dialog's private controls by reflection through the owner field of the
        ' shown form. The file-type combo is zero-based, hence filterIndex - 1.
        WhenShown("DialogForm", Sub(f)
                                    Dim dialog As Object = Field(f, "owner")
                                    CType(Field(dialog, "fileTypeComboBox"), ComboBox).SelectedIndex = filterIndex - 1
                                    CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = fileName
                                    CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                                End Sub)
    End Sub

    ''' <summary>
    ''' Walks up the base types because GetField with these flags does not return private fields
    ''' declared on a base class. Throws if no class in the chain has the field.
    ''' </summary>
    Public Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim t As Type = target.GetType()
        Do Until t Is Nothing
            Dim fi As FieldInfo = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If fi IsNot Nothing Then Return fi.GetValue(target)
            t = t.BaseType
        Loop
        Throw New MissingFieldException(name)
    End Function

    Public Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        ' Calls a protected On... method directly, so the handlers run without real input. Only
        ' non-public instance methods are searched.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    Public Sub TypeKey(ByVal box As TextBox, ByVal key As Char, ByVal accepted As Boolean)
        Dim e As New KeyPressEventArgs(key)
        Raise(box, "OnKeyPress", e)
        ' Accepted means the handler left Handled false, so the character would reach the box.
        Assert.Equal(accepted, Not e.Handled)
    End Sub

    ''' <summary>
    ''' Shows the form and pumps briefly so Load completes before the 384P2 driver is loaded through
    ''' its menu item. Passing False starts with no driver.
    ''' </summary>
    Public Function NewMainForm(Optional ByVal loadDriver As Boolean = True) As Sample_VB.Sample_CB_Form
        Dim main As New Sample_VB.Sample_CB_Form()
        main.Show()
        Pump(50)
        If loadDriver Then main.menuDll384p2.PerformClick()
        Return main
    End Function

    ''' <summary>The bitmap's pixels, rows top down without padding.</summary>
    Public Function Pixels(ByVal bmp As Bitmap, ByVal format As PixelFormat, ByVal bytesPerPixel As Integer) As Byte()
        ' Locks the bits in the requested format so 8-bit and 24-bit bitmaps are read as such.
        ' Stride can include padding to a multiple of four, so each row is copied on its own: a
        ' width of 10 at 3 bytes gives 30 data bytes in a 32-byte row.
        Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, format)
        Dim result(bmp.Width * bmp.Height * bytesPerPixel - 1) As Byte
        For y As Integer = 0 To bmp.Height - 1
            Marshal.Copy(data.Scan0 + y * data.Stride, result, y * bmp.Width * bytesPerPixel, bmp.Width * bytesPerPixel)
        Next
        bmp.UnlockBits(data)
        Return result
    End Function

    ''' <summary>The bytes of one of the driver's frames: 0 counts, 1 temperatures, 2 colour.</summary>
    Public Function FrameBytes(ByVal cam As CArtCam, ByVal id As UInteger, ByVal form As Integer) As Byte()
        ' Bytes per pixel depend on form: 2 for counts, 4 for temperatures as Single, 3 for
        ' colour. A 384x288 temperature frame therefore takes 442368 bytes.
        Dim size As Integer = cam.Width() * cam.Height() * {2, 4, 3}(form)
        Dim p As IntPtr = Marshal.AllocHGlobal(size)
        Dim ok As Integer
        Select Case form
            Case 0 : ok = cam.GetRaw(id, p, size)
            Case 1 : ok = cam.GetTemperature(id, p, size)
            Case Else : ok = cam.GetColor(id, p, size)
        End Select
        Dim result(size - 1) As Byte
        Marshal.Copy(p, result, 0, size)
        ' The memory is copied and freed before the assertion, so a failed call still releases the
        ' buffer.
        Marshal.FreeHGlobal(p)
        Assert.NotEqual(0, ok)
        Return result
    End Function

    Public Function Counts(ByVal cam As CArtCam, ByVal id As UInteger) As UShort()
        Return Cast(Of UShort)(FrameBytes(cam, id, 0))
    End Function

    Public Function Temperatures(ByVal cam As CArtCam, ByVal id As UInteger) As Single()
        Return Cast(Of Single)(FrameBytes(cam, id, 1))
    End Function

    Private Function Cast(Of T As Structure)(ByVal bytes As Byte()) As T()
        ' The element count is the byte length divided by the element size, and BlockCopy fills
        ' the array byte for byte. For example, 221184 count bytes become 110592 UShorts.
        Dim result(bytes.Length \ Marshal.SizeOf(GetType(T)) - 1) As T
        Buffer.BlockCopy(bytes, 0, result, 0, bytes.Length)
        Return result
    End Function
End Module
