' Player ship, driven once per frame through Move, which counts down the invincibility and
' fire-rate timers, reads the pad bitmask, fires, toggles the weapon and clamps the ship to the
' play field. The hit tests scan the global oEnemy, oBallet and oItem arrays and return the index
' of the first overlap or -1. They pass the outcome to Damage or PowerUp. Those two keep each
' weapon level in 1..3 and HP at most 5, and set the out flag when HP drops to 0 or below. The
' current level decides how many shots FireMulti or FireLaser puts into free oShot slots.
Imports DxLibDLL

Public Class MyFighter
    Inherits Iromono.Chara
    Private fHP As Integer
    ''' <summary>
    ''' Current weapon, MULTI_SHOT or LASER; it is also the fArmLv index that Damage lowers.
    ''' </summary>
    Private fNowArm As Integer
    ''' <summary>
    ''' Level per weapon, indexed by the weapon constant; slots 0 and 1 stay in 1..3, which LvTbl
    ''' {0,1,3,5} maps to 1, 3 or 5 shots.
    ''' </summary>
    Private fArmLv(2) As Integer
    ''' <summary>
    ''' Frames left before another shot may fire; Move counts it down.
    ''' </summary>
    Private vRapid As Integer
    ''' <summary>
    ''' Invincibility frames: Damage sets 120 and Move counts down; while positive, both damaging
    ''' hit tests return -1.
    ''' </summary>
    Private fMuteki As Integer
    ''' <summary>
    ''' Set to 1 once HP reaches 0 or below and never cleared here.
    ''' </summary>
    Private fOut As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        Dim I As Integer
        Dim Wid As Integer, Hig As Integer
        SetXY(pX, pY)
        ' The collision size comes from the fighter image, so GetW and GetH match the sprite.
        DX.GetGraphSize(Val.hFighter, Wid, Hig)
        SetSize(Wid, Hig)
        fHP = 3
        fNowArm = MULTI_SHOT
        For I = 0 To 1
            fArmLv(I) = 1
        Next
        vRapid = 0
        ' A new fighter restarts the shared vBai value at 1.
        Val.vBai = 1
    End Sub

    Public Sub Move()
        Dim MoveX As Double, MoveY As Double
        Dim wX As Double, wY As Double, wW As Double, wH As Double
        Dim RepTime As Integer
        Dim LR As Integer

        'RapidŐ›’č
        If fNowArm = MULTI_SHOT Then
            ' Multi-shot keeps the full SHOT_RAPID cooldown, while the laser divides it by 2.
            RepTime = 1
        Else
            RepTime = 2
        End If

        'muteki
        fMuteki -= 1
        If fMuteki <= 0 Then fMuteki = 0

        '‚˘‚Á‚‚ł‚ç‚˘‚Ćˇŕŕ
        vRapid -= 1
        If vRapid <= 0 Then vRapid = 0

        'key
        LR = EStick1(4097)

        '‹ts
        MoveX = 0
        MoveY = 0
        ' Each direction bit is tested in turn, so when opposite bits are both set the later test
        ' wins: down beats up, right beats left. A diagonal moves MY_SPEED (4 px) on both axes.
        If (LR And DX.PAD_INPUT_UP) <> 0 Then MoveY = -MY_SPEED
        If (LR And DX.PAD_INPUT_DOWN) <> 0 Then MoveY = MY_SPEED
        If (LR And DX.PAD_INPUT_LEFT) <> 0 Then MoveX = -MY_SPEED
        If (LR And DX.PAD_INPUT_RIGHT) <> 0 Then MoveX = MY_SPEED


        '–ˇŤ­’e
        If (LR And cShotButton) <> 0 Then
            ' Fires only once the cooldown has run out; multi-shot stores 15, Move subtracts 1 per
            ' call, so the next shot comes 15 calls later.
            If vRapid <= 0 Then
                ' SHOT_RAPID / RepTime is a Double; for the laser 15 / 2 = 7.5, which rounds to 8
                ' when stored in the Integer.
                vRapid = (SHOT_RAPID / RepTime)
                FireBase()
            End If
        End If

        'bť‚čŹ·‚˘
        If (LR And cChangeButton) <> 0 Then
            ' vPush makes the toggle edge-triggered: weapons swap once per press, and only a frame
            ' with the button released clears the flag, so holding it doesn't flip every frame.
            If vPush = 0 Then
                ' 1 - fNowArm flips between MULTI_SHOT (0) and LASER (1).
                fNowArm = (1 - fNowArm)
                vPush = 1
            End If
        Else
            vPush = 0
        End If

        '‹ts
        MoveBase(MoveX, MoveY)
        '‰ć–ĘŠO‚˘‚Ż‚Č‚˘‚Ć
        wX = GetX()
        wY = GetY()
        wW = GetW()
        wH = GetH()

        ' Clamping uses the position after MoveBase, so the whole sprite stays inside the field;
        ' with SCREEN_X 160 and SCREEN_W 320, X stays between 160 and 480 minus the width.
        If wX < SCREEN_X Then
            SetX(SCREEN_X)
        End If
        If (wX + wW) > (SCREEN_X + SCREEN_W) Then
            SetX((SCREEN_X + SCREEN_W) - wW)
        End If

        If wY < SCREEN_Y Then
            SetY(SCREEN_Y)
        End If
        If (wY + wH) > (SCREEN_Y + SCREEN_H) Then
            SetY((SCREEN_Y + SCREEN_H) - wH)
        End If
    End Sub


    'dmyfighter’–ş
    Public Sub DispAtari()
        ' Draws the same 6x6 box, centred on the sprite, that CheckHitToEnemy and CheckHitToBallet
        ' use, showing the area that actually takes hits.
        Dim WX As Double, WY As Double
        WX = GetX() + GetW() / 2 - 3
        WY = GetY() + GetH() / 2 - 3
        DX.DrawBox(WX, WY, WX + 6, WY + 6, DX.GetColor(0, 0, 255), 1)
    End Sub

    'check hit enemy to myfighter
    Public Function CheckHitToEnemy() As Integer
        ' Enemy and bullet hits use only a 6x6 box at the sprite centre, not the whole sprite.
        Dim WX As Double, WY As Double, WW As Double, WH As Double
        Dim WTX As Double, WTY As Double, WTW As Double, WTH As Double
        Dim Idx As Integer, Ret As Integer


        WX = GetX() + GetW() / 2 - 3
        WY = GetY() + GetH() / 2 - 3
        WW = 6
        WH = 6
        Ret = -1
        ' While invincible no test is made, so no enemy is reported as hit.
        If (fMuteki > 0) Then
            CheckHitToEnemy = -1
            Exit Function
        End If

        For Idx = 0 To ENEMIES_MAX - 1
            If (oEnemy(Idx) IsNot Nothing) Then
                WTX = oEnemy(Idx).GetX()
                WTY = oEnemy(Idx).GetY()
                WTW = oEnemy(Idx).GetW()
                WTH = oEnemy(Idx).GetH()
                ' Strict comparisons check whether either box's left edge lies inside the other
                ' box, so boxes that only touch at an edge don't collide; the Y test works the
                ' same way.
                If (((WX > WTX) And (WX < WTX + WTW)) Or
                    ((WTX > WX) And (WTX < WX + WW))) Then
                    If (((WY > WTY) And (WY < WTY + WTH)) Or
                        ((WTY > WY) And (WTY < WY + WH))) Then
                        ' An ENEMY_ZAKO costs 1 HP; any other type deals 100, above the maximum HP
                        ' of 5, so contact always sets fOut.
                        If (oEnemy(Idx).GetEnemyType() = ENEMY_ZAKO) Then
                            Damage(1)
                            vBai = 1
                        Else
                            Damage(100)
                            vBai = 1
                        End If
                        ' Only the first overlapping enemy in array order is reported per call.
                        Ret = Idx
                        Exit For
                    End If
                End If
            End If
        Next
        CheckHitToEnemy = Ret
    End Function

    '’e‚Ć‚Ě“–‚˝‚č”»–Ą
    Public Function CheckHitToBallet() As Integer
        Dim WX As Double, WY As Double, WW As Double, WH As Double
        Dim WTX As Double, WTY As Double, WTW As Double, WTH As Double
        Dim Idx As Integer, Ret As Integer

        WX = GetX() + GetW() / 2 - 3
        WY = GetY() + GetH() / 2 - 3
        WW = 6
        WH = 6
        Ret = -1
        If (fMuteki > 0) Then
            CheckHitToBallet = -1
            Exit Function
        End If

        For Idx = 0 To BALLETS_MAX - 1
            If (oBallet(Idx) IsNot Nothing) Then
                WTX = oBallet(Idx).GetX()
                WTY = oBallet(Idx).GetY()
                WTW = oBallet(Idx).GetW()
                WTH = oBallet(Idx).GetH()
                If (((WX > WTX) And (WX < WTX + WTW)) Or
                    ((WTX > WX) And (WTX < WX + WW))) Then
                    If (((WY > WTY) And (WY < WTY + WTH)) Or
                        ((WTY > WY) And (WTY < WY + WH))) Then
                        ' BALLET_G_NORMAL costs 1 HP and every other bullet type 2; from 3 HP, two
                        ' such hits give 3 - 2 = 1, then -1, which sets fOut.
                        If (oBallet(Idx).GetBalletType() = BALLET_G_NORMAL) Then
                            Damage(1)
                            vBai = 1
                        Else
                            Damage(2)
                            vBai = 1
                        End If
                        Ret = Idx
                        Exit For
                    End If
                End If
            End If
        Next
        CheckHitToBallet = Ret
    End Function

    'ł”»Ć—
    Public Function CheckHitToItem() As Integer
        Dim WX As Double, WY As Double, WW As Double, WH As Double
        Dim WTX As Double, WTY As Double, WTW As Double, WTH As Double
        Dim Idx As Integer, Ret As Integer

        ' Items are collected with the full sprite rectangle, and invincibility doesn't block
        ' pickup.
        WX = GetX()
        WY = GetY()
        WW = GetW()
        WH = GetH()
        Ret = -1

        For Idx = 0 To ITEMS_MAX - 1
            If (oItem(Idx) IsNot Nothing) Then
                WTX = oItem(Idx).GetX()
                WTY = oItem(Idx).GetY()
                WTW = oItem(Idx).GetW()
                WTH = oItem(Idx).GetH()
                If (((WX > WTX) And (WX < WTX + WTW)) Or
                    ((WTX > WX) And (WTX < WX + WW))) Then
                    If (((WY > WTY) And (WY < WTY + WTH)) Or
                        ((WTY > WY) And (WTY < WY + WH))) Then
                        ' PowerUp has already been applied for the index that is returned.
                        PowerUp()
                        Ret = Idx
                        Exit For
                    End If
                End If
            End If
        Next
        CheckHitToItem = Ret
    End Function


    ''' <summary>
    ''' Reports invincibility as 1 or 0, not the frames remaining.
    ''' </summary>
    Public Function GetMuteki() As Integer
        If (fMuteki > 0) Then
            GetMuteki = 1
        Else
            GetMuteki = 0
        End If
    End Function

    Public Function GetOut() As Integer
        GetOut = fOut
    End Function

    Public Function GetHP() As Integer
        GetHP = fHP
    End Function

    Public Function GetNowArm() As Integer
        GetNowArm = fNowArm
    End Function
    Public Function GetNowArmLev(ByVal pArm As Integer) As Integer
        ' pArm is used directly as an index, so only 0 to 2 are valid.
        GetNowArmLev = fArmLv(pArm)
    End Function

    Public Sub FireBase()
        ' fNowArm only ever holds 0 or 1, set by the constructor and by the toggle in Move, so one
        ' of the branches always runs.
        If (fNowArm = MULTI_SHOT) Then
            FireMulti()
        ElseIf (fNowArm = LASER) Then
            FireLaser()
        End If
    End Sub

    Public Sub FireMulti()
        Dim WX As Double, WY As Double, WDeg As Double
        ' Angles in firing order: level 1 uses the first, level 2 the first three, level 3 all
        ' five.
        Dim DegTbl() As Double = {270, 225, 315, 45, 135}
        Dim LvTbl() As Integer = {0, 1, 3, 5}
        Dim Idx As Integer, Idy As Integer


        EMPlay(hSShot, DX.DX_PLAYTYPE_BACK)
        ' Each shot takes the first empty oShot slot; when none is free, that shot is dropped
        ' silently.
        For Idx = 0 To LvTbl(fArmLv(0)) - 1
            WDeg = DegTbl(Idx)
            For Idy = 0 To SHOTS_MAX - 1
                If (oShot(Idy) Is Nothing) Then
                    ' Subtracting 2 roughly centres the 5-px-wide shot on the ship.
                    WX = GetX() + GetW() / 2 - 2
                    ' Entries 3 and 4 (45 and 135) start at the ship's bottom edge; the others
                    ' start 10 px above its top.
                    If (Idx >= 3) Then
                        WY = GetY() + GetH()
                    Else
                        WY = GetY() - 10
                    End If
                    oShot(Idy) = New Shot(MULTI_SHOT,
                                          WX, WY, WDeg)
                    Exit For
                End If
            Next
        Next
    End Sub

    Public Sub FireLaser()
        Dim WX As Double, WY As Double
        ' Horizontal offsets from centre: level 1 fires one beam at 0, level 2 adds beams 8 px to
        ' each side, level 3 adds two more 15 px out.
        Dim PosX() As Double = {0, -8, +8, -15, 15}
        Dim LvTbl() As Integer = {0, 1, 3, 5}
        Dim Idx As Integer, Idy As Integer

        EMPlay(hSPlayerLaser, DX.DX_PLAYTYPE_BACK)
        For Idx = 0 To LvTbl(fArmLv(1)) - 1
            WX = GetX() + GetW() / 2 + PosX(Idx) - 2
            WY = GetY() - 15
            For Idy = 0 To SHOTS_MAX - 1
                If (oShot(Idy) Is Nothing) Then
                    oShot(Idy) = New Shot(LASER,
                                          WX, WY, 270)
                    Exit For
                End If
            Next
        Next
    End Sub

    Public Sub PowerUp()
        Dim Idx As Integer
        EMPlay(hSPowerUp, DX.DX_PLAYTYPE_BACK)
        If (cEasyFlag <> DIFF_EASY) Then
            ' vBai grows only when nothing else can rise (HP 5, both levels 3): normal gives 1, 2,
            ' 3…, any other non-easy setting doubles 1, 2, 4, 8, 16, and both stop at 16.
            If ((fHP = 5) And (fArmLv(0) = 3) And (fArmLv(1) = 3)) Then
                If (cEasyFlag = DIFF_NORMAL) Then
                    vBai += 1
                Else
                    vBai *= 2
                End If
                If (vBai > 16) Then vBai = 16
            End If
        End If
        ' Every pickup also heals 1 HP up to 5 and raises both weapon levels up to 3; fArmLv slot
        ' 2 is untouched.
        fHP += 1
        If (fHP >= 5) Then fHP = 5
        For Idx = 0 To 1
            fArmLv(Idx) += 1
            If (fArmLv(Idx) > 3) Then fArmLv(Idx) = 3
        Next
    End Sub

    Public Sub Damage(ByVal pDamage As Integer)
        fHP = fHP - pDamage
        ' At 0 HP or below the fighter is marked out, with no invincibility or level loss.
        If (fHP <= 0) Then
            EMPlay(hSBomb, DX.DX_PLAYTYPE_BACK)
            fOut = 1
        Else
            EMPlay(hSDamage, DX.DX_PLAYTYPE_BACK)
            If (cEasyFlag <> DIFF_EASY) Then
                ' Outside easy, only the weapon in use loses a level, never going below 1.
                fArmLv(fNowArm) -= 1
                If (fArmLv(fNowArm) < 1) Then fArmLv(fNowArm) = 1
            End If
            fMuteki = 120
        End If
    End Sub

End Class
