Imports System.IO

' Jobs 1 and 2: the startup window reads iromono.ini beside the executable, and the settings
' dialog writes it.
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' The ini sits in the test host's startup folder, the same place the startup window reads and
    ''' the dialog writes, so it is deleted before and after each test.
    ''' </summary>
    Private ReadOnly fIni As String = Path.Combine(Application.StartupPath, "iromono.ini")

    Public Sub New()
        File.Delete(fIni)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(fIni)
    End Sub

    <Fact>
    Public Sub StartWithoutIniTakesTheDefaults()
        ' These non-default values prove that ReadConfig overwrites them with defaults when no ini
        ' exists.
        cEasyFlag = 2
        cShotButton = 64
        Dim vStartup As New frmStartup()
        vStartup.ReadConfig()
        Assert.Equal({0, 0, 0, 16, 32, 40000}, {cEasyFlag, cAtariFlag, cNonWaitFlag, cShotButton, cChangeButton, vHiscore})
    End Sub

    <Fact>
    Public Sub OkWritesTheSettingsThatTheNextStartReadsBack()
        ' Reading with no ini resets every setting to its default first.
        Call New frmStartup().ReadConfig()
        vHiscore = 51230
        Dim vConfig As New frmConfig()
        ' ShowDialog blocks until the form closes, so the edits and the OK click run from the
        ' Shown handler.
        AddHandler vConfig.Shown, Sub()
                                      vConfig.cmbDiff.SelectedIndex = 2
                                      vConfig.chkAtari.Checked = True
                                      vConfig.cmbShot.SelectedIndex = 2
                                      vConfig.btnOK.PerformClick()
                                  End Sub
        vConfig.ShowDialog()
        Assert.Equal({DIFF_HARD, 1, 64}, {cEasyFlag, cAtariFlag, cShotButton})

        ' The values are changed away from what was saved, so the second read must take them from
        ' the ini.
        cEasyFlag = 0
        cAtariFlag = 0
        cShotButton = 16
        vHiscore = 0
        Call New frmStartup().ReadConfig()
        ' cNonWaitFlag and cChangeButton were never changed in the dialog, so they come back as
        ' their defaults 0 and 32.
        Assert.Equal({DIFF_HARD, 1, 0, 64, 32, 51230}, {cEasyFlag, cAtariFlag, cNonWaitFlag, cShotButton, cChangeButton, vHiscore})
    End Sub

    <Fact>
    Public Sub DialogShowsTheCurrentValuesAndCancelChangesNothing()
        cEasyFlag = DIFF_EASY
        cAtariFlag = 0
        cNonWaitFlag = 1
        cShotButton = 2048
        cChangeButton = 64
        ' The dialog's values are captured inside Shown, because they are only readable while it
        ' is open.
        Dim vShown() As Object = Nothing
        Dim vConfig As New frmConfig()
        AddHandler vConfig.Shown, Sub()
                                      vShown = {vConfig.cmbDiff.SelectedIndex, vConfig.chkAtari.Checked, vConfig.chkNonWait.Checked,
                                                vConfig.cmbShot.Text, vConfig.cmbChange.Text}
                                      vConfig.cmbDiff.SelectedIndex = 2
                                      vConfig.chkNonWait.Checked = False
                                      vConfig.btnCancel.PerformClick()
                                  End Sub
        vConfig.ShowDialog()
        ' The button codes 2048 and 64 appear as the texts "W" and "C".
        Assert.Equal({0, False, True, "W", "C"}, vShown)
        Assert.Equal({DIFF_EASY, 0, 1, 2048, 64}, {cEasyFlag, cAtariFlag, cNonWaitFlag, cShotButton, cChangeButton})
        ' Cancel creates no ini.
        Assert.False(File.Exists(fIni))
    End Sub

End Class
