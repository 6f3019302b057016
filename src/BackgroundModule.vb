Option Explicit On

Module BackgroundModule

Private hndBack As Integer '背景画像ハンドル
Private vStage As Integer '現在のステージ
Private vTime As Integer 'ステージ開始からのフレーム数

Public Sub background_LoadImage()
    hndBack = ImgLoad("m\back.png")
End Sub

Public Sub background_Init() 'ステージ1から始める
    vStage = 1
    vTime = 0
End Sub

Public Sub background_StageInit() 'ステージの時間をリセット
    vTime = 0
End Sub

''' <summary>
''' Draws the background into the play band, scrolled left 1 px a frame and wrapped round, so a
''' second copy fills the right side.
''' </summary>
Public Sub background_Main()
    Dim vX As Integer
    vX = SCREEN_X - (vTime Mod SCREEN_W)
    Call ImgDraw(vX, SCREEN_Y, hndBack, False)
    Call ImgDraw(vX + SCREEN_W, SCREEN_Y, hndBack, False)
End Sub

Public Sub background_TimeCountUp() '時間をカウントアップする
    vTime += 1
End Sub

Public Function background_GetNowStage() As Integer
    background_GetNowStage = vStage
End Function

Public Function background_GetNowTime() As Integer
    background_GetNowTime = vTime
End Function

''' <summary>
''' Stage 1 is EASYEST (0) and each further stage one more; from stage 5 on it stays at 4, above
''' HARD.
''' </summary>
Public Function background_GetDiff() As Integer '難易度を返す
    background_GetDiff = Math.Min(vStage - 1, 4)
End Function

''' <summary>
''' Pays the stage-clear bonuses and moves to the next stage. The message is made while the stage
''' number is still the cleared one and the stage score still lacks the bonuses, which it adds to
''' its total.
''' </summary>
Public Sub background_GoNextStage()
    Dim vShield As Integer
    Dim vOnlyLaser As Integer
    vShield = fighter_GetHP() * 15000
    ' Only the laser, and no shot, fired in this stage.
    If (fighter_GetLaserFlag() And Not fighter_GetShotFlag()) Then
        vOnlyLaser = 50000
    Else
        vOnlyLaser = 0
    End If
    Call msg_CreateMessage(vOnlyLaser, vShield, fighter_GetHP(), GetStageScore())
    Call score_GainScore(vOnlyLaser + vShield, False)
    ' The flags count the next stage alone.
    Call fighter_ResetShot()
    Call fighter_ResetLaser()
    vStage += 1
End Sub

End Module
