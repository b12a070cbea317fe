' The rules that play rests on: enemy bullets, hits on the fighter, items and the multiplier.
Public Class RuleTests

    <Fact>
    Public Sub BulletsFlyAimedAngledOrAsLasers()
        NewGame(DIFF_NORMAL)
        ' The fighter's centre is 336, 464: straight below an 8 by 8 bullet at 332, 100.
        Dim vAim As New Ballet(BALLET_AIM, 332, 100, -1)
        Dim vAngle As New Ballet(BALLET_ANGLE, 300, 100, 0)
        Dim vLaser As New Ballet(BALLET_LASER, 300, 100, -1)
        vAim.Move()
        vAngle.Move()
        vLaser.Move()
        Assert.Equal({332.0, 104.0}, {Math.Round(vAim.GetX(), 6), vAim.GetY()})
        Assert.Equal({304.0, 100.0}, {vAngle.GetX(), Math.Round(vAngle.GetY(), 6)})
        Assert.Equal({300.0, 108.0}, {Math.Round(vLaser.GetX(), 6), vLaser.GetY()})
        Assert.Equal({5.0, 20.0, BALLET_G_LASER}, {vLaser.GetW(), vLaser.GetH(), vLaser.GetBalletType()})
    End Sub

    <Fact>
    Public Sub ReflectBallTurnsBackOffTheSidesOthersLeave()
        NewGame(DIFF_NORMAL)
        Dim vReflect As New Ballet(BALLET_REFLECT, 162, 200, 155)
        Dim vAngle As New Ballet(BALLET_ANGLE, 162, 200, 155)
        vReflect.Move()
        vAngle.Move()
        Assert.Equal(0, vReflect.GetOut())
        Assert.Equal(1, vAngle.GetOut())
        vReflect.Move()
        Assert.True(vReflect.GetX() > 160)
        Assert.Equal(BALLET_G_REFLECT, vReflect.GetBalletType())

        Dim vBottom As New Ballet(BALLET_REFLECT, 300, 415, 90)
        vBottom.Move()
        Assert.Equal(1, vBottom.GetOut())
    End Sub

    <Fact>
    Public Sub BulletOnTheCoreCostsHpBlinksAndLowersTheWeapon()
        NewGame(DIFF_NORMAL)
        oFighter.PowerUp()
        oBallet(0) = New Ballet(BALLET_LASER, 334, 455, -1)
        Assert.Equal(0, oFighter.CheckHitToBallet())
        Assert.Equal({2, 1, 1}, {oFighter.GetHP(), oFighter.GetNowArmLev(0), oFighter.GetMuteki()})
        ' Invincible while it blinks.
        Assert.Equal(-1, oFighter.CheckHitToBallet())

        ' On easy a normal bullet costs 1 and the weapon keeps its level.
        NewGame(DIFF_EASY)
        oFighter.PowerUp()
        oBallet(0) = New Ballet(BALLET_AIM, 334, 459, -1)
        Assert.Equal(0, oFighter.CheckHitToBallet())
        Assert.Equal({3, 2}, {oFighter.GetHP(), oFighter.GetNowArmLev(0)})
    End Sub

    <Fact>
    Public Sub ItemFallsAndRaisesHpBothWeaponsAndAtFullPowerTheMultiplier()
        NewGame(DIFF_NORMAL)
        Dim vItem As New Item(300, 0)
        vItem.Move()
        Assert.Equal({300.0, 1.0, 32.0}, {vItem.GetX(), vItem.GetY(), vItem.GetW()})
        vItem.SetY(480)
        vItem.Move()
        Assert.Equal(1, vItem.GetOut())

        oItem(0) = New Item(322, 450)
        Assert.Equal(0, oFighter.CheckHitToItem())
        Assert.Equal({4, 2, 2}, {oFighter.GetHP(), oFighter.GetNowArmLev(0), oFighter.GetNowArmLev(1)})
        oFighter.PowerUp()
        Assert.Equal(1, vBai)
        oFighter.PowerUp()
        Assert.Equal({5, 3, 2}, {oFighter.GetHP(), oFighter.GetNowArmLev(1), vBai})

        NewGame(DIFF_HARD)
        For i As Integer = 1 To 4
            oFighter.PowerUp()
        Next
        Assert.Equal(4, vBai)
    End Sub

    <Fact>
    Public Sub SmallEnemyPastTheTopEdgeIsOut()
        NewGame(DIFF_NORMAL)
        ' A type 2 enemy turns and heads for the top edge.
        Dim vEnemy As New Enemy(1, 2, 300, 100, 0, 0)
        vEnemy.Turn()
        vEnemy.SetMovePower(300, 0)
        For i As Integer = 1 To 40
            vEnemy.Move()
        Next
        Assert.Equal(1, vEnemy.GetOut())
    End Sub

    <Fact>
    Public Sub EnemiesFireTheirPatterns()
        NewGame(DIFF_NORMAL)
        Dim vMidBoss As New Enemy(1, 5, 200, 100, 1, 0)
        vMidBoss.EnemyAttack()
        Dim vShots = oBallet.Where(Function(b) b IsNot Nothing).ToList()
        Assert.Equal(3, vShots.Count)
        vShots.ForEach(Sub(b) b.Move())
        Assert.True(vShots(0).GetX() > vShots(1).GetX() And vShots(1).GetX() > vShots(2).GetX())

        ObjectClear()
        vStage = 1
        Dim vBoss As New Enemy(1, 7, 230, 0, 1, 0)
        vBoss.Turn_Boss()
        For i As Integer = 0 To 3
            vBoss.EnemyAttack()
        Next
        Assert.Equal(2, oBallet.Count(Function(b) b IsNot Nothing AndAlso b.GetBalletType() = BALLET_G_LASER))
    End Sub

End Class
