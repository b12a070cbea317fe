Imports DxLibDLL

''' <summary>
''' Power-up item. It falls slowly and fOut goes to 1 once it is wholly below the playfield.
''' </summary>
Public Class Item
    Inherits Iromono.Chara
    Private fOut As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        Dim Wid As Integer, Hig As Integer
        DX.GetGraphSize(hItem, Wid, Hig)
        SetSize(Wid, Hig)
        SetXY(pX, pY)
        fOut = 0
    End Sub

    Public Sub Move()
        MoveBase(0, 1)
        If (GetY() > (SCREEN_Y + SCREEN_H)) Then
            fOut = 1
        End If
    End Sub

    Public Function GetOut() As Integer
        GetOut = fOut
    End Function

End Class
