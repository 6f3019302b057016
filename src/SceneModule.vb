' Draws the full-screen title and game-over pictures and moves the game state out of them. The
' title waits for Start. The game-over screen counts down a timer set by scene_SetGameOverTime,
' then switches music and returns to the title.
Option Explicit On

Module SceneModule

Private hndTitle As Integer
Private hndGameOver As Integer
Private vGameOverTime As Integer

Public Sub scene_LoadImage()
    hndTitle = ImgLoad("m\title.jpg")
    hndGameOver = ImgLoad("m\gameover.png")
End Sub

Public Sub scene_Title()
    Call ImgDraw(SCREEN_X, SCREEN_Y, hndTitle, False)
    If (IntToBool(Stick().Start)) Then
        Func = FUNC_PLAYINIT
    End If
End Sub

Public Sub scene_SetGameOverTime()
    ' This gives 180 calls of scene_GameOver, one per frame, before the return to the title.
    vGameOverTime = 180
End Sub

Public Sub scene_GameOver()
    Call ImgDraw(SCREEN_X, SCREEN_Y, hndGameOver, False)
    Call score_DrawScore_New() 'スコアを表示
    vGameOverTime -= 1
    If (vGameOverTime <= 0) Then
        Call sound_MusicStop(MUSIC_GAMEOVER)
        Call sound_MusicPlay(MUSIC_TITLE)
        Func = FUNC_TITLE
    End If
End Sub

End Module
