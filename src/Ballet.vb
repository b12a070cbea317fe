Imports DxLibDLL

''' <summary>
''' Enemy bullet. Types are the BALLET_ constants: aimed, angled, laser and reflect. pX, pY is the
''' top-left corner and the size is that of the group's image. fOut goes to 1 once any part leaves
''' the playfield; a reflect bullet turns back off the left and right edges instead.
''' </summary>
Public Class Ballet
    Inherits Iromono.Chara
    Private fBalletType As Integer
    Private fVX As Double
    Private fVY As Double
    Private fOut As Integer

    Public Sub New(ByVal pBalletType As Integer,
                   ByVal pX As Double, ByVal pY As Double,
                   ByVal pAngle As Double)
        Dim Wid As Integer, Hig As Integer
        Dim WRad As Double
        fBalletType = pBalletType
        DX.GetGraphSize(hBallet(GetBalletType()), Wid, Hig)
        SetSize(Wid, Hig)
        SetXY(pX, pY)
        Select Case fBalletType
            Case BALLET_AIM
                ' Aimed at the fighter's centre as it is now; it does not follow afterwards.
                WRad = Math.Atan2(oFighter.GetY() + oFighter.GetH() / 2 - (pY + Hig / 2),
                                  oFighter.GetX() + oFighter.GetW() / 2 - (pX + Wid / 2))
            Case BALLET_LASER
                WRad = Radian(90)
            Case Else
                WRad = Radian(pAngle)
        End Select
        fVX = Math.Cos(WRad) * BALLET_SPEED
        fVY = Math.Sin(WRad) * BALLET_SPEED
        ' The laser flies at twice the speed, as the fighter's does.
        If (fBalletType = BALLET_LASER) Then
            fVY *= 2
        End If
        fOut = 0
    End Sub

    Public Sub Move()
        Dim WX As Double, WY As Double, WW As Double, WH As Double
        MoveBase(fVX, fVY)
        WX = GetX()
        WY = GetY()
        WW = GetW()
        WH = GetH()
        If ((WX < SCREEN_X) Or ((WX + WW) > (SCREEN_X + SCREEN_W))) Then
            If (fBalletType = BALLET_REFLECT) Then
                ' Turns back only while heading out, so it cannot stick to the edge.
                If ((WX < SCREEN_X) = (fVX < 0)) Then fVX = -fVX
            Else
                fOut = 1
            End If
        End If
        If ((WY < SCREEN_Y) Or ((WY + WH) > (SCREEN_Y + SCREEN_H))) Then
            fOut = 1
        End If
    End Sub

    Public Sub Draw()
        ' hBallet is indexed by group: 0 bal, 1 laser_e, 2 bigbal.
        DrawBase(hBallet(GetBalletType()))
    End Sub

    Public Function GetOut() As Integer
        GetOut = fOut
    End Function

    Public Function GetBalletType() As Integer
        Select Case fBalletType
            Case BALLET_LASER
                GetBalletType = BALLET_G_LASER
            Case BALLET_REFLECT
                GetBalletType = BALLET_G_REFLECT
            Case Else
                GetBalletType = BALLET_G_NORMAL
        End Select
    End Function

End Class
