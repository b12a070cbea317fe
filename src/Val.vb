''' <summary>
''' Global state shared by the game's classes: score and stage counters, option flags, pad bit
''' masks, DxLib graphic and sound handles, and the fixed-size object pools. A slot holding Nothing
''' is free, and MyFighter writes new shots into the first such oShot slot. VB declares arrays by
''' upper index, so oShot(100) has 101 slots, while MyFighter scans 0 to SHOTS_MAX - 1.
''' </summary>
Module Val

    Public vScrMode As Integer
    Public vStage As Integer
    Public vHiscore As Integer
    Public vScore As Integer

    Public cNonWaitFlag As Integer
    Public cAtariFlag As Integer
    ''' <summary>
    ''' Compared with DIFF_EASY and DIFF_NORMAL in MyFighter.PowerUp and Damage.
    ''' </summary>
    Public cEasyFlag As Integer

    Structure aDiff
        Public Reverse As Integer
        Public Spd As Integer
        Public HP As Integer
    End Structure

    Public aDiffData(3) As aDiff

    Public vZakoPopCnt As Integer
    Public vZakoPopCntPts As Integer

    ''' <summary>
    ''' Bit masks ANDed with the pad state in MyFighter.Move.
    ''' </summary>
    Public cShotButton As Integer
    Public cChangeButton As Integer

    Public hFighter As Integer
    Public hItem As Integer
    Public hSTitle As Integer
    Public hSBGM As Integer

    Public hBack(6) As Integer
    Public hShot(2) As Integer
    Public hEnemy(5, 7) As Integer
    Public hBallet(2) As Integer
    Public hBomb(6) As Integer

    Public hSShot As Integer
    Public hSPlayerLaser As Integer
    Public hSEnemyLaser As Integer
    Public hSReflect As Integer
    Public hSPowerUp As Integer
    Public hSDamage As Integer
    Public hSBomb As Integer
    Public hSBigBomb As Integer

    Public oFighter As MyFighter
    Public oShot(100) As Shot
    Public oEnemy(100) As Enemy
    Public oBallet(200) As Ballet
    Public oBomb(100) As Bomb
    Public oSelfBomb As Bomb
    Public oBigBomb As BigBomb
    Public oItem(50) As Item

    ''' <summary>
    ''' Set while the weapon-change button stays down and cleared when it is released.
    ''' </summary>
    Public vPush As Integer
    Public vFpsTime(2) As Integer
    Public vFpsCnt As Integer
    ''' <summary>
    ''' A new MyFighter and every hit reset it to 1; PowerUp raises it to at most 16.
    ''' </summary>
    Public vBai As Integer
    Public vBossFireRapid(6) As Integer

    Public vLoop As Integer
End Module
