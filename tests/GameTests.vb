' Jobs 3 to 9: the game window, the title screen and play, driven through modMain.
Public Class GameTests

    <Fact>
    Public Sub WindowedStartOpensTheGameWindowWithTheArt()
        Dim vWindow As Form = OpenWindow(1)
        Dim W As Integer, H As Integer
        Assert.Equal(New Size(640, 480), vWindow.ClientSize)
        DX.GetGraphSize(hFighter, W, H)
        Assert.Equal({32, 32}, {W, H})
        DX.GetGraphSize(hEnemy(5, 7), W, H)
        Assert.Equal({180, 160}, {W, H})
        DX.GetGraphSize(hBomb(5), W, H)
        Assert.Equal({32, 32}, {W, H})
    End Sub

    <Fact>
    Public Sub FullScreenStartCoversTheScreen()
        Dim vWindow As Form = OpenWindow(0)
        Assert.Equal(FormBorderStyle.None, vWindow.FormBorderStyle)
        Assert.Equal(Screen.PrimaryScreen.Bounds, vWindow.Bounds)
        OpenWindow(1)
    End Sub

    <Fact>
    Public Sub TitleStartsAGameOpensTheSettingsAndQuits()
        NewGame(DIFF_HARD)
        Assert.Equal({1, 0, 2}, {vStage, vScore, vLoop})
        Assert.Equal({320.0, 448.0}, {oFighter.GetX(), oFighter.GetY()})
        NewGame(DIFF_NORMAL)
        Assert.Equal(1, vLoop)

        ' Enter opens the settings dialog; after it closes, Space starts the game.
        Dim vOpened As Boolean = False
        Dim vTimer As New Timer With {.Interval = 50}
        AddHandler vTimer.Tick, Sub()
                                    vTimer.Stop()
                                    Dim vConfig As frmConfig = Application.OpenForms.OfType(Of frmConfig)().FirstOrDefault()
                                    vOpened = vConfig IsNot Nothing
                                    Release(Keys.Return)
                                    Press(Keys.Space)
                                    If vOpened Then vConfig.btnCancel.PerformClick()
                                End Sub
        vTimer.Start()
        Press(Keys.Return)
        Assert.Equal(0, Title())
        Release(Keys.Space)
        Assert.True(vOpened)

        Press(Keys.Escape)
        Assert.Equal(-1, Title())
        Release(Keys.Escape)
    End Sub

    <Fact>
    Public Sub PlayMovesTheFighterFiresAndSwitchesWeapon()
        NewGame(DIFF_NORMAL)
        Assert.Equal(3, OneFrame(Keys.Right, Keys.Z))
        Assert.Equal(324.0, oFighter.GetX())
        Assert.Equal(1, oShot.Count(Function(s) s IsNot Nothing AndAlso s.GetShotType() = MULTI_SHOT))

        NewGame(DIFF_NORMAL)
        OneFrame(Keys.X)
        OneFrame(Keys.Z)
        Assert.Equal(1, oShot.Count(Function(s) s IsNot Nothing AndAlso s.GetShotType() = LASER))
        Assert.Equal(1, oFighter.GetNowArm())
    End Sub

    <Fact>
    Public Sub FighterStaysInsideThePlayfield()
        NewGame(DIFF_NORMAL)
        oFighter.SetXY(162, 2)
        Press(Keys.Left, Keys.Up)
        oFighter.Move()
        Release(Keys.Left, Keys.Up)
        Assert.Equal({160.0, 0.0}, {oFighter.GetX(), oFighter.GetY()})
        oFighter.SetXY(446, 446)
        Press(Keys.Right, Keys.Down)
        oFighter.Move()
        Release(Keys.Right, Keys.Down)
        Assert.Equal({448.0, 448.0}, {oFighter.GetX(), oFighter.GetY()})
    End Sub

    <Fact>
    Public Sub ShotEnemyExplodesAndScoresWithTheMultiplier()
        NewGame(DIFF_NORMAL)
        vBai = 2
        oEnemy(0) = New Enemy(1, 3, 300, 100, 0, 0)
        oShot(0) = New Shot(MULTI_SHOT, 310, 120, 270)
        OneFrame()
        Assert.Null(oEnemy(0))
        Assert.Null(oShot(0))
        Assert.Equal(60, vScore)
        Assert.NotNull(oBomb(0))
    End Sub

    <Fact>
    Public Sub BossExplosionClearsTheStage()
        NewGame(DIFF_NORMAL)
        oFighter = Nothing
        oBigBomb = New BigBomb(320, 100)
        Assert.Equal(1, Body())
        Assert.Null(oBigBomb)
        Press(Keys.Escape)
        GameClear()
        Release(Keys.Escape)
    End Sub

    <Fact>
    Public Sub ContactWithAMidBossIsGameOver()
        NewGame(DIFF_NORMAL)
        oEnemy(0) = New Enemy(1, 6, 290, 420, 0, 0)
        Assert.Equal(2, Body())
        Assert.Null(oFighter)
        Press(Keys.Escape)
        GameOver()
        Release(Keys.Escape)

        ' Destroyed while the boss's big explosion still plays: still game over, not a clear.
        NewGame(DIFF_NORMAL)
        oBigBomb = New BigBomb(320, 100)
        oEnemy(0) = New Enemy(1, 6, 290, 420, 0, 0)
        Assert.Equal(2, Body())
    End Sub

    <Fact>
    Public Sub NewGameLeavesNothingOfTheLastRun()
        ' Back to the title while both explosions play, after four cleared stages.
        NewGame(DIFF_NORMAL)
        vZakoPopCntPts = 20
        oSelfBomb = New Bomb(320, 448)
        oBigBomb = New BigBomb(320, 100)
        Assert.Equal(3, OneFrame())
        NewGame(DIFF_NORMAL)
        Assert.Null(oSelfBomb)
        Assert.Null(oBigBomb)
        Assert.Equal(0, vZakoPopCntPts)
    End Sub

    <Fact>
    Public Sub EscapeOrClosingTheWindowQuits()
        NewGame(DIFF_NORMAL)
        Press(Keys.Escape)
        Assert.Equal(-1, Body())
        Release(Keys.Escape)
        OpenWindow(1).Close()
        Assert.Equal(-1, Title())
    End Sub

End Class
