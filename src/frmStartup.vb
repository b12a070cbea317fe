''' <summary>
''' Loads settings from an INI file when the form opens, lets the user open the config dialog
''' modally, and starts the game through Main once a window or full-screen button has set the
''' display mode.
''' </summary>
Public Class frmStartup

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        ' vScrMode 1 selects windowed play and 0 selects full screen.
        vScrMode = 1
        ' vScrMode is assigned before Go runs, so it already holds the choice when Main starts.
        Go()
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        vScrMode = 0
        Go()
    End Sub

    Public Sub Go()

        Main()

    End Sub

    Private Sub frmStartup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Settings are loaded on form load, before any button can start the game.
        Call ReadConfig()
    End Sub

    Public Sub ReadConfig()

        Dim s As String

        ' The INI file is read from the folder holding the executable, under the section
        ' "IROMONO".
        s = Application.StartupPath
        s = s & "\iromono.ini"

        If System.IO.File.Exists(s) = True Then
            Dim vIni As New EasyIni.EasyIni(s)
            'INIAppNameを指定する
            vIni.INIAppName = "IROMONO"

            ' When the file exists, each setting is taken from its key here.
            cEasyFlag = vIni.EasyGetVal("DIFF")
            cAtariFlag = vIni.EasyGetVal("ATARI")
            cNonWaitFlag = vIni.EasyGetVal("NONWAIT")
            cShotButton = vIni.EasyGetVal("SHOT")
            cChangeButton = vIni.EasyGetVal("CHANGE")
            vHiscore = vIni.EasyGetVal("HISCORE")
        Else
            ' The defaults below are used only when the whole file is absent.
            cEasyFlag = 0
            cAtariFlag = 0
            cNonWaitFlag = 0
            cShotButton = 16
            cChangeButton = 32
            vHiscore = 40000

        End If

    End Sub

    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click
        ' ShowDialog is modal, so this form waits until the config form closes.
        frmConfig.ShowDialog()

    End Sub
End Class
