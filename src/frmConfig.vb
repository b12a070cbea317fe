Public Class frmConfig

    ' cEasyFlag in the order of cmbDiff's items: easy, normal, hard.
    Private ReadOnly aDiffValue() As Integer = {DIFF_EASY, DIFF_NORMAL, DIFF_HARD}
    ' Pad button bits in the order of the button lists: Z, X, C, A, S, D, Q, W on the keyboard.
    Private ReadOnly aButtonValue() As Integer = {16, 32, 64, 128, 256, 512, 1024, 2048}

    Private Sub frmConfig_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' The dialog opens showing the current settings each time.
        If Visible = False Then Exit Sub
        cmbDiff.SelectedIndex = Array.IndexOf(aDiffValue, cEasyFlag)
        chkAtari.Checked = (cAtariFlag = 1)
        chkNonWait.Checked = (cNonWaitFlag = 1)
        cmbShot.SelectedIndex = Array.IndexOf(aButtonValue, cShotButton)
        cmbChange.SelectedIndex = Array.IndexOf(aButtonValue, cChangeButton)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        cEasyFlag = aDiffValue(cmbDiff.SelectedIndex)
        cAtariFlag = If(chkAtari.Checked, 1, 0)
        cNonWaitFlag = If(chkNonWait.Checked, 1, 0)
        cShotButton = aButtonValue(cmbShot.SelectedIndex)
        cChangeButton = aButtonValue(cmbChange.SelectedIndex)

        ' Written beside the executable, where frmStartup.ReadConfig reads it.
        Dim vIni As New EasyIni.EasyIni(Application.StartupPath & "\iromono.ini")
        vIni.INIAppName = "IROMONO"
        vIni.EasySetVal("DIFF", cEasyFlag)
        vIni.EasySetVal("ATARI", cAtariFlag)
        vIni.EasySetVal("NONWAIT", cNonWaitFlag)
        vIni.EasySetVal("SHOT", cShotButton)
        vIni.EasySetVal("CHANGE", cChangeButton)
        vIni.EasySetVal("HISCORE", vHiscore)

        Me.Close()

    End Sub
End Class
