' Dialog for entering a camera's IPv4 address in four decimal boxes and its MAC address in six
' hexadecimal boxes. The caller sets m_CameraType before the form loads. Load then fills in
' default addresses, leaves enabled only the boxes that type uses, and attaches one key filter to
' all ten boxes. OK parses the boxes back into m_IpAdd and m_MacAdd, and GetAddress hands one of
' those arrays to the caller, chosen by its length.
Imports Sample_VB.ArtCamSdk

Public Class IpSetForm
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown. Changing it afterwards does
    ''' not enable or disable any boxes.
    ''' </summary>
    Public m_CameraType As Integer = 1

    ''' <summary>
    ''' These stay all zeros unless OK is clicked while every box of that kind holds a valid value.
    ''' The readers overwrite the contents in place.
    ''' </summary>
    Public m_IpAdd() As Byte = {0, 0, 0, 0}
    Public m_MacAdd() As Byte = {0, 0, 0, 0, 0, 0}

    Private Sub IpSetForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' 初期値設定
        Dim tmpIp() As Byte = {192, 168, 1, 119}
        ' Disabled boxes keep these defaults, and OK parses them too. For a LAN type, m_MacAdd
        ' therefore ends up as 00-26-C1-00-00-01.
        SetFormItemIp(tmpIp)

        Dim tmpMac() As Byte = {&H0, &H26, &HC1, &H0, &H0, &H1}
        SetFormItemMac(tmpMac)

        ' Only the boxes left enabled can be edited. The LAN types keep the IP boxes, the GigE
        ' types keep the MAC boxes, and any other value disables both.
        If m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN _
        Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN2 Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN2 _
        Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320LAN3 Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640LAN3 Then
            ' シリアル
            textBoxMac_1.Enabled = False
            textBoxMac_2.Enabled = False
            textBoxMac_3.Enabled = False
            textBoxMac_4.Enabled = False
            textBoxMac_5.Enabled = False
            textBoxMac_6.Enabled = False
        ElseIf m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_320GIGE Or m_CameraType = ARTCAM_CAMERATYPE.ARTCAM_CAMERATYPE_640GIGE Then
            textBoxIp_1.Enabled = False
            textBoxIp_2.Enabled = False
            textBoxIp_3.Enabled = False
            textBoxIp_4.Enabled = False
        Else
            ' それ以外。例えば、Usb3.0の場合
            textBoxMac_1.Enabled = False
            textBoxMac_2.Enabled = False
            textBoxMac_3.Enabled = False
            textBoxMac_4.Enabled = False
            textBoxMac_5.Enabled = False
            textBoxMac_6.Enabled = False

            textBoxIp_1.Enabled = False
            textBoxIp_2.Enabled = False
            textBoxIp_3.Enabled = False
            textBoxIp_4.Enabled = False
        End If

        ' キーイベントの追加
        AddHandler textBoxIp_1.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxIp_2.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxIp_3.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxIp_4.KeyPress, AddressOf textBoxIpMac_KeyPress

        AddHandler textBoxMac_1.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxMac_2.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxMac_3.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxMac_4.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxMac_5.KeyPress, AddressOf textBoxIpMac_KeyPress
        AddHandler textBoxMac_6.KeyPress, AddressOf textBoxIpMac_KeyPress
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click


        ' Both readers run whatever the camera type. A reader that finds an empty or unparsable
        ' box leaves its array unchanged.
        GetFormItemIp(m_IpAdd)
        GetFormItemMac(m_MacAdd)
        Me.Close()
    End Sub

    Private Sub SetFormItemIp(ByVal Address() As Byte)

        textBoxIp_1.Text = Address(0).ToString()
        textBoxIp_2.Text = Address(1).ToString()
        textBoxIp_3.Text = Address(2).ToString()
        textBoxIp_4.Text = Address(3).ToString()
    End Sub

    Private Sub SetFormItemMac(ByVal Address() As Byte)

        ' X2 pads each byte to two upper-case hex digits, so &H1 shows as 01 and &HC1 as C1.
        textBoxMac_1.Text = Address(0).ToString("X2")
        textBoxMac_2.Text = Address(1).ToString("X2")
        textBoxMac_3.Text = Address(2).ToString("X2")
        textBoxMac_4.Text = Address(3).ToString("X2")
        textBoxMac_5.Text = Address(4).ToString("X2")
        textBoxMac_6.Text = Address(5).ToString("X2")
    End Sub

    Private Sub GetFormItemIp(ByRef Address() As Byte)
        If textBoxIp_1.Text = String.Empty _
        Or textBoxIp_2.Text = String.Empty _
        Or textBoxIp_3.Text = String.Empty _
        Or textBoxIp_4.Text = String.Empty Then
            Exit Sub
        End If

        ' A value above 255 does not fit in a Byte, and keeps the earlier address as an empty box does.
        Dim part(3) As Byte
        ' And does not short-circuit in VB, so all four parses run. The result is copied only when
        ' every one succeeds, so Address never receives a partly updated address.
        If Byte.TryParse(textBoxIp_1.Text, part(0)) And Byte.TryParse(textBoxIp_2.Text, part(1)) _
        And Byte.TryParse(textBoxIp_3.Text, part(2)) And Byte.TryParse(textBoxIp_4.Text, part(3)) Then
            part.CopyTo(Address, 0)
        End If
    End Sub

    ''' <summary>
    ''' The array is changed through its contents, so passing it ByVal still updates m_MacAdd.
    ''' </summary>
    Private Sub GetFormItemMac(ByVal Address() As Byte)

        If textBoxMac_1.Text = String.Empty _
        Or textBoxMac_2.Text = String.Empty _
        Or textBoxMac_3.Text = String.Empty _
        Or textBoxMac_4.Text = String.Empty _
        Or textBoxMac_5.Text = String.Empty _
        Or textBoxMac_6.Text = String.Empty Then
            Exit Sub
        End If

        ' Parses in base 16, for example "C1" becomes 193. A value above FF does not fit in a Byte,
        ' and keeps the earlier address as an empty box does.
        Dim hexStyle As Globalization.NumberStyles = Globalization.NumberStyles.AllowHexSpecifier
        Dim part(5) As Byte
        If Byte.TryParse(textBoxMac_1.Text, hexStyle, Nothing, part(0)) And Byte.TryParse(textBoxMac_2.Text, hexStyle, Nothing, part(1)) _
        And Byte.TryParse(textBoxMac_3.Text, hexStyle, Nothing, part(2)) And Byte.TryParse(textBoxMac_4.Text, hexStyle, Nothing, part(3)) _
        And Byte.TryParse(textBoxMac_5.Text, hexStyle, Nothing, part(4)) And Byte.TryParse(textBoxMac_6.Text, hexStyle, Nothing, part(5)) Then
            part.CopyTo(Address, 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the form's own array, not a copy, so later changes through Address also change the
    ''' form's field. A size of 4 gives the IP address and 6 gives the MAC address. Any other size
    ''' returns False and leaves Address as it was.
    ''' </summary>
    Public Function GetAddress(ByRef Address() As Byte, ByVal Size As Integer) As Boolean
        'IPアドレスはサイズ4
        If Size = 4 Then
            Address = m_IpAdd
            'MACアドレスはサイズ6
        ElseIf Size = 6 Then
            Address = m_MacAdd
        Else
            Return (False)
        End If

        Return (True)
    End Function

    ''' <summary>
    ''' Cancels every key except 0 to 9 and Backspace. In MAC boxes, Uri.IsHexDigit also lets a to f
    ''' and A to F through, so typing "c1" is accepted and later parses to 193.
    ''' </summary>
    Private Sub textBoxIpMac_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' MACアドレス欄では16進数の文字も許可する
        Dim isMacHex As Boolean = (sender Is textBoxMac_1 Or sender Is textBoxMac_2 Or sender Is textBoxMac_3 _
            Or sender Is textBoxMac_4 Or sender Is textBoxMac_5 Or sender Is textBoxMac_6) And Uri.IsHexDigit(e.KeyChar)
        ' 数字と制御文字（バックスペースキーなど）
        If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And _
           (e.KeyChar <> ControlChars.Back) And Not isMacHex Then
            'キーイベントをキャンセルする
            e.Handled = True
        End If
    End Sub
End Class
