' Wraps a native camera SDK DLL that is loaded at run time and bound export by export to private
' delegate fields. LoadLibrary picks the DLL file and reads its packed version word. It then
' resolves the exports that this version and type code require, and unloads and fails if any of
' them is missing. Initialize obtains a camera handle, which the other native calls take as their
' first argument. The expected order is LoadLibrary, Initialize, the configuration and capture
' calls, then Release and FreeLibrary or Dispose. The wrappers test their delegate first and
' return a neutral 0 or False when the export was not bound, instead of throwing.
Imports System.Runtime.InteropServices

Namespace ArtCamSdk
    Public Class CArtCam
        Implements IDisposable
        ''' <summary>
        ''' These kernel32 imports let the class choose the DLL file at run time, per camera type,
        ''' and look up its functions by export name instead of binding them statically.
        ''' </summary>
        <DllImport("kernel32.dll", EntryPoint:="LoadLibrary")>
        Private Shared Function Win32LoadLibrary(ByVal lpFileName As String) As IntPtr
        End Function
        <DllImport("kernel32.dll", EntryPoint:="GetProcAddress")>
        Private Shared Function Win32GetProcAddress(ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr
        End Function
        <DllImport("kernel32.dll", EntryPoint:="GetLastError")>
        Private Shared Function Win32GetLastError() As Integer
        End Function
        <DllImport("kernel32.dll", EntryPoint:="FreeLibrary")>
        Private Shared Function Win32FreeLibrary(ByVal hModule As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Module handle returned by the Windows LoadLibrary call. IntPtr.Zero means no DLL is
        ''' loaded, and IsValid and IsInit test exactly that.
        ''' </summary>
        Private m_hArtCamSdk As IntPtr
        ''' <summary>
        ''' Camera handle returned by the native Initialize and passed as the first argument to the
        ''' per-camera exports. 0 means no camera has been initialized; Initialize, Release and
        ''' FreeLibrary rely on that.
        ''' </summary>
        Private m_hACam As Integer
        ''' <summary>
        ''' Public status field. The constructor and every NothingSet call reset it to 1; nothing
        ''' else in this class writes it.
        ''' </summary>
        Public m_Error As Integer

        ''' <summary>
        ''' One delegate per native export. LoadLibrary fills only the ones required by the loaded
        ''' DLL's version and type code. A field left Nothing makes its wrapper return its default
        ''' value without calling into native code.
        ''' </summary>
        Private m_GetDllVersion As DELEGATE_GETDLLVERSION
        Private m_GetLastError As DELEGATE_GETLASTERROR
        Private m_Initialize As DELEGATE_INITIALIZE
        Private m_Release As DELEGATE_RELEASE
        Private m_SetWindowHandle As DELEGATE_SETWINDOWHANDLE
        Private m_SetCameraType As DELEGATE_SETCAMERATYPE
        Private m_SetCameraNumber As DELEGATE_SETCAMERANUMBER
        Private m_SetParam As DELEGATE_SETPARAM
        Private m_GetParam As DELEGATE_GETPARAM
        Private m_Preview As DELEGATE_PREVIEW
        Private m_Close As DELEGATE_CLOSE
        Private m_Start As DELEGATE_START
        Private m_Pause As DELEGATE_PAUSE
        Private m_Oneshot As DELEGATE_ONESHOT
        Private m_GetNewId As DELEGATE_GETNEWID
        Private m_GetRaw As DELEGATE_GETRAW
        Private m_GetTemperature As DELEGATE_GETTEMPERATURE
        Private m_GetColor As DELEGATE_GETCOLOR
        Private m_Nuc As DELEGATE_NUC
        Private m_IsCameraEnable As DELEGATE_ISCAMERAENABLE
        Private m_Save As DELEGATE_SAVE
        Private m_Rec As DELEGATE_REC
        Private m_SetTable As DELEGATE_SETTABLE
        Private m_SetIpAddress As DELEGATE_SETIPADDRESS
        Private m_SetDeviceNumber As DELEGATE_SETDEVICENUMBER
        Private m_ConnectToCamera As DELEGATE_CONNECTTOCAMERA
        Private m_EnumDevice As DELEGATE_ENUMDEVICE
        Private m_GetDeviceName As DELEGATE_GETDEVICENAME
        Private m_GetInternalTemperature As DELEGATE_GETINTERNALTEMPERATURE
        Private m_SetOffsetValue As DELEGATE_SETOFFSETVALUE
        Private m_GetOffsetValue As DELEGATE_GETOFFSETVALUE
        Private m_SetThermoTable As DELEGATE_SETTHERMOTABLE
        Private m_GetThermoTable As DELEGATE_GETTHERMOTABLE


        ''' <summary>
        ''' Starts in the unloaded state; no DLL is loaded until LoadLibrary succeeds.
        ''' </summary>
        Public Sub New()

            m_hArtCamSdk = IntPtr.Zero
            m_hACam = 0
            m_Error = 1

            NothingSet()

        End Sub
#Region "IDisposable Support"
        ''' <summary>
        ''' Once set, it makes later Dispose calls do nothing, so the library is freed at most once
        ''' through this path.
        ''' </summary>
        Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

        ' IDisposable
        Protected Overloads Overridable Sub Dispose(ByVal disposing As Boolean)
            ' When disposing is False, no native cleanup happens here; the flag is still set
            ' below.
            If Not Me.disposedValue Then
                If disposing Then
                    FreeLibrary()
                End If

            End If
            Me.disposedValue = True
        End Sub


        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
            Dispose(True)
            ' The DLL and the camera handle have already been released by Dispose(True), so
            ' finalization is suppressed.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
        ''' <summary>
        ''' Reports only that a DLL is loaded; a camera handle may or may not exist yet.
        ''' </summary>
        Public Function IsInit() As Boolean

            Return IsValid(m_hArtCamSdk)

        End Function

        Protected Function IsValid(ByVal p As IntPtr) As Boolean

            Return Not p.Equals(IntPtr.Zero)

        End Function


        ''' <summary>
        ''' Returns the object to its unloaded state: no module handle, no camera handle, status 1,
        ''' and every delegate Nothing. Wrappers called afterwards return defaults instead of
        ''' calling code in an unloaded module. The constructor uses it, and FreeLibrary calls it
        ''' after unloading.
        ''' </summary>
        Protected Function NothingSet() As Integer

            m_hArtCamSdk = IntPtr.Zero
            m_hACam = 0
            m_Error = 1

            m_GetDllVersion = Nothing
            m_GetLastError = Nothing
            m_Initialize = Nothing
            m_Release = Nothing
            m_SetWindowHandle = Nothing
            m_SetCameraType = Nothing
            m_SetCameraNumber = Nothing
            m_SetParam = Nothing
            m_GetParam = Nothing
            m_Preview = Nothing
            m_Close = Nothing
            m_Start = Nothing
            m_Pause = Nothing
            m_Oneshot = Nothing
            m_GetNewId = Nothing
            m_GetRaw = Nothing
            m_GetTemperature = Nothing
            m_GetColor = Nothing
            m_Nuc = Nothing
            m_SetDeviceNumber = Nothing
            m_ConnectToCamera = Nothing
            m_IsCameraEnable = Nothing
            m_Save = Nothing
            m_Rec = Nothing
            m_SetTable = Nothing
            m_SetIpAddress = Nothing
            m_SetDeviceNumber = Nothing
            m_ConnectToCamera = Nothing
            m_EnumDevice = Nothing
            m_GetDeviceName = Nothing
            m_GetInternalTemperature = Nothing
            m_SetOffsetValue = Nothing
            m_GetOffsetValue = Nothing
            m_SetThermoTable = Nothing
            m_GetThermoTable = Nothing

        End Function

        ''' <summary>
        ''' Resolves one export into a managed delegate of the given type. It returns Nothing when
        ''' no DLL is loaded or the export name is not found, and LoadLibrary tests those Nothing
        ''' results to decide whether the DLL is usable.
        ''' </summary>
        Protected Function GetDelegate(ByVal szProcName As String, ByVal DelegateType As Type) As [Delegate]

            If m_hArtCamSdk.Equals(IntPtr.Zero) Then
                Return Nothing
            End If

            Dim ip As IntPtr
            ip = Win32GetProcAddress(m_hArtCamSdk, szProcName)
            If ip = IntPtr.Zero Then
                Return Nothing
            End If
            ' The delegate type must match the native signature and calling convention; a mismatch
            ' here is not detected and corrupts the call at invocation time.
            Return Marshal.GetDelegateForFunctionPointer(ip, DelegateType)

        End Function
        ''' <summary>
        ''' Maps each camera type to its SDK DLL file name and delegates to the string overload. Any
        ''' unlisted enum value returns False without loading anything. The file is located by the
        ''' standard Windows DLL search order.
        ''' </summary>
        Public Function LoadLibrary(ByVal DllType As ARTCAM_CAMERATYPE) As Boolean

            Select Case DllType
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320Lan.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640Lan.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320GIGE
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320GigE.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640GIGE
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640GigE.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320WOM
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320_WOM.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640WOM
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640_WOM.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN2
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320Lan2.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN2
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640Lan2.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN3
                    Return Me.LoadLibrary("ArtCamSdk_Thermo320Lan3.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN3
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640Lan3.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640P
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640P.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P
                    Return Me.LoadLibrary("ArtCamSdk_Thermo384P.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_384P2
                    Return Me.LoadLibrary("ArtCamSdk_Thermo384P2.dll")
                Case ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640P2
                    Return Me.LoadLibrary("ArtCamSdk_Thermo640P2.dll")
                Case Else
                    Return False
            End Select

        End Function

        ''' <summary>
        ''' Loads the named DLL and binds the exports its version and type code need. On any missing
        ''' required export it calls FreeLibrary and returns False, leaving the unloaded state. When
        ''' a DLL is already loaded it returns True immediately, even if a different file name is
        ''' passed, so FreeLibrary must be called first to switch DLLs.
        ''' </summary>
        Public Function LoadLibrary(ByVal szDllName As String) As Boolean


            If IsValid(m_hArtCamSdk) Then

                Return True

            End If

            m_hArtCamSdk = Win32LoadLibrary(szDllName)
            Dim DllType As Long
            Dim DllVer As Long
            Dim errcode As Integer
            ' The Win32 last-error value is read immediately after the load attempt, before any
            ' other API call can overwrite it.
            errcode = Win32GetLastError()

            If Not IsValid(m_hArtCamSdk) Then

                Return False

            End If

            ' The version export is the one entry point every accepted DLL must have, because the
            ' version word decides which other exports are required.
            m_GetDllVersion = GetDelegate("ArtThermo_GetDllVersion", GetType(DELEGATE_GETDLLVERSION))

            If m_GetDllVersion Is Nothing Then

                FreeLibrary()
                Return False

            End If

            ' The version word packs two fields: the low 16 bits are the DLL version and the high
            ' bits are the type code. For example, &H000A03F2 gives DllVer &H03F2 = 1010 and
            ' DllType &H000A = 10.
            DllVer = GetDllVersion() And &HFFFF
            DllType = GetDllVersion() >> 16

            ' DLL versions 1000 and above must provide the core capture API. Below 1000, these
            ' delegates are never resolved and their wrappers return defaults.
            If 1000 <= DllVer Then


                m_GetDllVersion = GetDelegate("ArtThermo_GetDllVersion", GetType(DELEGATE_GETDLLVERSION))
                m_GetLastError = GetDelegate("ArtThermo_GetLastError", GetType(DELEGATE_GETLASTERROR))
                m_Initialize = GetDelegate("ArtThermo_Initialize", GetType(DELEGATE_INITIALIZE))
                m_Release = GetDelegate("ArtThermo_Release", GetType(DELEGATE_RELEASE))
                m_SetWindowHandle = GetDelegate("ArtThermo_SetWindowHandle", GetType(DELEGATE_SETWINDOWHANDLE))
                m_SetCameraType = GetDelegate("ArtThermo_SetCameraType", GetType(DELEGATE_SETCAMERATYPE))
                m_SetCameraNumber = GetDelegate("ArtThermo_SetCameraNumber", GetType(DELEGATE_SETCAMERANUMBER))

                m_SetParam = GetDelegate("ArtThermo_SetParam", GetType(DELEGATE_SETPARAM))
                m_GetParam = GetDelegate("ArtThermo_GetParam", GetType(DELEGATE_GETPARAM))
                m_Preview = GetDelegate("ArtThermo_Preview", GetType(DELEGATE_PREVIEW))
                m_Close = GetDelegate("ArtThermo_Close", GetType(DELEGATE_CLOSE))
                m_Start = GetDelegate("ArtThermo_Start", GetType(DELEGATE_START))
                m_Pause = GetDelegate("ArtThermo_Pause", GetType(DELEGATE_PAUSE))
                m_Oneshot = GetDelegate("ArtThermo_OneShot", GetType(DELEGATE_ONESHOT))
                m_GetNewId = GetDelegate("ArtThermo_GetNewID", GetType(DELEGATE_GETNEWID))
                m_GetRaw = GetDelegate("ArtThermo_GetRaw", GetType(DELEGATE_GETRAW))
                m_GetTemperature = GetDelegate("ArtThermo_GetTemperature", GetType(DELEGATE_GETTEMPERATURE))
                m_GetColor = GetDelegate("ArtThermo_GetColor", GetType(DELEGATE_GETCOLOR))
                m_Nuc = GetDelegate("ArtThermo_Nuc", GetType(DELEGATE_NUC))

                m_IsCameraEnable = GetDelegate("ArtThermo_IsCameraEnableA", GetType(DELEGATE_ISCAMERAENABLE))
                m_Save = GetDelegate("ArtThermo_SaveA", GetType(DELEGATE_SAVE))
                m_Rec = GetDelegate("ArtThermo_RecA", GetType(DELEGATE_REC))
                m_SetTable = GetDelegate("ArtThermo_SetTableA", GetType(DELEGATE_SETTABLE))

                ' Or evaluates every operand, so all checks run. A single missing core export
                ' rejects the whole DLL.
                If IsNothing(m_GetLastError) _
                Or IsNothing(m_Initialize) _
                Or IsNothing(m_Release) _
                Or IsNothing(m_SetWindowHandle) _
                Or IsNothing(m_SetCameraType) _
                Or IsNothing(m_SetCameraNumber) _
                Or IsNothing(m_IsCameraEnable) _
                Or IsNothing(m_SetParam) _
                Or IsNothing(m_GetParam) _
                Or IsNothing(m_Preview) _
                Or IsNothing(m_Close) _
                Or IsNothing(m_Start) _
                Or IsNothing(m_Pause) _
                Or IsNothing(m_Oneshot) _
                Or IsNothing(m_Save) _
                Or IsNothing(m_Rec) _
                Or IsNothing(m_GetNewId) _
                Or IsNothing(m_GetRaw) _
                Or IsNothing(m_GetTemperature) _
                Or IsNothing(m_GetColor) _
                Or IsNothing(m_Nuc) _
                Or IsNothing(m_SetTable) Then

                    FreeLibrary()
                    Return False

                End If

            End If

            ' These type codes additionally require the IP address export. With other codes,
            ' m_SetIpAddress stays Nothing and SetIpAddress returns 0.
            If 3 = DllType _
            Or 4 = DllType _
            Or 9 = DllType _
            Or 10 = DllType _
            Or 11 = DllType _
            Or 12 = DllType Then

                m_SetIpAddress = GetDelegate("ArtThermo_SetIpAddress", GetType(DELEGATE_SETIPADDRESS))
                If IsNothing(m_SetIpAddress) Then

                    FreeLibrary()
                    Return False

                End If

            End If

            ' Type codes 5 and 6 require the device enumeration and connection exports as a group.
            If 5 = DllType _
            Or 6 = DllType Then

                m_SetDeviceNumber = GetDelegate("ArtThermo_SetDeviceNumber", GetType(DELEGATE_SETDEVICENUMBER))
                m_ConnectToCamera = GetDelegate("ArtThermo_ConnectToCamera", GetType(DELEGATE_CONNECTTOCAMERA))
                m_EnumDevice = GetDelegate("ArtThermo_EnumDeviceA", GetType(DELEGATE_ENUMDEVICE))
                m_GetDeviceName = GetDelegate("ArtThermo_GetDeviceNameA", GetType(DELEGATE_GETDEVICENAME))

                If IsNothing(m_SetDeviceNumber) _
                Or IsNothing(m_EnumDevice) _
                Or IsNothing(m_GetDeviceName) _
                Or IsNothing(m_ConnectToCamera) Then

                    FreeLibrary()
                    Return False

                End If

            End If

            ' Internal temperature reading is required from DLL version 1010 onward, independent
            ' of the type code.
            If 1010 <= DllVer Then

                m_GetInternalTemperature = GetDelegate("ArtThermo_GetInternalTemperature", GetType(DELEGATE_GETINTERNALTEMPERATURE))

                If IsNothing(m_GetInternalTemperature) Then

                    FreeLibrary()
                    Return False

                End If

            End If

            ' Type codes 20 and 21 require the offset and thermo table exports, and all four must
            ' be present.
            If 20 = DllType Or 21 = DllType Then

                m_SetOffsetValue = GetDelegate("ArtThermo_SetOffsetValue", GetType(DELEGATE_SETOFFSETVALUE))
                m_GetOffsetValue = GetDelegate("ArtThermo_GetOffsetValue", GetType(DELEGATE_GETOFFSETVALUE))
                m_SetThermoTable = GetDelegate("ArtThermo_SetThermoTable", GetType(DELEGATE_SETTHERMOTABLE))
                m_GetThermoTable = GetDelegate("ArtThermo_GetThermoTable", GetType(DELEGATE_GETTHERMOTABLE))

                If IsNothing(m_SetOffsetValue) _
                Or IsNothing(m_GetOffsetValue) _
                Or IsNothing(m_SetThermoTable) _
                Or IsNothing(m_GetThermoTable) Then

                    FreeLibrary()
                    Return False

                End If

            End If
            ' Reaching here means every export required for this version and type was bound.
            ' Exports not required stay Nothing.
            Return True

        End Function

        ''' <summary>
        ''' Releases the camera handle before unloading the module, because m_Release is code inside
        ''' that module and cannot be called after Win32FreeLibrary. NothingSet then clears all
        ''' handles and delegates, so IsInit becomes False. It is safe to call repeatedly, since
        ''' every step is guarded.
        ''' </summary>
        Public Function FreeLibrary() As Integer

            If 0 <> m_hACam _
            AndAlso Not IsNothing(m_Release) Then

                m_Release(m_hACam)

            End If

            If IsValid(m_hArtCamSdk) Then

                Win32FreeLibrary(m_hArtCamSdk)

            End If

            NothingSet()

        End Function

        ''' <summary>
        ''' Returns the packed version word described in LoadLibrary, or 0 when no DLL is loaded.
        ''' </summary>
        Public Function GetDllVersion() As Integer

            If Not IsNothing(m_GetDllVersion) Then

                Return m_GetDllVersion()

            End If

            Return 0

        End Function


        ''' <summary>
        ''' Takes the high part of the version word by dividing by &amp;H10000 and converting the
        ''' Double quotient back to Integer. For &amp;H000303E8 the quotient is about 3.015, giving
        ''' 3. CType rounds to the nearest integer, so the result follows the quotient's rounding
        ''' rather than a bit shift.
        ''' </summary>
        Public Function GetDllType() As Integer

            Return CType(GetDllVersion() / &H10000, Integer)

        End Function


        ''' <summary>
        ''' Asks the SDK for its last error for the current camera handle. This is separate from the
        ''' Win32 error read in LoadLibrary.
        ''' </summary>
        Public Function GetLastError() As Integer

            If Not IsNothing(m_GetLastError) Then

                Return m_GetLastError(m_hACam)

            End If

            Return 0

        End Function


        ''' <summary>
        ''' Return values: -1 means a camera handle is held, whether it already existed or the
        ''' native call just produced a nonzero one; 0 means no handle, because the native call
        ''' returned 0 or the export is not bound. A second call while a handle exists does not
        ''' create another one.
        ''' </summary>
        Public Function Initialize(ByVal hWnd As IntPtr) As Integer

            If 0 <> m_hACam Then

                Return -1

            End If

            If Not IsNothing(m_Initialize) Then

                m_hACam = m_Initialize(hWnd)
                ' A zero handle from the native side leaves m_hACam at 0, so a later Initialize
                ' may try again.
                If 0 = m_hACam Then

                    Return 0

                End If
                Return -1

            End If
            Return 0

        End Function

        ''' <summary>
        ''' Returns 1 when there is no camera handle to release. Otherwise it returns the native
        ''' release result and clears m_hACam, so Initialize can be called again.
        ''' </summary>
        Public Function Release() As Integer

            If 0 = m_hACam Then

                Return 1

            End If

            If Not IsNothing(m_Initialize) Then

                Dim w As Integer

                w = m_Release(m_hACam)
                m_hACam = 0
                Return w

            End If
            Return 0

        End Function


        ''' <summary>
        ''' Like the other simple wrappers below, it forwards m_hACam as stored. If Initialize has
        ''' not succeeded, that handle is 0, and it is still passed to the native call.
        ''' </summary>
        Public Function SetWindowHandle(ByVal hWnd As IntPtr) As Integer

            If Not IsNothing(m_SetWindowHandle) Then

                Return m_SetWindowHandle(m_hACam, hWnd)

            End If
            Return 0

        End Function

        Public Function SetCameraType(ByVal Type As ARTCAM_CAMERATYPE) As Integer


            If Not IsNothing(m_SetCameraType) Then

                Return m_SetCameraType(m_hACam, Type)

            End If
            Return 0

        End Function

        Public Function SetCameraNumber(ByVal Number As Integer) As Integer


            If Not IsNothing(m_SetCameraNumber) Then

                Return m_SetCameraNumber(m_hACam, Number)

            End If

            Return 0

        End Function

        ''' <summary>
        ''' The StringBuilder is marshaled as a writable character buffer, with nSize passed
        ''' alongside. The caller should give it at least that capacity. Returns False when the
        ''' export is not bound.
        ''' </summary>
        Public Function IsCameraEnable(ByVal index As Integer, ByVal szDeviceName As System.Text.StringBuilder, ByVal nSize As Integer) As Boolean

            If IsNothing(m_IsCameraEnable) Then

                Return False

            End If

            Return m_IsCameraEnable(m_hACam, index, szDeviceName, nSize)

        End Function

        ''' <summary>
        ''' Generic parameter setter. Width, Height, NucAuto and SetRange are thin shortcuts over it
        ''' and GetParam for specific parameters.
        ''' </summary>
        Public Function SetParam(ByVal Param As ARTCAM_PARAM, ByVal Value As Integer) As Integer


            If Not IsNothing(m_SetParam) Then

                Return m_SetParam(m_hACam, Param, Value)

            End If

            Return 0

        End Function


        Public Function GetParam(ByVal Param As ARTCAM_PARAM) As Integer

            If Not IsNothing(m_GetParam) Then

                Return m_GetParam(m_hACam, Param)

            End If

            Return 0

        End Function

        Public Function Preview() As Integer


            If Not IsNothing(m_Preview) Then

                Return m_Preview(m_hACam)

            End If

            Return 0

        End Function


        Public Function Close() As Integer


            If Not IsNothing(m_Close) Then

                Return m_Close(m_hACam)

            End If
            Return 0

        End Function


        Public Function Start() As Integer


            If Not IsNothing(m_Start) Then
                Return m_Start(m_hACam)
            End If

            Return 0

        End Function


        Public Function Pause() As Integer


            If Not IsNothing(m_Pause) Then

                Return m_Pause(m_hACam)

            End If

            Return 0

        End Function

        ''' <summary>
        ''' Returns an unsigned frame ID from the native side, of the same type GetRaw,
        ''' GetTemperature and GetColor take as their ID argument.
        ''' </summary>
        Public Function OneShot() As UInteger


            If Not IsNothing(m_Oneshot) Then

                Return m_Oneshot(m_hACam)

            End If

            Return 0

        End Function

        ''' <summary>
        ''' The file name is passed as a StringBuilder buffer, and FileType selects the save format
        ''' through the FILESAVETYPE enum.
        ''' </summary>
        Public Function Save(ByVal szFileName As System.Text.StringBuilder, ByVal FileType As FILESAVETYPE) As Integer


            If Not IsNothing(m_Save) Then

                Return m_Save(m_hACam, szFileName, FileType)

            End If

            Return 0


        End Function


        Public Function Rec(ByVal szAviName As System.Text.StringBuilder, ByVal Mode As RECMODE) As Integer


            If Not IsNothing(m_Rec) Then

                Return m_Rec(m_hACam, szAviName, Mode)

            End If

            Return 0


        End Function


        ''' <summary>
        ''' Like OneShot, it yields an unsigned ID that the image retrieval calls below accept.
        ''' </summary>
        Public Function GetNewID() As UInteger


            If Not IsNothing(m_GetNewId) Then


                Return m_GetNewId(m_hACam)

            End If

            Return 0

        End Function

        ''' <summary>
        ''' pImage must point to caller-allocated unmanaged memory. Size is declared Long, so it is
        ''' marshaled as a 64-bit integer, matching DELEGATE_GETRAW.
        ''' </summary>
        Public Function GetRaw(ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer


            If Not IsNothing(m_GetRaw) Then


                Return m_GetRaw(m_hACam, ID, pImage, Size)

            End If

            Return 0


        End Function


        ''' <summary>
        ''' Same buffer contract as GetRaw: the caller owns pImage, whose size is passed as the
        ''' 64-bit Size.
        ''' </summary>
        Public Function GetTemperature(ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer


            If Not IsNothing(m_GetTemperature) Then


                Return m_GetTemperature(m_hACam, ID, pImage, Size)

            End If

            Return 0


        End Function


        ''' <summary>
        ''' Same buffer contract as GetRaw, for the color image retrieved by ID.
        ''' </summary>
        Public Function GetColor(ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer


            If Not IsNothing(m_GetColor) Then

                Return m_GetColor(m_hACam, ID, pImage, Size)

            End If

            Return 0


        End Function

        Public Function Nuc() As Integer


            If Not IsNothing(m_Nuc) Then

                Return m_Nuc(m_hACam)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' Passes a file name buffer to the native table loader. This export is among those
        ''' required for DLL version 1000 and above.
        ''' </summary>
        Public Function SetTable(ByVal szFileName As System.Text.StringBuilder) As Integer

            If Not IsNothing(m_SetTable) Then

                Return m_SetTable(m_hACam, szFileName)

            End If
            Return 0

        End Function

        ''' <summary>
        ''' Returns 0 when GetParam is not bound, so buffer sizes computed from Width and Height
        ''' come out as 0 before a DLL is loaded.
        ''' </summary>
        Public Function Width() As Integer

            If Not IsNothing(m_GetParam) Then

                Return m_GetParam(m_hACam, ARTCAM_PARAM.PARAM_WIDTH)

            End If

            Return 0

        End Function


        Public Function Height() As Integer

            If Not IsNothing(m_GetParam) Then

                Return m_GetParam(m_hACam, ARTCAM_PARAM.PARAM_HEIGHT)

            End If

            Return 0

        End Function

        ''' <summary>
        ''' Maps True to 1 and False to 0. It reports success when the native setter returns
        ''' nonzero, and returns False when the setter export is not bound.
        ''' </summary>
        Public Function NucAuto(ByVal AutoMode As Boolean) As Boolean


            If Not IsNothing(m_SetParam) Then

                If AutoMode Then

                    Return (m_SetParam(m_hACam, ARTCAM_PARAM.PARAM_NUC_AUTO, 1) <> 0)

                Else

                    Return (m_SetParam(m_hACam, ARTCAM_PARAM.PARAM_NUC_AUTO, 0) <> 0)

                End If

            End If

            Return False

        End Function

        ''' <summary>
        ''' Only a native value of exactly 1 counts as auto mode; any other value, including 2 or
        ''' -1, returns False.
        ''' </summary>
        Public Function IsNucAuto() As Boolean

            If Not IsNothing(m_GetParam) Then

                If 1 = m_GetParam(m_hACam, ARTCAM_PARAM.PARAM_NUC_AUTO) Then

                    Return True

                End If

                Return False

            End If

            Return False

        End Function


        ''' <summary>
        ''' Maps RANGE_AUTO, RANGE_LO and RANGE_HI to the native values 0, 1 and 2. Any other enum
        ''' value returns False without calling the native setter.
        ''' </summary>
        Public Function SetRange(ByVal Range As RANGE) As Boolean


            If Not IsNothing(m_SetParam) Then

                If RANGE.RANGE_AUTO = Range Then

                    Return (m_SetParam(m_hACam, ARTCAM_PARAM.PARAM_RANGE, 0) <> 0)

                ElseIf RANGE.RANGE_LO = Range Then

                    Return (m_SetParam(m_hACam, ARTCAM_PARAM.PARAM_RANGE, 1) <> 0)

                ElseIf RANGE.RANGE_HI = Range Then

                    Return (m_SetParam(m_hACam, ARTCAM_PARAM.PARAM_RANGE, 2) <> 0)

                End If

            End If
            Return False

        End Function

        ''' <summary>
        ''' Returns the raw native value (0, 1 or 2 as written by SetRange), not a RANGE enum value.
        ''' </summary>
        Public Function GetRange() As Integer


            If Not IsNothing(m_GetParam) Then

                Return m_GetParam(m_hACam, ARTCAM_PARAM.PARAM_RANGE)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' Sends the four octets in order Add1 to Add4. This export is bound only for the type
        ''' codes listed in LoadLibrary, and the wrapper returns 0 for other DLLs.
        ''' </summary>
        Public Function SetIpAddress(ByVal Add1 As Byte, ByVal Add2 As Byte, ByVal Add3 As Byte, ByVal Add4 As Byte) As Integer


            If Not IsNothing(m_SetIpAddress) Then

                Return m_SetIpAddress(m_hACam, Add1, Add2, Add3, Add4)

            End If
            Return 0


        End Function

        ''' <summary>
        ''' Bound only for type codes 5 and 6, together with EnumDevice, GetDeviceName and
        ''' ConnectToCamera.
        ''' </summary>
        Public Function SetDeviceNumber(ByVal Number As Integer) As Integer


            If Not IsNothing(m_SetDeviceNumber) Then

                Return m_SetDeviceNumber(m_hACam, Number)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' The StringBuilder is passed as a writable buffer, with no explicit size argument.
        ''' </summary>
        Public Function EnumDevice(ByVal szDeviceName As System.Text.StringBuilder) As Integer


            If Not IsNothing(m_EnumDevice) Then

                Return m_EnumDevice(m_hACam, szDeviceName)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' Same buffer pattern as IsCameraEnable: an index, a writable StringBuilder and its size.
        ''' </summary>
        Public Function GetDeviceName(ByVal index As Integer, ByVal szDeviceName As System.Text.StringBuilder, ByVal nSize As Integer) As Integer


            If Not IsNothing(m_GetDeviceName) Then

                Return m_GetDeviceName(m_hACam, index, szDeviceName, nSize)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' The byte array is marshaled to the native side as a pointer to its data.
        ''' </summary>
        Public Function ConnectToCamera(ByVal Address As Byte()) As Integer


            If Not IsNothing(m_ConnectToCamera) Then

                Return m_ConnectToCamera(m_hACam, Address)

            End If
            Return 0


        End Function

        ''' <summary>
        ''' Bound only when the DLL version is 1010 or higher. When it is not bound, the method
        ''' returns 0 and leaves pError unchanged, so callers cannot tell a reading of 0 apart from
        ''' an unsupported call through pError alone.
        ''' </summary>
        Public Function GetInternalTemperature(ByRef pError As Boolean) As Single


            If Not IsNothing(m_GetInternalTemperature) Then

                Return m_GetInternalTemperature(m_hACam, pError)

            End If
            Return 0


        End Function

        ''' <summary>
        ''' Bound only for type codes 20 and 21. A UInt16 key is paired with a Double value.
        ''' </summary>
        Public Function SetOffsetValue(ByVal Data As UInt16, ByVal Value As Double) As Integer


            If Not IsNothing(m_SetOffsetValue) Then

                Return m_SetOffsetValue(m_hACam, Data, Value)

            End If
            Return 0


        End Function


        ''' <summary>
        ''' The native function returns a Double, which CInt rounds to the nearest integer, with
        ''' halves going to the even integer. For example, 36.7 becomes 37 and 24.5 becomes 24.
        ''' </summary>
        Public Function GetOffsetValue(ByVal Data As UInt16, ByRef pError As Boolean) As Integer


            If Not IsNothing(m_GetOffsetValue) Then

                Return CInt(m_GetOffsetValue(m_hACam, Data, pError))

            End If
            Return 0


        End Function


        ''' <summary>
        ''' Same pairing as SetOffsetValue, a UInt16 key and a Double value. Bound only for type
        ''' codes 20 and 21.
        ''' </summary>
        Public Function SetThermoTable(ByVal Data As UInt16, ByVal Value As Double) As Integer

            If Not IsNothing(m_SetThermoTable) Then

                Return m_SetThermoTable(m_hACam, Data, Value)

            End If
            Return 0


        End Function

        ''' <summary>
        ''' Like GetOffsetValue, the native Double result passes through CInt, so only the rounded
        ''' integer reaches the caller.
        ''' </summary>
        Public Function GetThermoTable(ByVal Data As UInt16, ByRef pError As Boolean) As Integer


            If Not IsNothing(m_GetThermoTable) Then

                Return CInt(m_GetThermoTable(m_hACam, Data, pError))

            End If
            Return 0


        End Function


        ''' <summary>
        ''' These delegate types define the marshaling signature for each export. The hACam handle
        ''' comes first wherever the native call is per camera, and Size arguments are 64-bit Long.
        ''' </summary>
        Private Delegate Function DELEGATE_CLOSE(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_CONNECTTOCAMERA(ByVal hACam As Integer, ByVal Address As Byte()) As Integer
        Private Delegate Function DELEGATE_ENUMDEVICE(ByVal hACam As Integer, ByVal szDeviceName As System.Text.StringBuilder) As Integer
        Private Delegate Function DELEGATE_GETCOLOR(ByVal hACam As Integer, ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer
        Private Delegate Function DELEGATE_GETDEVICENAME(ByVal hACam As Integer, ByVal index As Integer, ByVal szDeviceName As System.Text.StringBuilder, ByVal nSize As Integer) As Integer
        ''' <summary>
        ''' The only export taking no camera handle, since it is called before any camera exists.
        ''' </summary>
        Private Delegate Function DELEGATE_GETDLLVERSION() As Integer
        Private Delegate Function DELEGATE_GETINTERNALTEMPERATURE(ByVal hACam As Integer, ByRef pError As Boolean) As Single
        Private Delegate Function DELEGATE_GETLASTERROR(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_GETNEWID(ByVal hACam As Integer) As UInteger
        Private Delegate Function DELEGATE_GETOFFSETVALUE(ByVal hACam As Integer, ByVal Data As UInt16, ByRef pError As Boolean) As Double
        Private Delegate Function DELEGATE_GETPARAM(ByVal hACam As Integer, ByVal Param As ARTCAM_PARAM) As Integer
        Private Delegate Function DELEGATE_GETRAW(ByVal hACam As Integer, ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer
        Private Delegate Function DELEGATE_GETTEMPERATURE(ByVal hACam As Integer, ByVal ID As UInteger, ByVal pImage As IntPtr, ByVal Size As Long) As Integer
        Private Delegate Function DELEGATE_GETTHERMOTABLE(ByVal hACam As Integer, ByVal Data As UInt16, ByRef pError As Boolean) As Double
        ''' <summary>
        ''' Takes a window handle and returns the camera handle stored in m_hACam.
        ''' </summary>
        Private Delegate Function DELEGATE_INITIALIZE(ByVal hWnd As IntPtr) As Integer
        ''' <summary>
        ''' Returns Boolean, unlike most exports here, which return Integer status codes.
        ''' </summary>
        Private Delegate Function DELEGATE_ISCAMERAENABLE(ByVal hACam As Integer, ByVal index As Integer, ByVal szDeviceName As System.Text.StringBuilder, ByVal Size As Integer) As Boolean
        Private Delegate Function DELEGATE_NUC(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_ONESHOT(ByVal hACam As Integer) As UInteger
        Private Delegate Function DELEGATE_PAUSE(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_PREVIEW(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_REC(ByVal hACam As Integer, ByVal szAviName As System.Text.StringBuilder, ByVal Mode As RECMODE) As Integer
        Private Delegate Function DELEGATE_RELEASE(ByVal hACam As Integer) As Integer
        Private Delegate Function DELEGATE_SAVE(ByVal hACam As Integer, ByVal szFileName As System.Text.StringBuilder, ByVal FileType As FILESAVETYPE) As Integer
        Private Delegate Function DELEGATE_SETCAMERANUMBER(ByVal hACam As Integer, ByVal Number As Integer) As Integer
        Private Delegate Function DELEGATE_SETCAMERATYPE(ByVal hACam As Integer, ByVal Type As ARTCAM_CAMERATYPE) As Integer
        Private Delegate Function DELEGATE_SETDEVICENUMBER(ByVal hACam As Integer, ByVal Number As Integer) As Integer
        Private Delegate Function DELEGATE_SETIPADDRESS(ByVal hACam As Integer, ByVal Add1 As Byte, ByVal Add2 As Byte, ByVal Add3 As Byte, ByVal Add4 As Byte) As Integer
        Private Delegate Function DELEGATE_SETOFFSETVALUE(ByVal hACam As Integer, ByVal Data As UInt16, ByVal Temperature As Double) As Integer
        Private Delegate Function DELEGATE_SETPARAM(ByVal hACam As Integer, ByVal Param As ARTCAM_PARAM, ByVal Value As Integer) As Integer
        Private Delegate Function DELEGATE_SETTABLE(ByVal hACam As Integer, ByVal szFileName As System.Text.StringBuilder) As Integer
        Private Delegate Function DELEGATE_SETTHERMOTABLE(ByVal hACam As Integer, ByVal Data As UInt16, ByVal Temperature As Double) As Integer
        Private Delegate Function DELEGATE_SETWINDOWHANDLE(ByVal hACam As Integer, ByVal hWnd As IntPtr) As Integer
        Private Delegate Function DELEGATE_START(ByVal hACam As Integer) As Integer


    End Class


End Namespace
