' Runs the whole game. Main calls Init once, then loops over Title, one Body per stage, and the
' GameClear or GameOver screens, until a result of -1 ends the program through Quit. Body plays
' one stage frame by frame. Each frame it moves, checks and draws fixed-size pools of shots,
' enemies, bullets, items and explosions held in module-level arrays, spawns waves from frame
' counters, and returns a state code. vStage, vScore, vLoop, vZakoPopCntPts and oFighter are
' shared across these calls. Title must run before Body, because Body skips every fighter step
' while oFighter is Nothing.
Imports DxLibDLL

Module modMain

    Public Sub Main()

        frmStartup.Hide()

        ' Init returns -1 only when EInit does. The asset loads are not checked, so this is the
        ' only start-up failure that stops Main.
        If Init() = -1 Then
            Quit()
            End
        End If

        Dim pRet As Integer

        ' Each pass of the outer loop is one game that starts at the title screen. The inner loop
        ' plays stages until a game over, a return to the title, or a quit.
        Do
            If Title() = -1 Then
                Quit()
                End
            End If

            Do
                pRet = Body()
                ' ObjectClear empties the pools and the explosions. oFighter is not touched, so HP
                ' and weapon levels carry into the next stage, and only Title creates a new fighter.
                ObjectClear()
                ' A result of -1 also ends the outer loop through its Loop Until test.
                ' STATE_GAMEOVER shows the game-over screen and then leaves pRet at a value the
                ' outer loop does not stop on, so play goes back to Title.
                If pRet = -1 Or pRet = STATE_GAMEOVER Then
                    If pRet = STATE_GAMEOVER Then
                        GameOver()
                    End If
                    Exit Do
                ElseIf pRet = STATE_CLEAR Then 'I̍s
                    ' vZakoPopCntPts is subtracted in Pop_Counter_Reset. After four clears it is
                    ' 20, so the wave interval becomes 100 + (0..20) - 20, which is 80 to 100
                    ' frames. Only Title resets it, so later loops spawn faster.
                    vStage += 1
                    vZakoPopCntPts += 5
                    ' After stage 5, easy ends the game at the title. Other difficulties wrap to
                    ' stage 1 with vLoop raised and capped at 3, which keeps vStage within the 1
                    ' to 5 range that hBack and pDispX are indexed by.
                    If vStage > 5 Then
                        GameClear()
                        If cEasyFlag = DIFF_EASY Then Exit Do

                        vLoop += 1
                        If vLoop > 3 Then vLoop = 3
                        vStage = 1
                    End If
                ElseIf pRet = STATE_RETURN Then
                    Exit Do
                End If
            Loop

        Loop Until pRet = -1

        Quit()

    End Sub

    Public Function Init() As Integer

        Dim pRet As Integer = 0

        ' Init continues loading even when EInit fails. pRet carries that failure back to Main.
        DX.ChangeWindowMode(vScrMode)
        DX.SetWindowText("IROMONO")
        If EInit() = -1 Then pRet = -1
        DX.SetDrawScreen(DX.DX_SCREEN_BACK)

        ' Only indexes 1 to 5 are filled, and Body draws hBack(vStage).
        hBack(1) = ELoad("m\back_s1.bmp")
        hBack(2) = ELoad("m\back_s2.bmp")
        hBack(3) = ELoad("m\back_s3.bmp")
        hBack(4) = ELoad("m\back_s4.bmp")
        hBack(5) = ELoad("m\back_s5.bmp")

        hFighter = ELoad("m\ship.bmp")

        hShot(0) = ELoad("m\shot.bmp")
        hShot(1) = ELoad("m\laser.bmp")

        'hEnemy(j,k)
        '   j : \@Fڂ矪ʂ  1:FJ[ 2:΂߂  3:C  4:
        '   k : Ǵ@

        hEnemy(1, 1) = ELoad("m\ZAKO-A-n.bmp")
        hEnemy(1, 2) = ELoad("m\ZAKO-B-n.bmp")
        hEnemy(1, 3) = ELoad("m\ZAKO-C-n.bmp")
        hEnemy(1, 4) = ELoad("m\ZAKO-D-n.bmp")
        hEnemy(1, 5) = ELoad("m\MIDBOSS-A-n.bmp")
        hEnemy(1, 6) = ELoad("m\MIDBOSS-B-n.bmp")
        hEnemy(1, 7) = ELoad("m\MAINBOSS-n.bmp")

        hEnemy(2, 1) = ELoad("m\ZAKO-A-z.bmp")
        hEnemy(2, 2) = ELoad("m\ZAKO-B-z.bmp")
        hEnemy(2, 3) = ELoad("m\ZAKO-C-z.bmp")
        hEnemy(2, 4) = ELoad("m\ZAKO-D-z.bmp")
        hEnemy(2, 5) = ELoad("m\MIDBOSS-A-z.bmp")
        hEnemy(2, 6) = ELoad("m\MIDBOSS-B-z.bmp")
        hEnemy(2, 7) = ELoad("m\MAINBOSS-z.bmp")

        hEnemy(3, 1) = ELoad("m\ZAKO-A-k.bmp")
        hEnemy(3, 2) = ELoad("m\ZAKO-B-k.bmp")
        hEnemy(3, 3) = ELoad("m\ZAKO-C-k.bmp")
        hEnemy(3, 4) = ELoad("m\ZAKO-D-k.bmp")
        hEnemy(3, 5) = ELoad("m\MIDBOSS-A-k.bmp")
        hEnemy(3, 6) = ELoad("m\MIDBOSS-B-k.bmp")
        hEnemy(3, 7) = ELoad("m\MAINBOSS-k.bmp")

        hEnemy(4, 1) = ELoad("m\ZAKO-A-b.bmp")
        hEnemy(4, 2) = ELoad("m\ZAKO-B-b.bmp")
        hEnemy(4, 3) = ELoad("m\ZAKO-C-b.bmp")
        hEnemy(4, 4) = ELoad("m\ZAKO-D-b.bmp")
        hEnemy(4, 5) = ELoad("m\MIDBOSS-A-b.bmp")
        hEnemy(4, 6) = ELoad("m\MIDBOSS-B-b.bmp")
        hEnemy(4, 7) = ELoad("m\MAINBOSS-b.bmp")

        hEnemy(5, 7) = ELoad("m\MAINBOSS-g.bmp")

        hItem = ELoad("m\item.bmp")

        hBallet(0) = ELoad("m\bal.bmp")
        hBallet(1) = ELoad("m\laser_e.bmp")
        hBallet(2) = ELoad("m\bigbal.bmp")

        ' Cuts bomb.bmp into 6 frames of 32 by 32 pixels, laid out 2 across and 3 down, and stores
        ' them in hBomb.
        DX.LoadDivGraph("m\bomb.bmp", 6, 2, 3, 32, 32, hBomb)

        hSTitle = EMLoad("m\opening.mp3")
        hSBGM = EMLoad("m\bgm.mp3")
        hSShot = EMLoad("m\shot.mp3")
        hSPlayerLaser = EMLoad("m\laserP.mp3")
        hSPowerUp = EMLoad("m\powerup.wav")
        hSDamage = EMLoad("m\shock.wav")
        hSEnemyLaser = EMLoad("m\laserE.mp3")
        hSReflect = EMLoad("m\reflect.mp3")
        hSBomb = EMLoad("m\bomb_s.wav")
        hSBigBomb = EMLoad("m\explosion2.mp3")

        ' Entries 1 to 3 never decrease in Reverse, Spd or HP from one index to the next.
        With aDiffData(1) ' m\Ul
            .Reverse = 0
            .Spd = 1
            .HP = 1
        End With

        With aDiffData(2) ' m\t
            .Reverse = 1
            .Spd = 1
            .HP = 1
        End With

        With aDiffData(3) '˂
            .Reverse = 1
            .Spd = 2
            .HP = 2
        End With


        Return pRet

    End Function

    Public Function Title() As Integer

        Dim pRet As Integer = 0
        Dim pImage As Integer

        ' Releases any objects left over before a new game starts. Main also clears them after
        ' every Body.
        ObjectClear()
        pImage = ELoad("m\title.bmp")
        EMPlay(hSTitle, 3)

        ' The title loop has no frame wait. Leaving through the input test keeps pRet at 0, which
        ' means start. Key 1 or a -1 from EProcMsg sets -1, which Main treats as quit. Key 28
        ' opens the config dialog modally, and the loop carries on after it closes.
        Do
            EClear()
            DrawInfo(0)
            EDraw(160, 0, pImage, 0)
            EFlip()

            If (EStick1(4097) And 8192) <> 0 Then
                EMStop(hSTitle)
                Exit Do
            End If
            If EInKey(28) = 1 Then
                frmConfig.ShowDialog()
            End If
            If EInKey(1) = 1 Then
                pRet = -1
                Exit Do
            End If
            If EProcMsg() = -1 Then
                pRet = -1
                Exit Do
            End If
        Loop
        ' The title image is loaded on each call and freed here. Init's handles, by contrast, stay
        ' loaded for the whole run.
        DX.DeleteGraph(pImage)

        ' A new game always starts at stage 1 with score 0 and the full wave interval. Hard starts
        ' at loop 2, and vLoop stays within 1 to 3, the same range as the aDiffData entries.
        vStage = 1
        vScore = 0
        vZakoPopCntPts = 0
        If cEasyFlag = DIFF_HARD Then
            vLoop = 2
        Else
            vLoop = 1
        End If

        ' Body skips all fighter movement, collision and HP drawing while oFighter is Nothing, so
        ' this must run before the first Body call.
        oFighter = New MyFighter(320, 448)

        Return pRet

    End Function

    Public Function Body() As Integer

        Dim pRet As Integer

        Dim pCnt As Integer
        Dim pObjNum As Integer
        Dim pObjNum_i As Integer
        Dim pObjNum_J As Integer

        ' Seven entries match GetRand(6), which returns 0 to 6, so move types 1 to 3 are each
        ' twice as likely as type 4.
        Dim pEntryType() As Integer = {1, 1, 2, 2, 3, 3, 4}
        ' Indexed by vStage to centre the stage-end enemy at 320 - width/2. For stage 2 that is
        ' 320 - 59 = 261.
        Dim pDispX() As Integer = {0, 181, 118, 180, 180, 180}

        Dim pItemPopCnt As Integer
        ' This counter fades the screen from 255 down to 0, one step per frame. The loop exits
        ' only after the fade ends, about 255 frames, and the fighter's explosion with it.
        Dim pOidasyou As Integer
        Dim pEndFlag As Integer
        ' This counts frames. It stops at 99999.
        Dim pFrameCnt As Integer
        Dim pGTimeCnt As Integer

        Dim pTimeCntSub As Integer
        Dim pMoveType As Integer
        Dim pCharaType As Integer
        Dim pCanShot As Integer
        Dim pFirstMidBoss As Integer

        Dim pTimeOut As Integer

        vFpsTime(0) = 0
        ' The first wave's delay is drawn before the loop starts. The first item waits 400 frames,
        ' and every later item waits 3000.
        Pop_Counter_Reset()
        pItemPopCnt = 400
        pEndFlag = 0
        pGTimeCnt = 0
        pTimeCntSub = 0
        pFrameCnt = 0

        EMPlay(hSBGM, 3)

        Do
            pTimeOut = DX.GetNowCount()

            EClear()

            ' pOidasyou starts at 0, so a stage begins at full brightness. The exit also waits for
            ' oSelfBomb to be gone, so a fighter explosion still playing always finishes, and it
            ' ends the stage as STATE_GAMEOVER.
            If pOidasyou > 0 Then
                DX.SetDrawBright(pOidasyou, pOidasyou, pOidasyou)
                pOidasyou -= 1
            ElseIf pEndFlag = 1 And oSelfBomb Is Nothing Then
                Exit Do
            End If

            ' Two copies of the background sit 700 pixels apart and scroll down one pixel per
            ' frame. At count 750 the first is drawn at y 50 and the second at -650.
            pGTimeCnt += 1
            If pGTimeCnt > 9999 Then pGTimeCnt = 0
            EDraw(160, 0 + pGTimeCnt Mod 700, hBack(vStage), 0)
            EDraw(160, 0 + pGTimeCnt Mod 700 - 700, hBack(vStage), 0)

            DrawInfo(1)


            ' The fighter moves and is drawn, only on even frames while GetMuteki is 1, which
            ' makes it blink. It is then tested against items, enemies and bullets in that order.
            If oFighter IsNot Nothing Then

                oFighter.Move()
                If oFighter.GetMuteki() = 1 Then
                    If pFrameCnt Mod 2 = 0 Then
                        oFighter.DrawBase(hFighter)
                        If cAtariFlag = 1 Then oFighter.DispAtari()
                    End If
                Else
                    oFighter.DrawBase(hFighter)
                    If cAtariFlag = 1 Then oFighter.DispAtari()
                End If

                pObjNum = oFighter.CheckHitToItem()
                If pObjNum <> -1 Then oItem(pObjNum) = Nothing

                pObjNum = oFighter.CheckHitToEnemy()
                If pObjNum <> -1 Then
                    ' Only ENEMY_ZAKO enemies are removed on contact. Larger enemies stay.
                    If oEnemy(pObjNum).GetEnemyType() = ENEMY_ZAKO Then
                        oEnemy(pObjNum) = Nothing
                    End If
                End If

                ' Either an enemy hit or a bullet hit can put the fighter out. Each check is
                ' followed by this swap to oSelfBomb, and the later checks guard against Nothing.
                If oFighter IsNot Nothing Then
                    If oFighter.GetOut() = 1 Then
                        oSelfBomb = New Bomb(oFighter.GetX(), oFighter.GetY())
                        oFighter = Nothing
                    End If
                End If

                If oFighter IsNot Nothing Then
                    pObjNum = oFighter.CheckHitToBallet()
                    If pObjNum <> -1 Then oBallet(pObjNum) = Nothing
                End If

                If oFighter IsNot Nothing Then
                    If oFighter.GetOut() = 1 Then
                        oSelfBomb = New Bomb(oFighter.GetX(), oFighter.GetY())
                        oFighter = Nothing
                    End If
                End If

            End If

            ' Shots move before the enemy hit checks, so enemies test against the shots' positions
            ' for this frame.
            For pCnt = 0 To SHOTS_MAX - 1
                If oShot(pCnt) IsNot Nothing Then
                    oShot(pCnt).Move()
                    If oShot(pCnt).GetOut() = 1 Then
                        oShot(pCnt) = Nothing
                    Else
                        oShot(pCnt).Draw()
                    End If
                End If
            Next

            For pCnt = 0 To ENEMIES_MAX - 1
                If oEnemy(pCnt) IsNot Nothing Then
                    ' CheckHit gives a shot index, or -1 when there is no hit.
                    pObjNum = oEnemy(pCnt).CheckHit()
                    If pObjNum <> -1 Then
                        ' Multi-shots are always used up. Other shot types pass through ENEMY_ZAKO
                        ' enemies and are removed only by larger ones.
                        If oShot(pObjNum).GetShotType() = MULTI_SHOT Or oEnemy(pCnt).GetEnemyType() <> ENEMY_ZAKO Then
                            oShot(pObjNum) = Nothing
                        End If
                        ' Only ENEMY_ZAKO scores are multiplied by vBai. With a score of 100 and
                        ' vBai at 3, the kill adds 300.
                        If oEnemy(pCnt).GetBreak() = 1 Then

                            If oEnemy(pCnt).GetEnemyType() = ENEMY_ZAKO Then
                                vScore += oEnemy(pCnt).GetScore() * vBai
                            Else
                                vScore += oEnemy(pCnt).GetScore()
                            End If

                            UpdateHiscore()

                            If oEnemy(pCnt).GetEnemyType() = ENEMY_MAINBOSS Then
                                EMPlay(hSBigBomb, DX.DX_PLAYTYPE_BACK)
                                ' The explosion centre adds half of GetW to both the X and Y
                                ' positions.
                                pObjNum_J = oEnemy(pCnt).GetX() + oEnemy(pCnt).GetW() / 2
                                pObjNum_i = oEnemy(pCnt).GetY() + oEnemy(pCnt).GetW() / 2
                                ' Destroying a type 2 enemy ends the stage with result 1, once
                                ' this explosion finishes, unless the fighter's explosion has made
                                ' it a game over.
                                oBigBomb = New BigBomb(pObjNum_J, pObjNum_i)
                            Else
                                EMPlay(hSBomb, DX.DX_PLAYTYPE_BACK)
                                MakeBomb(oEnemy(pCnt).GetX(), oEnemy(pCnt).GetY())
                            End If
                            oEnemy(pCnt) = Nothing
                        End If
                    End If
                End If
            Next

            ' vZakoPopCnt falls by one each frame. When it reaches zero before frame 7000, three
            ' enemies spawn with the same type and movement. pTimeCntSub counts waves and is
            ' capped at 999.
            vZakoPopCnt -= 1
            If vZakoPopCnt <= 0 And pFrameCnt < 7000 Then
                pTimeCntSub += 1
                If pTimeCntSub >= 999 Then pTimeCntSub = 999
                pCharaType = GetEntryEnemy()
                ' The first three waves use GetRand(2)+1, giving movement 1 to 3. After that
                ' pEntryType also allows movement 4.
                If pTimeCntSub > 3 Then
                    pMoveType = pEntryType(DX.GetRand(6))
                Else
                    pMoveType = DX.GetRand(2) + 1
                End If
                pObjNum_J = 0
                ' Each of the three enemies gets its own x from 160 to 449 and its own shooting
                ' flag. With movement 4 it also gets a random y of 0 or 448. When no pool slot is
                ' free, that enemy is skipped.
                For pCnt = 0 To 2
                    If pMoveType = 4 Then
                        If DX.GetRand(1) = 0 Then
                            pObjNum_i = 0
                        Else
                            pObjNum_i = 448
                        End If
                    Else
                        pObjNum_i = 0
                    End If
                    If cEasyFlag = DIFF_EASY Then
                        ' On easy, pCanShot is 1 with a 1 in 4 chance. Otherwise it is 50/50.
                        If DX.GetRand(3) = 0 Then
                            pCanShot = 1
                        Else
                            pCanShot = 0
                        End If
                    Else
                        pCanShot = DX.GetRand(1)
                    End If
                    For pObjNum = 0 To ENEMIES_MAX - 1
                        If oEnemy(pObjNum) Is Nothing Then
                            oEnemy(pObjNum) = New Enemy(pCharaType, pMoveType, 160 + DX.GetRand(289), pObjNum_i, pCanShot, pObjNum_J)
                            Exit For
                        End If
                    Next
                Next
                Pop_Counter_Reset()
            End If

            pFrameCnt += 1
            If pFrameCnt > 99999 Then pFrameCnt = 99999

            ' The counter passes each of these frames once. Movement 5 spawns two enemies, because
            ' pObjNum_J is 1 and the loop runs 0 to 1. Movement 6 spawns one. Every spawn here
            ' starts at y -156 with x from 160 to 351 and the shooting flag set.
            If pFrameCnt = 1800 Or pFrameCnt = 3600 Or pFrameCnt = 5400 Then
                pCharaType = GetEntryEnemy()
                If pFrameCnt = 1800 Then
                    If DX.GetRand(1) = 0 Then
                        pFirstMidBoss = 6
                    Else
                        pFirstMidBoss = 5
                    End If
                    pMoveType = pFirstMidBoss
                End If
                If pFrameCnt = 3600 Then
                    ' pFirstMidBoss keeps its value from frame 1800 because it is local to the whole
                    ' Body call. The second mid-boss is always the other type.
                    If pFirstMidBoss = 6 Then
                        pMoveType = 5
                    Else
                        pMoveType = 6
                    End If
                End If
                ' The third pick is random and does not depend on the first two.
                If pFrameCnt = 5400 Then
                    If DX.GetRand(1) = 0 Then
                        pMoveType = 6
                    Else
                        pMoveType = 5
                    End If
                End If
                If pMoveType = 5 Then
                    pObjNum_J = 1
                Else
                    pObjNum_J = 0
                End If
                For pObjNum_i = 0 To pObjNum_J
                    For pCnt = 0 To ENEMIES_MAX - 1
                        If oEnemy(pCnt) Is Nothing Then
                            oEnemy(pCnt) = New Enemy(pCharaType, pMoveType, 160 + DX.GetRand(191), -156, 1, 0)
                            Exit For
                        End If
                    Next
                Next
            End If

            ' Waves and items stop at frame 7000, so this spawn comes after a 200-frame pause. It
            ' uses vStage and movement 7, and it happens once because pFrameCnt never goes back
            ' down.
            If pFrameCnt = 7200 Then
                For pCnt = 0 To ENEMIES_MAX - 1
                    If oEnemy(pCnt) Is Nothing Then
                        pCharaType = GetEntryEnemy()
                        oEnemy(pCnt) = New Enemy(vStage, 7, 320 - (pDispX(vStage) / 2), -160, 1, 0)
                        Exit For
                    End If
                Next
            End If

            ' Enemies spawned earlier in this frame are moved and drawn in this pass.
            For pCnt = 0 To ENEMIES_MAX - 1
                If oEnemy(pCnt) IsNot Nothing Then
                    oEnemy(pCnt).Move()
                    If oEnemy(pCnt).GetOut() = 1 Then
                        oEnemy(pCnt) = Nothing
                    Else
                        oEnemy(pCnt).Draw()
                    End If
                End If
            Next

            pItemPopCnt -= 1
            If pItemPopCnt <= 0 Then
                pItemPopCnt = 3000
                If pFrameCnt < 7000 Then
                    pObjNum_J = 160 + DX.GetRand(303)
                    For pCnt = 0 To ITEMS_MAX - 1
                        If oItem(pCnt) Is Nothing Then
                            oItem(pCnt) = New Item(pObjNum_J, 0)
                            Exit For
                        End If
                    Next
                End If
            End If

            For pCnt = 0 To BALLETS_MAX - 1
                If oBallet(pCnt) IsNot Nothing Then
                    oBallet(pCnt).Move()
                    If oBallet(pCnt).GetOut() = 1 Then
                        oBallet(pCnt) = Nothing
                    Else
                        oBallet(pCnt).Draw()
                    End If
                End If
            Next

            For pCnt = 0 To ITEMS_MAX - 1
                If oItem(pCnt) IsNot Nothing Then
                    oItem(pCnt).Move()
                    If oItem(pCnt).GetOut() = 1 Then
                        oItem(pCnt) = Nothing
                    Else
                        oItem(pCnt).DrawBase(hItem)
                    End If
                End If
            Next

            ' Each explosion is drawn and then freed once GetErase reports 1, which frees its slot
            ' for MakeBomb.
            For pCnt = 0 To BOMBS_MAX - 1
                If oBomb(pCnt) IsNot Nothing Then
                    oBomb(pCnt).DrawEx()
                    If oBomb(pCnt).GetErase() = 1 Then oBomb(pCnt) = Nothing
                End If
            Next

            ' The fighter's explosion ending starts the fade and fixes the result as
            ' STATE_GAMEOVER.
            If oSelfBomb IsNot Nothing Then
                oSelfBomb.DrawEx()
                If oSelfBomb.GetErase() = 1 Then
                    oSelfBomb = Nothing
                    pOidasyou = 255
                    pEndFlag = 1
                    pRet = STATE_GAMEOVER
                End If
            End If

            If oBigBomb IsNot Nothing Then
                oBigBomb.DrawEx()
                If oBigBomb.GetErase() = 1 Then
                    oBigBomb = Nothing
                    pOidasyou = 255
                    pEndFlag = 1
                    ' STATE_CLEAR never overwrites STATE_GAMEOVER, and a later fighter explosion
                    ' will still overwrite STATE_CLEAR.
                    If pRet <> STATE_GAMEOVER Then pRet = STATE_CLEAR
                End If
            End If

            EFlip()

            ' Busy-waits until more than 1000/60, about 16.7 ms, have passed since the frame
            ' began. Since GetNowCount counts whole milliseconds, each frame lasts at least 17 ms.
            ' A cNonWaitFlag of 1 skips the wait.
            If cNonWaitFlag = 0 Then
                Do Until DX.GetNowCount() - pTimeOut > 1000 / 60
                Loop
            End If

            ' These exits skip the fade. Key 28 returns to the title, and key 1 or a window
            ' message result of -1 quits.
            If EInKey(28) = 1 Then
                pRet = STATE_RETURN
                Exit Do
            End If
            If EInKey(1) = 1 Then
                pRet = -1
                Exit Do
            End If
            If EProcMsg() = -1 Then
                pRet = -1
                Exit Do
            End If
        Loop

        EMStop(hSBGM)
        ' Restores full brightness, which a fade may have left dimmed, before Title or the result
        ' screens draw.
        DX.SetDrawBright(255, 255, 255)

        Return pRet

    End Function

    ''' <summary>
    ''' Shows the cleared image for up to 300 waited frames, about 5 seconds, or until key 1 is
    ''' pressed. A -1 from EProcMsg only ends this screen, and Main is not told of it.
    ''' </summary>
    Public Sub GameClear()

        Dim pCnt As Integer
        Dim pImage As Integer
        Dim pSound As Integer
        Dim pTimeOut As Integer

        pImage = ELoad("m\cleared.bmp")
        pSound = EMLoad("m\success.mp3")
        pCnt = 300
        EMPlay(pSound, DX.DX_PLAYTYPE_BACK)

        Do
            pTimeOut = DX.GetNowCount()

            EClear()

            EDraw(160, 0, pImage, 0)
            EFlip()

            Do Until DX.GetNowCount() - pTimeOut > 1000 / 60
            Loop

            pCnt -= 1
            If pCnt <= 0 Then Exit Do
        Loop Until EInKey(1) = 1 OrElse EProcMsg() = -1

        DX.DeleteSoundMem(pSound)
        DX.DeleteGraph(pImage)

    End Sub

    ''' <summary>
    ''' Works like GameClear but lasts up to 1020 frames, about 17 seconds.
    ''' </summary>
    Public Sub GameOver()

        Dim pCnt As Integer
        Dim pImage As Integer
        Dim pSound As Integer
        Dim pTimeOut As Integer

        pImage = ELoad("m\over.bmp")
        pSound = EMLoad("m\gameover.mp3")
        pCnt = 1020
        EMPlay(pSound, DX.DX_PLAYTYPE_BACK)

        Do
            pTimeOut = DX.GetNowCount()

            EClear()

            EDraw(160, 0, pImage, 0)
            EFlip()

            Do Until DX.GetNowCount() - pTimeOut > 1000 / 60
            Loop

            pCnt -= 1
            If pCnt <= 0 Then Exit Do
        Loop Until EInKey(1) = 1 OrElse EProcMsg() = -1

        DX.DeleteSoundMem(pSound)
        DX.DeleteGraph(pImage)

    End Sub

    Public Sub Quit()

        EEnd()

    End Sub

    ''' <summary>
    ''' Sets the frames until the next wave to 100 to 120 minus vZakoPopCntPts, with a floor of 5.
    ''' With a points value of 100, the result of 0 to 20 is raised to 5.
    ''' </summary>
    Public Sub Pop_Counter_Reset()

        vZakoPopCnt = 100 + DX.GetRand(20) - vZakoPopCntPts
        If vZakoPopCnt <= 5 Then
            vZakoPopCnt = 5
        End If

    End Sub

    ''' <summary>
    ''' Uses the first empty slot. When all BOMBS_MAX slots are in use, no explosion is shown.
    ''' </summary>
    Public Sub MakeBomb(pX As Integer, pY As Integer)

        Dim pCnt As Integer

        For pCnt = 0 To BOMBS_MAX - 1
            If oBomb(pCnt) Is Nothing Then
                oBomb(pCnt) = New Bomb(pX, pY)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Stages 1 to 4 return the stage number. Stage 5 returns a random value from 1 to 4.
    ''' </summary>
    Public Function GetEntryEnemy() As Integer

        Dim pRet As Integer

        If vStage > 4 Then
            pRet = DX.GetRand(3) + 1
        Else
            pRet = vStage
        End If

        Return pRet

    End Function

    ''' <summary>
    ''' Places the item in the first empty slot and drops it when none are free.
    ''' </summary>
    Public Sub PopItem(pX As Integer, pY As Integer)

        Dim pCnt As Integer

        For pCnt = 0 To ITEMS_MAX - 1
            If oItem(pCnt) Is Nothing Then
                oItem(pCnt) = New Item(pX, pY)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Leaves oFighter untouched, so HP and weapon levels survive until Title replaces it.
    ''' </summary>
    Public Sub ObjectClear()

        Dim i As Integer

        For i = 0 To ENEMIES_MAX - 1
            oEnemy(i) = Nothing
        Next
        For i = 0 To BALLETS_MAX - 1
            oBallet(i) = Nothing
        Next

        For i = 0 To ITEMS_MAX - 1
            oItem(i) = Nothing
        Next

        For i = 0 To SHOTS_MAX - 1
            oShot(i) = Nothing
        Next

        For i = 0 To BOMBS_MAX - 1
            oBomb(i) = Nothing
        Next
        oSelfBomb = Nothing
        oBigBomb = Nothing

    End Sub

    ''' <summary>
    ''' A pAsPlay of 0, used by Title, draws only stage, score and high score. A value of 1 adds HP,
    ''' weapon, multiplier and mode.
    ''' </summary>
    Public Sub DrawInfo(pAsPlay As Integer)

        Dim pCnt As Integer
        Dim pColor_HP(5) As UInteger
        Dim pBoxX As Integer
        Dim pBuf As String

        pColor_HP(1) = DX.GetColor(255, 0, 0)
        pColor_HP(2) = DX.GetColor(255, 255, 0)
        pColor_HP(3) = DX.GetColor(0, 255, 0)
        pColor_HP(4) = DX.GetColor(0, 0, 255)
        pColor_HP(5) = DX.GetColor(255, 255, 255)

        EWrite(5, 10, "STAGE", DX.GetColor(255, 0, 0))
        EWrite(5, 30, Str(vStage), DX.GetColor(255, 255, 255))
        EWrite(5, 70, "SCORE", DX.GetColor(255, 0, 0))
        EWrite(5, 90, Str(vScore), DX.GetColor(255, 255, 255))
        EWrite(5, 130, "HISCORE", DX.GetColor(255, 0, 0))
        EWrite(5, 150, Str(vHiscore), DX.GetColor(255, 255, 255))

        If pAsPlay = 1 Then
            EWrite(5, 190, "HP", DX.GetColor(255, 0, 0))
            If oFighter IsNot Nothing Then
                ' Draws one 20-pixel box per HP point, in colour pColor_HP(n) for box n, so only
                ' HP values 1 to 5 have colours. At HP 3 the boxes cover x 0 to 60.
                For pCnt = 1 To oFighter.GetHP()
                    pBoxX = (pCnt - 1) * 20
                    DX.DrawBox(pBoxX, 210, pBoxX + 20, 230, pColor_HP(pCnt), 1)
                Next
            End If

            pBuf = ""
            If oFighter IsNot Nothing Then
                If oFighter.GetNowArm() = 0 Then
                    pBuf = "MULTI-SHOT " & Str(oFighter.GetNowArmLev(0))
                Else
                    pBuf = "LASER " & Str(oFighter.GetNowArmLev(1))
                End If
            End If
            EWrite(5, 270, pBuf, DX.GetColor(255, 255, 255))

            pBuf = "×" & Str(vBai)
            EWrite(5, 310, pBuf, DX.GetColor(255, 255, 255))

            If cNonWaitFlag = 1 Then EWrite(485, 270, "NON-WAIT", DX.GetColor(255, 255, 255))
            Select Case cEasyFlag
                Case DIFF_EASY
                    pBuf = "EASY"
                Case DIFF_NORMAL
                    pBuf = "NORMAL"
                Case DIFF_HARD
                    pBuf = "HARD"
            End Select
            EWrite(485, 310, pBuf, DX.GetColor(255, 255, 255))

        End If

    End Sub

    ''' <summary>
    ''' Body calls this after every score change, so the displayed high score follows a new record
    ''' at once.
    ''' </summary>
    Public Sub UpdateHiscore()

        If vScore > vHiscore Then vHiscore = vScore

    End Sub

    ''' <summary>
    ''' Counts the occupied bullet slots and draws the total at the top right.
    ''' </summary>
    Public Sub CountBallets()

        Dim i As Integer
        Dim pCnt As Integer

        pCnt = 0
        For i = 0 To BALLETS_MAX - 1
            If oBallet(i) IsNot Nothing Then
                pCnt += 1
            End If
        Next
        EWrite(485, 5, Str(pCnt), DX.GetColor(255, 255, 255))

    End Sub

End Module
