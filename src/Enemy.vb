' Defines one enemy of a vertical shooter whose playfield runs from x 160 to 480 and y 0 to 480.
' The move type passed to the constructor picks its class (small fry, mid-boss or main boss), its
' hit points, its score and its first velocity. Each frame the caller runs Move, which advances
' the enemy, counts down its fire timer, triggers turns and flags it as out of the field, and then
' CheckHit, which matches it against the shared player shot array. Every attack writes new bullets
' into free slots of the shared oBallet pool, and any bullet that finds no free slot is skipped.
Imports DxLibDLL.DX

Public Class Enemy

    Inherits Chara

    ' --------------------------------------------------------------------------------
    '               フィールド定数宣言
    ' --------------------------------------------------------------------------------
    Private fEnemyType As Integer
    ''' <summary>
    ''' Sprite row index; together with fMoveType it selects the image in hEnemy, and that image's
    ''' size becomes the hit box.
    ''' </summary>
    Private fCharaType As Integer
    ''' <summary>
    ''' 1 to 4 are small fry, 5 and 6 are mid-bosses and 7 is the main boss; most branches in this
    ''' class test this value.
    ''' </summary>
    Private fMoveType As Integer

    ''' <summary>
    ''' Hit points; CheckHit removes exactly one per call that finds an overlapping shot, and the
    ''' value may go below zero.
    ''' </summary>
    Private fHP As Integer
    Private fScore As Integer

    Private fCanShot As Integer
    Private fHaveItem As Integer
    ''' <summary>
    ''' Per-frame velocity passed to MoveBase; SetMovePower, SetMovePowerBoss, SetMovePowerBossSub
    ''' and the turn logic all overwrite it.
    ''' </summary>
    Private fVX As Double
    Private fVY As Double
    ''' <summary>
    ''' Last target point given to SetMovePower, kept only so the same numbers can be passed on.
    ''' </summary>
    Private fTX As Double
    Private fTY As Double
    ''' <summary>
    ''' 0 while the enemy is still entering, 1 once it has reached its working area; Move and Turn
    ''' branch on it for mid-boss type 5 and the main boss.
    ''' </summary>
    Private fBossMode As Integer
    ''' <summary>
    ''' Frames until a small fry's next turn, reloaded with 50 to 90 frames.
    ''' </summary>
    Private vTime As Integer
    ''' <summary>
    ''' Frames until the next attack; SetRapid reloads it after each shot.
    ''' </summary>
    Private vFireCnt As Integer

    ''' <summary>
    ''' Set to 1 once the enemy leaves the field and never reset, so the caller reads it through
    ''' GetOut.
    ''' </summary>
    Private fOut As Integer
    Private fBreak As Integer

    ''' <summary>
    ''' Makes Turn one-shot: once set, later Turn calls return at once, which stops types 1, 2, 3, 5
    ''' and 6 from picking new targets.
    ''' </summary>
    Private vTurnFlag As Integer

    ''' <summary>
    ''' Step counter for the main boss attack cycles; each stage method advances and wraps it on its
    ''' own range.
    ''' </summary>
    Private vAttackTurn As Integer

    ''' <summary>
    ''' Height at which mid-boss type 5 stops, picked once at 150 plus a random amount.
    ''' </summary>
    Private vMidBossTY As Integer

    Private vS4BossMoveCnt As Integer

    ' --------------------------------------------------------------------------------
    '               sub    new
    ' --------------------------------------------------------------------------------
    Public Sub New(ByVal pCharaType As Integer, ByVal pMoveType As Integer,
                    ByVal pX As Double, ByVal pY As Double, ByVal pCanShot As Integer,
                    ByVal pHaveItem As Integer)

        ' The constructor takes the sprite row, the move type, the spawn position, a shot flag and
        ' an item flag; the move type alone decides the class, HP, score and starting motion.
        fCharaType = pCharaType
        fMoveType = pMoveType

        fBossMode = 0

        Dim W As Double
        Dim H As Double
        Dim vHPMode As Integer

        ' Easy mode halves mid-boss and main boss HP by dividing by 2 instead of 1. Small fry HP
        ' is never divided.
        If cEasyFlag = DIFF_EASY Then
            vHPMode = 2
        Else
            vHPMode = 1
        End If

        Select Case fMoveType

            Case 1 To 4
                fEnemyType = ENEMY_ZAKO
                ' Small fry HP is the loop's difficulty factor, and the score is 10 per move type,
                ' so type 4 gives 40.
                fHP = 1 * aDiffData(vLoop).HP
                fScore = fMoveType * 10


            Case 5, 6
                fEnemyType = ENEMY_MIDBOSS
                vMidBossTY = 150 + GetRand(150)
                ' Example: with a difficulty HP factor of 1 on easy, 30 * 1 / 2 gives 15 hit
                ' points. The Double result is rounded when it is stored in the Integer field.
                fHP = 30 * aDiffData(vLoop).HP / vHPMode
                fScore = 200

            Case 7
                fEnemyType = ENEMY_MAINBOSS
                ' Example: a factor of 2 on normal gives 600 * 2 / 1 = 1200 hit points; on easy it
                ' gives 600.
                fHP = 600 * aDiffData(vLoop).HP / vHPMode
                fScore = 1000

        End Select

        SetXY(pX, pY)

        ' The hit box is the size of the sprite image, so CheckHit and the wall tests in Move
        ' follow the artwork's dimensions.
        GetGraphSize(hEnemy(fCharaType, fMoveType), W, H)
        SetSize(W, H)

        fCanShot = pCanShot
        fHaveItem = pHaveItem

        ' Small fry head for a random x inside the field at mid-height, type 6 drops straight
        ' toward y 240 and type 5 falls at 3 pixels per frame until Move turns it.
        Select Case fMoveType
            Case 1 To 4
                fTX = 160 + GetRand(318)
                fTY = 240
                SetMovePower(fTX, fTY)

            Case 6
                fTX = pX
                fTY = 240
                SetMovePower(fTX, fTY)

            Case 5
                fVX = 0
                fVY = 3

        End Select

        ' The main boss starts in boss mode 0, so this only sets a straight fall of (0, 3) until
        ' it enters the screen.
        If fMoveType = 7 Then
            SetMovePowerBoss()
        End If

        vTime = 50 + GetRand(40)

        ' Loads the first fire delay, so no enemy shoots on its first frames.
        SetRapid()

        ' Start of the main boss attack cycle; Turn_Boss later resets it to 0 when the boss
        ' settles.
        vAttackTurn = 1

        vS4BossMoveCnt = 1

    End Sub

    ' --------------------------------------------------------------------------------
    '               描画
    ' --------------------------------------------------------------------------------
    Public Sub Draw()

        ' Draws the sprite chosen by sprite row and move type at the current position.
        EDraw(GetX(), GetY(), hEnemy(fCharaType, fMoveType), 1)

    End Sub

    ' --------------------------------------------------------------------------------
    '               移動
    ' --------------------------------------------------------------------------------
    Public Sub Move()

        Dim tX As Double
        Dim tY As Double
        Dim tW As Double
        Dim tH As Double

        ' Position is advanced before any test, so every check below sees where the enemy is this
        ' frame.
        MoveBase(fVX, fVY)

        vFireCnt = vFireCnt - 1

        If vFireCnt <= 0 Then

            ' Type 3 never fires on the timer, but its timer is still reloaded; it only attacks
            ' when killed and the difficulty data's Reverse is 1.
            If fMoveType <> 3 Then
                EnemyAttack()
            End If

            SetRapid()

        End If

        vTime = vTime - 1

        tX = GetX()
        tY = GetY()
        tW = GetW()
        tH = GetH()

        ' A small fry turns when its timer runs out; for types 1, 2 and 3 this happens once,
        ' because Turn sets vTurnFlag.
        If vTime <= 0 And fEnemyType = ENEMY_ZAKO Then

            Turn()

        End If

        ' As soon as mid-boss type 5 comes below y 0 in mode 0, Turn aims it at mid-field and
        ' switches it to mode 1. The switch keeps this branch from firing again.
        If tY > 0 And fMoveType = 5 And fBossMode = 0 Then

            Turn()

        End If

        ' In mode 1 the mid-boss stops once it reaches its chosen height; Turn then zeroes its
        ' velocity.
        If tY >= vMidBossTY And fMoveType = 5 And fBossMode = 1 Then

            Turn()

        End If

        ' Small fry and mid-bosses are removed rather than clamped: leaving the side walls or
        ' crossing the bottom edge sets fOut. Only small fry are removed above y 0, which lets
        ' mid-bosses enter from above.
        If fEnemyType = ENEMY_ZAKO Or fEnemyType = ENEMY_MIDBOSS Then

            If tX < 160 Or tX + tW > 480 Then
                fOut = 1
            End If

            If tY < 0 And fEnemyType = ENEMY_ZAKO Then
                fOut = 1
            End If

            If tY + tH > 480 And fMoveType <> 6 Then
                fOut = 1
            End If

            ' Type 6 is exempt from the bottom-edge test above and is only removed once its top
            ' edge reaches 480, so it leaves the screen completely first.
            If fMoveType = 6 And tY >= 480 Then
                fOut = 1
                Exit Sub
            End If

        Else

            ' While entering, the main boss falls until its top reaches y 0, then Turn_Boss
            ' settles it and starts its side-to-side motion.
            If fBossMode = 0 Then

                If tY >= 0 Then
                    Turn_Boss()
                End If

            Else

                ' After settling, the boss is pushed back inside each wall it crosses and
                ' Turn_Boss reverses fVX. On stage 4 the bottom edge is not clamped and no turn
                ' happens there.
                If tX < 160 Then
                    SetX(160)
                    Turn_Boss()
                End If

                If tX + tW > 480 Then
                    SetX(480 - tW)
                    Turn_Boss()
                End If

                If tY < 0 Then
                    SetY(0)
                    Turn_Boss()
                End If

                If tY + tH > 480 Then
                    If vStage = 4 Then
                    Else
                        SetY(480 - tH)
                        Turn_Boss()
                    End If
                End If

            End If

        End If

    End Sub

    Public Function GetScore() As Integer
        Return fScore
    End Function

    ' --------------------------------------------------------------------------------
    '               ShotとのHit判定
    ' --------------------------------------------------------------------------------
    Public Function CheckHit() As Integer

        Dim i As Integer
        Dim tX As Double
        Dim tY As Double
        Dim tW As Double
        Dim tH As Double

        Dim sX As Double
        Dim sY As Double
        Dim sW As Double
        Dim sH As Double

        Dim aRet As Integer

        tX = GetX()
        tY = GetY()
        tW = GetW()
        tH = GetH()

        aRet = -1
        i = 0

        Do

            If oShot(i) IsNot Nothing Then

                sX = oShot(i).GetX()
                sY = oShot(i).GetY()
                sW = oShot(i).GetW()
                sH = oShot(i).GetH()

                ' Two intervals overlap when either one's start lies strictly inside the other.
                ' Example: enemy x 195 and width 32 with a shot at x 200 and width 8 gives 200 >
                ' 195 and 200 < 227, a hit. With strict tests, boxes whose left or top edges are
                ' exactly equal fail both halves.
                If (tX > sX And tX < sX + sW) Or (sX > tX And sX < tX + tW) Then

                    If (tY > sY And tY < sY + sH) Or (sY > tY And sY < tY + tH) Then

                        aRet = i
                        ' Only one shot is taken per call, so at most one point of damage per
                        ' frame.
                        fHP = fHP - 1

                        If fHP <= 0 Then

                            ' When the difficulty data's Reverse is 1, a killed enemy fires one
                            ' last attack, through the same path as its timed shots.
                            If aDiffData(vLoop).Reverse = 1 Then
                                EnemyAttack()
                            End If

                            ' Marks the enemy as destroyed for the caller; the HP check uses <= 0
                            ' so overshooting still counts.
                            fBreak = 1
                        End If

                        Exit Do

                    End If

                End If

            End If

            i = i + 1

        Loop Until i > SHOTS_MAX - 1

        CheckHit = aRet

    End Function

    Public Function GetEnemyType() As Integer
        Return fEnemyType
    End Function

    Public Function GetHaveItem() As Integer
        Return fHaveItem
    End Function

    Public Function GetOut() As Integer
        Return fOut
    End Function

    Public Function GetBreak() As Integer
        Return fBreak
    End Function

    ' --------------------------------------------------------------------------------
    '               転回
    ' --------------------------------------------------------------------------------
    Public Sub Turn()

        ' Each turn except type 4's, and mid-boss type 5's first one, sets this flag, so those
        ' later turns are ignored.
        If vTurnFlag = 1 Then
            Exit Sub
        End If

        ' Type 2 fires one extra attack at the moment it turns.
        If fMoveType = 2 Then
            EnemyAttack()
        End If

        Select Case fMoveType
            Case 1
                vTurnFlag = 1
                ' Type 1 picks a random x and dives to the bottom edge, and type 2 below picks one
                ' and climbs back to the top.
                fTX = 160 + GetRand(319)
                fTY = 480
                SetMovePower(fTX, fTY)
            Case 2
                vTurnFlag = 1
                fTX = 160 + GetRand(319)
                fTY = 0
                SetMovePower(fTX, fTY)
            Case 3
                vTurnFlag = 1
                ' Type 3 charges at the player's current position, or at a random point on the
                ' bottom edge if no player exists.
                If oFighter Is Nothing = True Then
                    fTX = 160 + GetRand(319)
                    fTY = 480
                Else
                    fTX = oFighter.GetX()
                    fTY = oFighter.GetY()
                End If
                SetMovePower(fTX, fTY)
            Case 4
                ' Type 4 never locks its turning: it picks a new random point anywhere in the
                ' field and restarts its timer, so it keeps wandering.
                fTX = 160 + GetRand(319)
                fTY = 0 + GetRand(479)
                vTime = 50 + GetRand(40)
                SetMovePower(fTX, fTY)
            Case 6
                vTurnFlag = 1
            Case 5
                Select Case fBossMode
                    Case 0
                        fTX = 160 + GetRand(319)
                        ' Keeps the target x at most 480 - 1 - 128 = 351, leaving 128 pixels
                        ' before the right wall.
                        If fTX + 128 >= 480 Then
                            fTX = 480 - 1 - (128)
                        End If
                        fTY = 240
                        SetMovePower(fTX, fTY)
                        fBossMode = 1

                    Case 1
                        fVX = 0
                        fVY = 0
                        vTurnFlag = 1
                End Select

        End Select

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '　Turn_Boss
    '
    '処理内容：ボスの転回処理
    '入力：なし
    '戻地：なし
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Turn_Boss()

        If fBossMode = 0 Then
            fBossMode = 1
            vAttackTurn = 0
            SetMovePowerBoss()

        Else
            Select Case vStage
                Case 1, 3, 4, 5
                    fVX = -fVX
                Case Else

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Aims at a point with speed 3: the offset is divided by its length and scaled. Example: an
    ''' offset of (30, 40) has length 50, giving a velocity of (1.8, 2.4). Types 5 and 6 move at
    ''' half that, (0.9, 1.2).
    ''' </summary>
    Public Sub SetMovePower(ByVal pTX As Double, ByVal pTY As Double)

        Dim tX As Double
        Dim tY As Double
        Dim dX As Double
        Dim dY As Double
        Dim dV As Double

        tX = GetX()
        tY = GetY()
        dX = pTX - tX
        dY = pTY - tY
        dV = Math.Sqrt(dX * dX + dY * dY)
        fVX = dX / dV * 3
        fVY = dY / dV * 3

        If fMoveType = 6 Or fMoveType = 5 Then
            fVX = fVX / 2
            fVY = fVY / 2
        End If

    End Sub

    Public Sub SetMovePowerBoss()

        Dim tX As Double
        Dim tY As Double

        ' Random point inside the field, as wide as the field minus the enemy's size.
        tX = 160 + GetRand(320 - GetW())
        tY = 0 + GetRand(480 - GetH())

        If fBossMode = 0 Then

            fVX = 0
            fVY = 3

        Else

            ' Stages 1, 3, 4 and 5 patrol sideways, and stage 2 stays still while settled.
            Select Case vStage
                Case 1, 3, 4, 5
                    SetMovePowerBossSub()
                Case 2
                    fVX = 0
                    fVY = 0
                Case Else

            End Select

        End If

    End Sub

    Public Sub SetMovePowerBossSub()

        ' Random horizontal direction at speed 3, with no vertical motion.
        If GetRand(1) = 0 Then
            fVX = -3
        Else
            fVX = 3
        End If

        fVY = 0

    End Sub

    ''' <summary>
    ''' Reloads the fire delay: 30 frames for the stage 2 boss, 60 plus a random amount for the
    ''' stage 4 boss, and 50 plus a random amount for everything else.
    ''' </summary>
    Public Sub SetRapid()

        Dim tRand As Integer

        tRand = GetRand(30)

        If fEnemyType = ENEMY_MAINBOSS Then

            If vStage = 2 Then
                vFireCnt = 30
            ElseIf vStage = 4 Then
                vFireCnt = 60 + tRand
            Else
                vFireCnt = 50 + tRand
            End If

        Else

            vFireCnt = 50 + tRand

        End If

    End Sub

    ' --------------------------------------------------------------------------------
    '               敵攻撃
    ' --------------------------------------------------------------------------------
    Public Sub EnemyAttack()
        ' Nothing is fired while no player exists. Easy mode replaces every mid-boss pattern with
        ' the single aimed shot.
        If oFighter IsNot Nothing = True Then
            Select Case fEnemyType
                Case ENEMY_ZAKO    '雑魚
                    Attack_Zako()
                Case ENEMY_MIDBOSS    '中ボス
                    If cEasyFlag = DIFF_EASY Then
                        Attack_Zako()
                    Else
                        Attack_MIDBOSS()
                    End If
                Case ENEMY_MAINBOSS    'ボス
                    Attack_MAINBOSS()
                Case Else

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fires one aimed bullet from the center of the enemy into the first empty oBallet slot; if
    ''' the pool is full, nothing fires.
    ''' </summary>
    Public Sub Attack_Zako()

        Dim i As Integer

        i = 0

        Do

            If oBallet(i) Is Nothing = True Then
                oBallet(i) = New Iromono.Ballet(BALLET_AIM,
                                                GetX() + GetW() / 2,
                                                GetY() + GetH() / 2,
                                                -1)
                Exit Sub
            End If
            i = i + 1

        Loop Until i > BALLETS_MAX - 1

    End Sub

    Public Sub Attack_MIDBOSS()

        ' Type 6 fires the aimed shot and type 5 fires the three-way spread.
        If fMoveType = 6 Then
            Attack_Zako()
        ElseIf fMoveType = 5 Then
            Shot_3WAY()
        End If
    End Sub


    Public Sub Attack_MAINBOSS()

        ' Stage numbers outside 1 to 5 fire nothing.
        Select Case vStage

            Case 1
                Attack_MAINBOSS_Stage1()

            Case 2
                Attack_MAINBOSS_Stage2()

            Case 3
                Attack_MAINBOSS_Stage3()

            Case 4
                Attack_MAINBOSS_Stage4()

            Case 5
                Attack_MAINBOSS_Stage5()

        End Select


    End Sub


    Public Sub Attack_MAINBOSS_Stage1()

        ' The cycle runs 1, 2, 3: two spreads and then a double laser, which easy mode replaces
        ' with a third spread.
        Select Case vAttackTurn
            Case 1, 2
                Shot_3WAY()

            Case 3
                If cEasyFlag = DIFF_EASY Then
                    Shot_3WAY()
                Else
                    DoubleLaser()
                End If

        End Select

        vAttackTurn = vAttackTurn + 1

        If vAttackTurn > 3 Then
            vAttackTurn = 1
        End If

    End Sub


    Public Sub Attack_MAINBOSS_Stage2()

        Dim aX(3) As Double
        Dim aY(3) As Double
        Dim i As Integer
        Dim j As Integer
        Dim vMax As Integer

        ' Corner points of the hit box: top-left, top-right, bottom-left and bottom-right.
        aX(0) = GetX()
        aY(0) = GetY()
        aX(1) = GetX() + GetW()
        aY(1) = GetY()
        aX(2) = GetX()
        aY(2) = GetY() + GetH()
        aX(3) = GetX() + GetW()
        aY(3) = GetY() + GetH()

        ' Easy mode loops over indexes 0 and 1 only, so only the two top corners fire.
        If cEasyFlag = DIFF_EASY Then
            vMax = 1
        Else
            vMax = 3
        End If


        ' Each corner gets its own search of the pool from slot 0, which leaves the earlier
        ' bullets of this volley in place.
        For i = 0 To vMax

            j = 0

            Do
                If oBallet(j) Is Nothing = True Then

                    oBallet(j) = New Iromono.Ballet(BALLET_AIM, aX(i), aY(i), -1)

                    Exit Do
                End If
                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

    End Sub


    Public Sub Attack_MAINBOSS_Stage3()

        ' A five-step cycle: two spreads, one reflecting shot, and then two reflecting shots,
        ' which easy mode turns into spreads.
        Select Case vAttackTurn
            Case 1, 2
                Shot_3WAY()

            Case 3
                SingleReflectShot()

            Case 4, 5

                If cEasyFlag = DIFF_EASY Then
                    Shot_3WAY()
                Else
                    SingleReflectShot()
                End If

        End Select

        vAttackTurn = vAttackTurn + 1

        If vAttackTurn > 5 Then
            vAttackTurn = 1
        End If

    End Sub


    Public Sub Attack_MAINBOSS_Stage4()

        ' The cycle starts at 0 and runs 0 to 4: reflecting shots, then lasers, then the bullet
        ' rain on step 4. Easy mode uses the single or double form of the first two.
        Select Case vAttackTurn
            Case 0, 1
                If cEasyFlag = DIFF_EASY Then
                    SingleReflectShot()
                Else
                    DoubleReflectShot()
                End If

            Case 2, 3

                If cEasyFlag = DIFF_EASY Then
                    DoubleLaser()
                Else
                    TripleLaser()
                End If

            Case 4
                BalletsRain()
        End Select

        vAttackTurn = vAttackTurn + 1

        If vAttackTurn > 4 Then
            vAttackTurn = 0
        End If

    End Sub


    Public Sub Attack_MAINBOSS_Stage5()

        ' A seven-step cycle. Step 5 fires nothing and stops horizontal motion so the ten lasers
        ' on step 6 come down from a fixed spot. After the wrap, a new random direction restarts
        ' the patrol.
        Select Case vAttackTurn
            Case 0, 1
                Shot_5WAY()

            Case 2
                DoubleReflectShot()

            Case 3
                If cEasyFlag = DIFF_EASY Then
                    SingleReflectShot()
                Else
                    DoubleReflectShot()
                End If

            Case 4
                If cEasyFlag = DIFF_EASY Then
                    Shot_5WAY()
                Else
                    TripleLaser()
                End If

            Case 5
                ' With fVX at 0, the wall bounce in Move reverses zero, so the boss stays still
                ' until the cycle wraps.
                fVX = 0

            Case 6
                TenLaser()
        End Select

        vAttackTurn = vAttackTurn + 1

        If vAttackTurn > 6 Then
            SetMovePowerBossSub()
            vAttackTurn = 0
        End If

    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeA-3WAYぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub Shot_3WAY()

        Dim aDeg(2) As Double
        Dim i As Integer
        Dim j As Integer

        ' Three bullets 45 degrees apart, symmetric about 90, all from the enemy's center.
        aDeg(0) = 45
        aDeg(1) = 90
        aDeg(2) = 135

        For i = 0 To 2
            j = 0

            Do

                If oBallet(j) Is Nothing = True Then

                    oBallet(j) = New Iromono.Ballet(
                    BALLET_ANGLE,
                    GetX() + GetW() / 2,
                    GetY() + GetH() / 2,
                    aDeg(i))

                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

    End Sub

    ' --------------------------------------------------------------------------------
    '               TypeA-5WAYぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub Shot_5WAY()

        Dim aDeg(4) As Double
        Dim i As Integer
        Dim j As Integer

        ' Five bullets 25 degrees apart, from 40 to 140, symmetric about 90.
        aDeg(0) = 40
        aDeg(1) = 65
        aDeg(2) = 90
        aDeg(3) = 115
        aDeg(4) = 140

        For i = 0 To 4
            j = 0

            Do

                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                        BALLET_ANGLE,
                        GetX() + GetW() / 2,
                        GetY() + GetH() / 2,
                        aDeg(i))
                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeB-反射弾ぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub SingleReflectShot()

        Dim i As Integer
        Dim j As Integer
        Dim aDeg(1) As Double

        ' The two launch angles are mirror images about 90.
        aDeg(0) = 155
        aDeg(1) = 25

        ' The sound plays even when the pool has no free slot.
        Call EMPlay(hSReflect, DX_PLAYTYPE_BACK)

        j = 0

        Do
            ' A new angle is drawn on every pass, but only the one drawn at the free slot is used.
            i = GetRand(1)

            If oBallet(j) Is Nothing = True Then
                oBallet(j) = New Iromono.Ballet(
                        BALLET_REFLECT,
                        GetX() + GetW() / 2 - 32,
                        GetY() + GetH(),
                        aDeg(i))

                Exit Do
            End If


            j = j + 1

        Loop Until j > BALLETS_MAX - 1

    End Sub

    ' --------------------------------------------------------------------------------
    '               TypeB-反射弾ぷろこぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub DoubleReflectShot()

        Dim i As Integer
        Dim j As Integer
        Dim aDeg(1) As Double

        aDeg(0) = 155
        aDeg(1) = 25

        ' Fires both mirrored angles, one bullet each, and plays the sound once per bullet.
        For i = 0 To 1

            Call EMPlay(hSReflect, DX_PLAYTYPE_BACK)
            j = 0

            Do
                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                        BALLET_REFLECT,
                        GetX() + GetW() / 2 - 32,
                        GetY() + GetH(),
                        aDeg(i))
                    Exit Do
                End If


                j = j + 1

            Loop Until j > BALLETS_MAX - 1
        Next

    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeC-2連ビームぷろこぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub DoubleLaser()

        Dim i As Integer
        Dim j As Integer
        Dim aX(1) As Double

        aX(0) = GetX()
        ' Lasers start at the left edge and 5 pixels in from the right edge, both from the enemy's
        ' bottom.
        aX(1) = GetX() + GetW() - 5

        Call EMPlay(hSEnemyLaser, DX_PLAYTYPE_BACK)

        For i = 0 To 1
            j = 0
            Do

                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                            BALLET_LASER,
                            aX(i),
                            GetY() + GetH(),
                            -1)
                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeC-3連ビームぷろこぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub TripleLaser()

        Dim i As Integer
        Dim j As Integer
        Dim aX(2) As Double

        aX(0) = GetX()
        ' The same two lasers as DoubleLaser plus one at the center.
        aX(1) = GetX() + GetW() / 2
        aX(2) = GetX() + GetW() - 5

        Call EMPlay(hSEnemyLaser, DX_PLAYTYPE_BACK)


        For i = 0 To 2
            j = 0
            Do

                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                            BALLET_LASER,
                            aX(i),
                            GetY() + GetH(),
                            -1)
                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next
    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeC-10連ビームぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub TenLaser()

        Dim i As Integer
        Dim j As Integer
        Dim aX(9) As Double

        For i = 0 To 9
            ' Ten lasers 18 pixels apart from the left edge. Example: with x 200 they sit at 200,
            ' 218 and so on up to 362.
            aX(i) = GetX() + i * 18
        Next

        Call EMPlay(hSEnemyLaser, DX_PLAYTYPE_BACK)

        For i = 0 To 9
            j = 0
            Do

                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                            BALLET_LASER,
                            aX(i),
                            GetY() + GetH(),
                            -1)
                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next
    End Sub


    ' --------------------------------------------------------------------------------
    '               TypeD-バラエティの雨ぷろこ
    ' --------------------------------------------------------------------------------
    Public Sub BalletsRain()

        ' Fires one aimed bullet, a five-way spread and twenty angled bullets in two groups, up to
        ' 26 bullets in one volley.
        Dim i As Integer
        Dim j As Integer
        Dim aDeg As Integer
        Dim aX As Integer
        Dim aMin As Integer
        Dim aMax As Integer

        j = 0

        Do
            If oBallet(j) Is Nothing = True Then
                oBallet(j) = New Iromono.Ballet(
                    BALLET_AIM,
                    GetX() + GetW() / 2,
                    GetY() + GetH(),
                    -1)
                Exit Do
            End If

            j = j + 1

        Loop Until j > BALLETS_MAX - 1

        Shot_5WAY()

        For i = 1 To 10
            ' The first ten bullets use angles from 45 up, and each starts at a random x across
            ' the enemy's width.
            aDeg = 45 + GetRand(45)
            aX = GetX() + GetRand(GetW())

            j = 0

            Do
                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                    BALLET_ANGLE,
                        aX,
                        GetY() + GetH(),
                        aDeg)

                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

        For i = 1 To 10
            ' The second ten use angles from 90 up, mirroring the first group about 90.
            aDeg = 90 + GetRand(45)
            aX = GetX() + GetRand(GetW())

            j = 0

            Do
                If oBallet(j) Is Nothing = True Then
                    oBallet(j) = New Iromono.Ballet(
                    BALLET_ANGLE,
                        aX,
                        GetY() + GetH(),
                        aDeg)

                    Exit Do
                End If

                j = j + 1

            Loop Until j > BALLETS_MAX - 1

        Next

    End Sub

End Class
