''' <summary>
''' A projectile fired by MyFighter. The constructor sets its size from the type, places it and
''' turns the angle into a fixed per-call velocity; Move applies that velocity, then flags the shot
''' out once any part leaves the play field. fShotType must be set before SetMovePower, which
''' doubles laser speed from 5 to 10 px.
''' </summary>
Public Class Shot
    Inherits Iromono.Chara
    Private fShotType As Integer
    Private fVX As Double
    Private fVY As Double
    Private fOut As Integer

    Public Sub New(ByVal pShotType As Integer,
                   ByVal pX As Double, ByVal pY As Double,
                   ByVal pAngle As Double)
        fShotType = pShotType
        If (fShotType = MULTI_SHOT) Then
            SetSize(5, 10)
        ElseIf (fShotType = LASER) Then
            SetSize(5, 15)
        End If
        SetXY(pX, pY)
        SetMovePower(pAngle)
        fOut = 0
    End Sub

    Public Sub Move()
        ' Position and size are stored in Integers, so they are rounded to whole pixels before the
        ' bounds check.
        Dim WX As Integer, WY As Integer, WW As Integer, WH As Integer
        MoveBase(fVX, fVY)
        WX = GetX()
        WY = GetY()
        WW = GetW()
        WH = GetH()
        ' Flagged as soon as any edge crosses the field, not when fully off-screen; fOut is never
        ' cleared.
        If ((WX < SCREEN_X) Or ((WX + WW) > (SCREEN_X + SCREEN_W))) Then
            fOut = 1
        End If
        If ((WY < SCREEN_Y) Or ((WY + WH) > (SCREEN_Y + SCREEN_H))) Then
            fOut = 1
        End If
    End Sub

    Public Sub Draw()
        ' The image is picked by indexing hShot with the shot type.
        DrawBase(hShot(fShotType))
    End Sub

    Public Function GetOut() As Integer
        GetOut = fOut
    End Function

    Public Function GetShotType() As Integer
        GetShotType = fShotType
    End Function

    Public Sub SetMovePower(ByVal pAngle As Double)
        Dim WRad As Double
        ' CInt rounds the angle to a whole number first.
        WRad = Radian(CInt(pAngle))
        fVX = Math.Cos(WRad) * SHOT_SPEED
        fVY = Math.Sin(WRad) * SHOT_SPEED
        If (fShotType = LASER) Then
            fVX *= 2
            fVY *= 2
        End If
    End Sub

End Class
