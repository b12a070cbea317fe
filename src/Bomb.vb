''' <summary>
''' Explosion: the six 32 by 32 frames hBomb(0) to hBomb(5), each shown for four DrawEx calls.
''' </summary>
Public Class Bomb
    Inherits Iromono.Chara
    Private fCnt As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        SetXY(pX, pY)
        SetSize(32, 32)
        fCnt = 0
    End Sub

    Public Overridable Sub DrawEx()
        DrawBase(hBomb(fCnt \ 4))
        fCnt += 1
    End Sub

    Public Overridable Function GetErase() As Integer
        If (fCnt >= 24) Then
            GetErase = 1
        Else
            GetErase = 0
        End If
    End Function

End Class
