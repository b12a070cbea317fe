Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the game as a player would: the game window opened by modMain.Init, and keys pressed
''' on it through its own key events.
''' </summary>
Module Play

    Private fWindow As Form

    ' Opens the game window in the given mode (1 windowed, 0 full screen), as Main does.
    Public Function OpenWindow(pScrMode As Integer) As Form
        If fWindow Is Nothing OrElse fWindow.IsDisposed OrElse vScrMode <> pScrMode Then
            If fWindow IsNot Nothing AndAlso Not fWindow.IsDisposed Then fWindow.Close()
            vScrMode = pScrMode
            Assert.Equal(0, Init())
            fWindow = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Text = "IROMONO")
        End If
        Return fWindow
    End Function

    Public Sub Press(ParamArray pKeys() As Keys)
        For Each k As Keys In pKeys
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fWindow, {New KeyEventArgs(k)})
        Next
    End Sub

    Public Sub Release(ParamArray pKeys() As Keys)
        For Each k As Keys In pKeys
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fWindow, {New KeyEventArgs(k)})
        Next
    End Sub

    ' The title screen with Space held: a new game at stage 1 on the given difficulty, without the
    ' frame wait.
    Public Sub NewGame(pDiff As Integer)
        OpenWindow(1)
        cEasyFlag = pDiff
        cNonWaitFlag = 1
        cShotButton = 16
        cChangeButton = 32
        Press(Keys.Space)
        Assert.Equal(0, Title())
        Release(Keys.Space)
    End Sub

    ' One frame of play, ended by Enter (back to the title).
    Public Function OneFrame(ParamArray pKeys() As Keys) As Integer
        Press(pKeys)
        Press(Keys.Return)
        OneFrame = Body()
        Release(Keys.Return)
        Release(pKeys)
    End Function

End Module
