Imports DxLibDLL

''' <summary>
''' The boss's explosion around the centre pX, pY: eight bursts, one every eight DrawEx calls, each
''' at a random spot up to 48 from the centre. It is over when the last burst ends.
''' </summary>
Public Class BigBomb
    Inherits Bomb
    Private fBurst(7) As Bomb
    Private fCnt As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        MyBase.New(pX, pY)
        fCnt = 0
    End Sub

    Public Overrides Sub DrawEx()
        Dim Idx As Integer
        If ((fCnt Mod 8 = 0) And (fCnt \ 8 <= 7)) Then
            fBurst(fCnt \ 8) = New Bomb(GetX() - 16 + DX.GetRand(96) - 48,
                                        GetY() - 16 + DX.GetRand(96) - 48)
        End If
        fCnt += 1
        For Idx = 0 To 7
            If (fBurst(Idx) IsNot Nothing) Then
                If (fBurst(Idx).GetErase() = 0) Then fBurst(Idx).DrawEx()
            End If
        Next
    End Sub

    Public Overrides Function GetErase() As Integer
        If (fBurst(7) IsNot Nothing) Then
            GetErase = fBurst(7).GetErase()
        Else
            GetErase = 0
        End If
    End Function

End Class
