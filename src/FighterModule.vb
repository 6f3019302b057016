' Owns the single player ship and exposes it to the rest of the game through module functions, so
' other modules never handle the Fighter object directly. fighter_Create builds the ship at play
' start. Each frame, fighter_Main moves and draws it and fighter_DrawInfo draws the HP icons and
' the charge gauge. When fighter_Damage reports a kill, the object is released and a 128-frame
' countdown in vOutCnt ends in a screen fade. Because the object may be Nothing, each accessor
' checks fighter_Exists and returns a fallback: -1 for geometry, 0 or False otherwise.
Option Explicit On

Imports DAT_HOR.DxLibModule
Imports DAT_HOR.HitCheckModule
Imports DAT_HOR.Fighter

Module FighterModule

Private oFighter As Fighter '自機クラス
Private hndHP As Integer '機体Hon出力画像ハンドル
Private hndShieldCap As Integer '機体HPキャプション画像ハンドル
''' <summary>
''' Frames left before the fade after the ship is destroyed; zero means no countdown is running.
''' </summary>
Private vOutCnt As Integer '自機撃墜演出カウンタ

Public Sub fighter_Create() '自機を生成する
    oFighter = New Fighter
    ' Reset so that a countdown still pending from an earlier game does not carry over into the
    ' new one.
    vOutCnt = 0
End Sub

Public Sub fighter_LoadImageHP() '自機HP表示画像をloadする
    hndHP = ImgLoad("m\shield.png")
    hndShieldCap = ImgLoad("m\shield-cap.png")
End Sub

Public Sub fighter_Main() '自機の動作フェーズを行う
    '---自機撃墜演出を行う
    If (vOutCnt > 0) Then
        vOutCnt -= 1
        If (vOutCnt <= 0) Then
            SetFade() '画面をフェードアウトさせる
        End If
    End If
    If (fighter_Exists()) Then
        '--レーザーを撃っている最中は移動出来ない
        If (Not laser_Exists()) Then
            fighter_Move()
        End If
        fighter_Draw()
    End If
End Sub

Public Sub fighter_Move() '自機の移動フェーズを行う
    Call oFighter.MoveEx()
End Sub

Public Sub fighter_Draw() '自機の描画フェーズを行う
    Dim vX As Double
    Dim vY As Double
    Dim vS As Double
    If (fighter_Exists()) Then
        ' While invincible, the ship and its hit marker are drawn only when the background time is
        ' even, so it blinks every other frame; background_TimeCountUp advances that time once per
        ' GameMain.
        If (fighter_Invinsible()) Then  '無敵状態の場合は点滅させる
            If (background_GetNowTime() Mod 2 = 0) Then
                Call oFighter.Draw() 'オブジェクトの表示処理
                If (sConfig.showHit) Then '判定位置表示切り替え
                    ' The hit marker is a blue circle of radius 3 at the ship's centre; for
                    ' example, X=100 and W=32 give vX=116.
                    vX = fighter_GetX() + fighter_GetW() / 2
                    vY = fighter_GetY() + fighter_GetH() / 2
                    vS = 3
                    Call CircleDraw(vX, vY, vS, dGetColor(0, 0, 255))
                End If
            End If
        Else
            Call oFighter.Draw() 'オブジェクトの表示処理
            If (sConfig.showHit) Then '判定位置表示切り替え
                vX = fighter_GetX() + fighter_GetW() / 2
                vY = fighter_GetY() + fighter_GetH() / 2
                vS = 3
                Call CircleDraw(vX, vY, vS, dGetColor(0, 0, 255))
            End If
        End If
    End If
End Sub

Public Sub fighter_Damage() '自機がダメージを受けた場合の処理を行う
    ' When IsKill is set, the ship is released here, so every later accessor returns its fallback
    ' value.
    Call oFighter.Damage()
    If (oFighter.IsKill) Then
        Call sound_SEPlay(SE_CRASH1)
        ' Fifty particles burst from the ship's centre, which is read before the reference is
        ' dropped.
        Call perticle_PerticlesCreate(oFighter.X + oFighter.Width / 2, oFighter.Y + oFighter.Height / 2, 50)
        oFighter = Nothing
        ' Starts the countdown handled in fighter_Main.
        vOutCnt = 128
    Else
        Call sound_SEPlay(SE_DAMAGE)
    End If
End Sub

Public Function fighter_Exists() As Boolean '自機のインスタンスが存在するかを返す
    If (Not oFighter Is Nothing) Then
        fighter_Exists = True
    Else
        fighter_Exists = False
    End If
End Function

Public Function fighter_Invinsible() As Boolean '自機の無敵状態を返す
    If (fighter_Exists()) Then
         fighter_Invinsible = oFighter.IsInvinsible
    Else
         fighter_Invinsible = False
    End If
End Function

Public Function fighter_GetX() As Double '自機のX座標を返す
    If (fighter_Exists()) Then
         fighter_GetX = oFighter.X
    Else
         ' shot_Create and laser_Create build their start positions from these values, so they
         ' give meaningful positions only while the ship exists.
         fighter_GetX = -1 '存在していないときの座標値は画面から外れた-1で
    End If
End Function

Public Function fighter_GetY() As Double '自機のY座標を返す
    If (fighter_Exists()) Then
         fighter_GetY = oFighter.Y
    Else
         fighter_GetY = -1 '存在していないときの座標値は画面から外れた-1で
    End If
End Function

Public Function fighter_GetW() As Double '自機の幅を返す
    If (fighter_Exists()) Then
         fighter_GetW = oFighter.Width
    Else
         fighter_GetW = -1 '存在していないときの座標値は画面から外れた-1で
    End If
End Function

Public Function fighter_GetH() As Double '自機の高さを返す
    If (fighter_Exists()) Then
         fighter_GetH = oFighter.Height
    Else
         fighter_GetH = -1 '存在していないときの座標値は画面から外れた-1で
    End If
End Function

Public Function fighter_GetHP() As Integer 'HPを返す
    If (fighter_Exists()) Then
        fighter_GetHP = oFighter.HP
    Else
        fighter_GetHP = 0
    End If
End Function

Public Sub fighter_DrawInfo() 'ステータス情報を表示する
    Call fighter_DrawHP() 'HP表示を行う
    Call fighter_DrawGadge() 'チャージ率表示を行う
End Sub

Public Sub fighter_DrawHP() '残りHP表示を行う
    Dim vX As Integer
    Dim vY As Integer
    Dim vW As Integer
    Dim vNum As Integer
    Dim r As Integer
    
    '表示座標を設定する
    vX = 472 '右端の座標
    ' The caption sits at a fixed x of 472. The HP icons start at 635-75 = 560 and step 15 px to
    ' the right, so HP 3 places them at 560, 575 and 590.
    Call ImgDraw(vX, 440, hndShieldCap, True)
    vW = 635
    vW -= 75
    
    If (fighter_Exists()) Then
        vNum = oFighter.HP
    Else
        vNum = 0
    End If
    ' With no ship, or with zero HP, only the caption is drawn.
    If (vNum > 0) Then
        vX = vW
        For r = 1 To vNum
            Call ImgDraw(vX, 443, hndHP, True)
            vX += 15
        Next
    End If
End Sub

Public Sub fighter_DrawGadge() 'チャージゲージを表示する
    Dim clrWhite As UInteger
    Dim clrBlue As UInteger
    Dim ssX As Integer
    Dim ssY As Integer
    Dim ssX2 As Integer
    Dim ssY2 As Integer
    Dim ssVal As Integer
    Dim ssLev As Integer
    
    clrWhite = dGetColor(255, 255, 255)
    clrBlue = dGetColor(0, 0, 255)
    
    ssX = 15
    ssY = 447
    ssX2 = 280
    ssY2 = 457
    ' A white box spanning x 15 to 280 is drawn first. A blue box is then drawn over it, with its
    ' right edge scaled from Charge out of 1000; for example, Charge 500 gives CInt(500/1000*280)
    ' = 140.
    Call BoxDraw(ssX, ssY, ssX2, ssY2, clrWhite, 1)
    If (fighter_Exists()) Then
        ssVal = oFighter.Charge
        ssLev = oFighter.ChargeLev
    Else
        ssVal = 0
        ssLev = 0
    End If
    ssX2 = CInt(ssVal / 1000 * 280)
    Call BoxDraw(ssX, ssY, ssX2, ssY2, clrBlue, 1)
    '-レベル表示
    Call NumDraw(285, 440, ssLev, 1)
End Sub

Public Sub fighter_ResetShot() 'ショットフラグをリセットする
    ' The reset and get calls for the shot and laser flags do nothing, or return False, when the
    ' ship is gone, so callers can poll them without checking fighter_Exists first.
    If (fighter_Exists()) Then
        oFighter.ShotFlag = False
    End If
End Sub

Public Function fighter_GetShotFlag() As Boolean 'ショットフラグの状態を返す
    If (fighter_Exists()) Then
        fighter_GetShotFlag = oFighter.ShotFlag
    Else
        fighter_GetShotFlag = False
    End If
End Function

Public Sub fighter_ResetLaser() 'レーザーフラグをリセットする
    If (fighter_Exists()) Then
        oFighter.LaserFlag = False
    End If
End Sub

Public Function fighter_GetLaserFlag() As Boolean 'レーザーフラグの状態を返す
    If (fighter_Exists()) Then
        fighter_GetLaserFlag = oFighter.LaserFlag
    Else
        fighter_GetLaserFlag = False
    End If
End Function

End Module
