''' <summary>
''' Base of everything on the playfield: a position and a size, moved by a velocity and drawn with
''' black as the transparent colour.
''' </summary>
Public Class Chara
    Private fX As Double
    Private fY As Double
    Private fW As Double
    Private fH As Double

    Public Sub SetXY(ByVal pX As Double, ByVal pY As Double)
        fX = pX
        fY = pY
    End Sub

    Public Sub SetX(ByVal pX As Double)
        fX = pX
    End Sub

    Public Sub SetY(ByVal pY As Double)
        fY = pY
    End Sub

    Public Sub SetSize(ByVal pW As Double, ByVal pH As Double)
        fW = pW
        fH = pH
    End Sub

    Public Function GetX() As Double
        GetX = fX
    End Function

    Public Function GetY() As Double
        GetY = fY
    End Function

    Public Function GetW() As Double
        GetW = fW
    End Function

    Public Function GetH() As Double
        GetH = fH
    End Function

    Public Sub MoveBase(ByVal pVX As Double, ByVal pVY As Double)
        fX += pVX
        fY += pVY
    End Sub

    Public Sub DrawBase(ByVal pHandle As Integer)
        EDraw(fX, fY, pHandle, 1)
    End Sub

    Public Function Radian(ByVal pDeg As Double) As Double
        Radian = pDeg * Math.PI / 180
    End Function

End Class
