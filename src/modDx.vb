Imports DxLibDLL

''' <summary>
''' Thin wrappers over DxLib under the names the game calls.
''' </summary>
Module modDx

    Public Function EInit() As Integer
        Return DX.DxLib_Init()
    End Function

    Public Sub EEnd()
        DX.DxLib_End()
    End Sub

    Public Function ELoad(pPath As String) As Integer
        Return DX.LoadGraph(pPath)
    End Function

    Public Function EMLoad(pPath As String) As Integer
        Return DX.LoadSoundMem(pPath)
    End Function

    Public Sub EMPlay(pHandle As Integer, pPlayType As Integer)
        DX.PlaySoundMem(pHandle, pPlayType)
    End Sub

    Public Sub EMStop(pHandle As Integer)
        DX.StopSoundMem(pHandle)
    End Sub

    Public Sub EDraw(pX As Integer, pY As Integer, pHandle As Integer, pTrans As Integer)
        DX.DrawGraph(pX, pY, pHandle, pTrans)
    End Sub

    Public Sub EClear()
        DX.ClearDrawScreen()
    End Sub

    Public Sub EFlip()
        DX.ScreenFlip()
    End Sub

    Public Function EStick1(pPadType As Integer) As Integer
        Return DX.GetJoypadInputState(pPadType)
    End Function

    Public Function EInKey(pKeyCode As Integer) As Integer
        Return DX.CheckHitKey(pKeyCode)
    End Function

    Public Function EProcMsg() As Integer
        Return DX.ProcessMessage()
    End Function

    Public Sub EWrite(pX As Integer, pY As Integer, pText As String, pColor As UInteger)
        DX.DrawString(pX, pY, pText, pColor)
    End Sub

End Module
