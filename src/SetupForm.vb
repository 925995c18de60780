''' <summary>
''' カメラの温度などの各種設定を行うウィンドウ。メインウィンドウの設定値を表示し、
''' 設定ボタンでカメラへ書き込みます。
''' </summary>
Public Class SetupForm
    ''' <summary>
    ''' Must be set by whoever opens the form before it is shown, because both Load and the OK
    ''' button call IsInit on it straight away.
    ''' </summary>
    Public m_ArtCam As ArtCamSdk.CArtCam
    ''' <summary>
    ''' The main window whose fields fill the controls on Load and receive the values read back from
    ''' the camera on OK.
    ''' </summary>
    Public m_MainFrom As Sample_CB_Form

    Private Sub SetupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without an initialized camera the controls stay empty and the range list stays unfilled,
        ' and OK then writes nothing and only closes.
        If m_ArtCam.IsInit() Then
            textBoxWaitTime.Text = m_MainFrom.m_lWaiteTime.ToString()
            textBoxRingCount.Text = m_MainFrom.m_lRingCount.ToString()
            textBoxWaitNuc.Text = m_MainFrom.m_lWaitNuc.ToString()
            checkBoxColorAuto.Checked = (m_MainFrom.m_lColorAuto <> 0)
            textBoxColorMin.Text = m_MainFrom.m_lColorMIN.ToString()
            textBoxColorMax.Text = m_MainFrom.m_lColorMAX.ToString()
            checkBoxAutoNuc.Checked = m_MainFrom.m_bAutoNuc

            ' 項目の順番は RANGE の値(自動=0、低温=1、高温=2)と同じです
            comboBoxRange.Items.Add("自動")
            comboBoxRange.Items.Add("低温")
            comboBoxRange.Items.Add("高温")
            ' m_lRange is used directly as the list index, so it must be 0, 1 or 2 to select the
            ' matching item.
            comboBoxRange.SelectedIndex = m_MainFrom.m_lRange

            checkBoxShowMirror.Checked = (m_MainFrom.m_ShowMirrorV <> 0)
            checkBoxDataMirror.Checked = (m_MainFrom.m_DataMirrorV <> 0)
        End If
    End Sub

    '数値欄の値をカメラに設定し、カメラが返す値を返します
    Private Function WriteParam(ByVal Param As ArtCamSdk.ARTCAM_PARAM, ByVal textBox As TextBox) As Long
        Dim iValue As Integer
        ' 空欄や読めない値のときは設定を変えません
        If Integer.TryParse(textBox.Text, iValue) Then
            m_ArtCam.SetParam(Param, iValue)
        End If
        ' The camera's read-back is returned instead of the parsed number, so the main window
        ' stores what the camera kept. For example, a blank wait-time box leaves both the camera
        ' and m_lWaiteTime at their earlier value.
        Return m_ArtCam.GetParam(Param)
    End Function

    ''' <summary>
    ''' Writes 1 for a checked box and 0 otherwise, then returns the camera's read-back. The main
    ''' window keeps that value as its nonzero/zero flag for the next Load.
    ''' </summary>
    Private Function WriteCheck(ByVal Param As ArtCamSdk.ARTCAM_PARAM, ByVal checkBox As CheckBox) As Long
        m_ArtCam.SetParam(Param, IIf(checkBox.Checked, 1, 0))
        Return m_ArtCam.GetParam(Param)
    End Function

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        If m_ArtCam.IsInit() Then
            m_MainFrom.m_lWaiteTime = WriteParam(ArtCamSdk.ARTCAM_PARAM.PARAM_WAITTIME, textBoxWaitTime)
            m_MainFrom.m_lRingCount = WriteParam(ArtCamSdk.ARTCAM_PARAM.PARAM_RINGCOUNT, textBoxRingCount)
            m_MainFrom.m_lWaitNuc = WriteParam(ArtCamSdk.ARTCAM_PARAM.PARAM_WAITNUC, textBoxWaitNuc)
            ' 自動カラーを先に切り替えてから表示範囲を設定します
            m_MainFrom.m_lColorAuto = WriteCheck(ArtCamSdk.ARTCAM_PARAM.PARAM_COLOR_AUTO, checkBoxColorAuto)
            m_MainFrom.m_lColorMIN = WriteParam(ArtCamSdk.ARTCAM_PARAM.PARAM_COLOR_MIN, textBoxColorMin)
            m_MainFrom.m_lColorMAX = WriteParam(ArtCamSdk.ARTCAM_PARAM.PARAM_COLOR_MAX, textBoxColorMax)

            ' Auto NUC and the range have their own calls instead of SetParam, but they follow the
            ' same pattern of writing and then storing what the camera reports.
            m_ArtCam.NucAuto(checkBoxAutoNuc.Checked)
            m_MainFrom.m_bAutoNuc = m_ArtCam.IsNucAuto()

            ' The list index is cast straight to RANGE, so this works only while the item order
            ' matches the enum.
            m_ArtCam.SetRange(CType(comboBoxRange.SelectedIndex, ArtCamSdk.RANGE))
            m_MainFrom.m_lRange = m_ArtCam.GetRange()

            m_MainFrom.m_ShowMirrorV = WriteCheck(ArtCamSdk.ARTCAM_PARAM.PARAM_SHOW_MIRROR, checkBoxShowMirror)
            m_MainFrom.m_DataMirrorV = WriteCheck(ArtCamSdk.ARTCAM_PARAM.PARAM_DATA_MIRROR, checkBoxDataMirror)
        End If
        ' The form closes whether or not the camera was initialized.
        Me.Close()
    End Sub

    'ＮＵＣ(不均一補正)を手動で実行します
    Private Sub buttonNuc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonNuc.Click
        m_ArtCam.Nuc()
    End Sub

    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub

    Private Sub textBoxNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles textBoxWaitTime.KeyPress, textBoxRingCount.KeyPress, textBoxWaitNuc.KeyPress, textBoxColorMin.KeyPress, textBoxColorMax.KeyPress
        ' Control keys pass so Backspace and clipboard shortcuts still work.
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            ' Setting Handled drops the character, so typing 'x' in a number box leaves its text
            ' unchanged while '7' is inserted. Text put in by code is not filtered, which is why
            ' WriteParam still uses TryParse.
            e.Handled = True
        End If
    End Sub
End Class
