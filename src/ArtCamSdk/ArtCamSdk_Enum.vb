' Declares named Integer constants for the ArtCamSdk namespace: recording modes, range choices,
' window-message codes, camera types, error results, file save types and parameter identifiers.
' Every member has an explicit value, so callers pass and compare these numbers.
Namespace ArtCamSdk
''' <summary>
''' REC_NONE is 0, so a RECMODE variable left at its default reads as REC_NONE.
''' </summary>
Public Enum RECMODE
    REC_NONE = 0
    REC_DATA = 1
    REC_IMAGE = 2
    REC_T = 3
End Enum

''' <summary>
''' An unassigned RANGE variable defaults to 0, which is RANGE_AUTO.
''' </summary>
Public Enum RANGE
    RANGE_AUTO = 0
    RANGE_LO = 1
    RANGE_HI = 2
End Enum

''' <summary>
''' These codes sit just above &amp;H8000 (WM_APP), the Windows range for application-defined
''' messages.
''' </summary>
Public Enum DLL_MESSAGE
    WM_GRAPHNOTIFY = &H8001
    WM_GRAPHPAINT = &H8002
    WM_ERROR = &H8003
End Enum

''' <summary>
''' Numbering has gaps after 12 and 21, so a value between the lowest and highest member is not
''' always a defined camera type.
''' </summary>
Public Enum ARTCAM_CAMERATYPE
    ARTCAM_CAMERATYPE_320 = 1
    ARTCAM_CAMERATYPE_640 = 2
    ARTCAM_CAMERATYPE_320LAN = 3
    ARTCAM_CAMERATYPE_640LAN = 4
    ARTCAM_CAMERATYPE_320GIGE = 5
    ARTCAM_CAMERATYPE_640GIGE = 6
    ARTCAM_CAMERATYPE_320WOM = 7
    ARTCAM_CAMERATYPE_640WOM = 8
    ARTCAM_CAMERATYPE_320LAN2 = 9
    ARTCAM_CAMERATYPE_640LAN2 = 10
    ARTCAM_CAMERATYPE_320LAN3 = 11
    ARTCAM_CAMERATYPE_640LAN3 = 12
    ARTCAM_CAMERATYPE_640P = 20
    ARTCAM_CAMERATYPE_384P = 21
    ARTCAM_CAMERATYPE_384P2 = 30
    ARTCAM_CAMERATYPE_640P2 = 31
End Enum


''' <summary>
''' ARTCAMSDK_NOERROR is 0; every other member marks a failure.
''' </summary>
Public Enum ARTCAMSDK_ERROR
    ARTCAMSDK_NOERROR = 0
    ARTCAMSDK_NOT_INITIALIZE = 1
    ARTCAMSDK_DISABLEDDEVICE = 2
    ARTCAMSDK_CAPTURE = 3
    ARTCAMSDK_CAPTURELOST = 4
    ARTCAMSDK_PARAM = 5
    ARTCAMSDK_OUTOFMEMORY = 6
    ARTCAMSDK_CREATETHREAD = 7
    ARTCAMSDK_CAMERASET = 8
    ARTCAMSDK_FILENOTFOUND = 9
    ARTCAMSDK_UNSUPPORTED = 10
    ARTCAMSDK_UNKNOWN = 11
End Enum

Public Enum FILESAVETYPE
    FILETYPE_IMAGE_BITMAP = 0
    FILETYPE_IMAGE_RAW = 1
    FILETYPE_IMAGE_JPEG_HIGH = 2
    FILETYPE_IMAGE_JPEG_NOMAL = 3
    FILETYPE_IMAGE_JPEG_LOW = 4
    FILETYPE_IMAGE_PNG = 5
    FILETYPE_IMAGE_TIFF = 6
    FILETYPE_DATA_RAW = 7
    FILETYPE_DATA_PNG = 8
    FILETYPE_DATA_TIFF = 9
    FILETYPE_T_CHAR = 10
    FILETYPE_T_BYTE = 11
    FILETYPE_T_LONG = 12
    FILETYPE_T_FLOAT = 13
End Enum

Public Enum ARTCAM_PARAM
    PARAM_NONE = 0
    PARAM_WIDTH = 1
    PARAM_HEIGHT = 2
    PARAM_FPS = 3
    PARAM_RECMODE = 4
    PARAM_PREVIEW = 5
    PARAM_PAUSE = 6
    PARAM_REC = 7
    PARAM_RINGCOUNT = 8
    PARAM_WAITTIME = 9
    PARAM_WAITNUC = 10
    PARAM_AVIMAXSIZE = 11
    PARAM_COLOR_AUTO = 12
    PARAM_COLOR_MIN = 13
    PARAM_COLOR_MAX = 14
    PARAM_NUC_AUTO = 15
    PARAM_RANGE = 16
    PARAM_SHOW_MIRROR = 17
    PARAM_DATA_MIRROR = 18
End Enum
End Namespace
