' Tracks the score, the high score and the per-stage score, plus a multiplier for chained gains.
' score_GainScore adds to all three, doubling the multiplier on each call that asks for it.
' score_ResetRate returns the multiplier to 1 and is called when a laser ends. The score and stage
' score are capped at 99999999, and the high score follows the running score as soon as it is
' passed.
Option Explicit On

Imports DAT_HOR.DxLibModule
Module scoreModule

Private vScore As Long 'スコア
Private vHiscore As Long 'ハイスコア
Private vStageScore As Long 'ステージスコア
Private vRate As Integer '加算レート

Private hndScoreCap As Integer 'スコア見出し画像ハンドル
Private hndHiscCap As Integer 'ハイスコア見出し画像ハンドル

Public Sub score_LoadCaption()
    hndScoreCap = ImgLoad("m\score_cap.png")
    hndHiscCap = ImgLoad("m\hisc-cap.png")
End Sub

Public Sub score_ResetHiscore() 'ハイスコアをリセット
    ' Starting value for the high score, set once per program run by GameInit.
    vHiscore = 150000
End Sub

Public Sub score_ResetScore() 'スコアをリセット
    vScore = 0 'スコア
End Sub

Public Sub score_ResetRate()
    vRate = 1 '加算レート
End Sub

Public Sub score_GainScore(ByVal pScore As Integer, ByVal pRev As Boolean) 'スコア獲得
    Dim vScoreEx As Integer
    If (pRev = True) Then
        ' The gain uses the rate from before the doubling: a base of 100 scores 100, 200, 400 and
        ' so on. From the ninth chained call onward the rate stays at 256, giving 25600.
        vScoreEx = pScore * vRate
        vRate *= 2
        If (vRate >= 256) Then vRate = 256
    Else
        vScoreEx = pScore
    End If

    vScore += vScoreEx
    '補正を行う
    If (vScore >= 99999999) Then
        vScore = 99999999
    End If

    vStageScore += vScoreEx
    If (vStageScore >= 99999999) Then
        vStageScore = 99999999
    End If

    ' Compared after capping, so the high score never exceeds the cap either.
    If (vScore > vHiscore) Then
        vHiscore = vScore
    End If

End Sub

Public Sub score_ClearStageScore() 'ステージスコアをクリア
    vStageScore = 0
End Sub

Public Sub score_DrawScore() 'スコアの表示を行う
    Dim vClrRed As UInteger
    Dim vClrWhite As UInteger
    Dim vSX As Integer
    Dim vSY As Integer

    Dim vStrLen As Integer
    Dim vStrWid1 As Integer
    Dim vStrWid2 As Integer

    vClrRed = dGetColor(255, 0, 0)
    vClrWhite = dGetColor(255, 255, 255)

    vSX = 5
    vSY = 5

    vStrLen = dGetStringLength("SCORE:")
    vStrWid1 = dGetStringWidth("SCORE:", vStrLen)

    Call DrawText(vSX, vSY, "SCORE:", vClrRed)
    Call DrawText(vSX + vStrWid1, vSY, Format(vScore, "0000000"), vClrWhite)

    vStrLen = dGetStringLength("0000000")
    vStrWid1 = dGetStringWidth("0000000", vStrLen)
    vStrLen = dGetStringLength("HI-SCORE:")
    vStrWid2 = dGetStringWidth("HI-SCORE:", vStrLen)

    ' Right-aligns the high-score caption and a seven-digit value to x 635.
    vSX = 635 - vStrWid1 - vStrWid2
    vSY = 5

    Call DrawText(vSX, vSY, "HI-SCORE:", vClrRed)
    Call DrawText(vSX + vStrWid2, vSY, Format(vHiscore, "0000000"), vClrWhite)
End Sub

Public Sub score_DrawScore_New()
    Dim tx As Integer
    Dim ty As Integer

    tx = 10
    ty = 5
    Call ImgDraw(tx, ty, hndScoreCap, True)
    ' The digits start 84 px right of the score caption and 115 px right of the high-score
    ' caption. The Long values are converted with CInt for NumDraw.
    Call NumDraw(tx + 84, ty, CInt(vScore), 8)

    tx = 387
    ty = 5
    Call ImgDraw(tx, ty, hndHiscCap, True)
    Call NumDraw(tx + 115, ty, CInt(vHiscore), 8)

End Sub

Public Function GetStageScore() As Long
    GetStageScore = vStageScore
End Function

End Module
