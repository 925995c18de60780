''' <summary>
''' Provides a dialog that starts and stops recording on a shared ArtCam camera object. On load, it
''' reads the camera's AVI size limit, recording mode and recording flag to fill the controls and
''' pick the button caption. The record button toggles between two actions. When idle, it asks the
''' main form for a save dialog, builds a file name whose suffix follows the mode, and calls Rec
''' with that mode. When running, it calls Rec with REC_NONE and refreshes the main form's menu.
''' m_ArtCam must be set before the form loads, and m_MainFrom before the button is clicked.
''' </summary>
Public Class RecordForm
    Public m_ArtCam As ArtCamSdk.CArtCam
    Public m_MainFrom As Sample_CB_Form

    ''' <summary>
    ''' Tracks whether recording is active; seeding it from PARAM_REC on load lets a reopened form
    ''' show the stop caption.
    ''' </summary>
    Private m_bRun As Boolean = False

    Private Sub RecordForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_ArtCam.IsInit() Then
            Dim iValue As Integer
            iValue = m_ArtCam.GetParam(ArtCamSdk.ARTCAM_PARAM.PARAM_AVIMAXSIZE)
            textBoxAvi.Text = iValue.ToString()

            ' Item order matters, because the combo index is set from PARAM_RECMODE and cast
            ' straight to RECMODE.
            comboBoxRec.Items.Add("動画保存をしません")
            comboBoxRec.Items.Add("センサーデータをＲＡＷで保存します")
            comboBoxRec.Items.Add("擬似カラー画像をＡＶＩで保存します")
            comboBoxRec.Items.Add("温度データをＲＡＷで保存します")

            comboBoxRec.SelectedIndex = m_ArtCam.GetParam(ArtCamSdk.ARTCAM_PARAM.PARAM_RECMODE)
            ' Any nonzero PARAM_REC value counts as recording.
            m_bRun = Not (0 = m_ArtCam.GetParam(ArtCamSdk.ARTCAM_PARAM.PARAM_REC))

            If m_bRun Then
                buttonRec.Text = "録画停止"
            Else
                buttonRec.Text = "録画開始"
            End If
        End If
    End Sub

    Private Sub buttonRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRec.Click
        ' Stays empty for REC_NONE calls; only the start branch appends a path.
        Dim sb As New System.Text.StringBuilder(1024)

        ' Index 0 sends REC_NONE with an empty buffer. While recording, the stop branch below
        ' sends it and resets the button, the flag and the main menu.
        If 0 = comboBoxRec.SelectedIndex And Not m_bRun Then
            m_ArtCam.Rec(sb, ArtCamSdk.RECMODE.REC_NONE)
        Else
            If 2 = comboBoxRec.SelectedIndex Then
                Dim aviSize As Integer
                ' Text that fails to parse, such as empty or too large input, leaves the camera's
                ' limit unchanged.
                If Integer.TryParse(textBoxAvi.Text, aviSize) Then
                    m_ArtCam.SetParam(ArtCamSdk.ARTCAM_PARAM.PARAM_AVIMAXSIZE, aviSize)
                End If
            End If

            Dim sfd As SaveFileDialog = m_MainFrom.GetFileHeader(comboBoxRec.SelectedIndex)
            If Not m_bRun Then
                If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim s As String = sfd.FileName
                    Dim recmode As Integer = comboBoxRec.SelectedIndex
                    ' Replaces the chosen extension; for example, C:\data\run1.bmp in mode 1
                    ' becomes C:\data\run1_D_M.raw.
                    s = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(s), System.IO.Path.GetFileNameWithoutExtension(s))
                    Select Case comboBoxRec.SelectedIndex
                        Case 1
                            s += "_D_M.raw"
                        Case 2
                            s += ".avi"
                        Case 3
                            s += "_T_M.dat"
                    End Select
                    sb.Append(s)

                    ' Cancelling the dialog skips this, so m_bRun stays False and nothing is sent.
                    m_ArtCam.Rec(sb, CType(recmode, ArtCamSdk.RECMODE))

                    buttonRec.Text = "録画停止"
                    m_bRun = True
                End If
            Else
                m_ArtCam.Rec(sb, ArtCamSdk.RECMODE.REC_NONE)
                ' Only the stop path refreshes the main form's menu.
                m_MainFrom.updateMenu(1)
                buttonRec.Text = "録画開始"
                m_bRun = False
            End If
        End If
    End Sub

    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
    End Sub

    Private Sub comboBoxRec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboBoxRec.SelectedIndexChanged
        ' The size box is editable only in mode 2, the one case where its value is written back.
        If 2 = comboBoxRec.SelectedIndex Then
            textBoxAvi.Enabled = True
        Else
            textBoxAvi.Enabled = False
        End If
    End Sub

    Private Sub textBoxAvi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles textBoxAvi.KeyPress
        ' Allows control characters such as Backspace so editing still works.
        If Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
End Class
