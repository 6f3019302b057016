' Runs the game as a single frame loop driven by the shared Func state value. Each pass updates
' frame timing, clears the back buffer, runs the handler for the current state, flips the buffer,
' checks for quit and waits out the frame. The states lead from one-time loading to the title,
' then to play start, stage setup and the main phase. From the main phase the game moves on to the
' next stage through Clear, or to game over and back to the title. Handlers change state by
' assigning Func, and the new state's handler runs on the next pass.
Option Explicit On

Module MainModule

Private oFPS As FPSControl.FPSCtrl

Public Sub Main()

        Form1.Hide()

        oFPS = New FPSControl.FPSCtrl(60, 60)
        ConfigLoad()
        DxInit()
        Func = FUNC_INIT

        Do
            ' フレームレート制御
            Call oFPS.Update()
            ' Clearing every frame means each handler redraws the whole screen.
            Call DxLibDLL.DX.ClearDrawScreen()

            Select Case Func
            Case FUNC_QUIT
                Exit Do
            Case FUNC_INIT
                ' Runs once per program start, so the high score is reset only here and survives
                ' each return to the title.
                Call ImageLoad()
                Call GameInit()
                Call sound_MusicPlay(MUSIC_TITLE)
                Func = FUNC_TITLE
            Case FUNC_TITLE
                ' Stays in this state until scene_Title sees Start and sets FUNC_PLAYINIT.
                Call Title()
            Case FUNC_PLAYINIT
                Call PlayInit()
                ' The ship is created only at play start, not per stage, so its HP carries over
                ' between stages.
                Func = FUNC_STAGEINIT
            Case FUNC_STAGEINIT
                Call StageInit()
                Call sound_MusicStop(MUSIC_TITLE)
                ' Odd stages play MAIN1 and even stages play MAIN2; for example, stage 3 gives 3
                ' Mod 2 = 1 and picks MAIN1.
                If (background_GetNowStage() Mod 2) <> 0 Then
                    Call sound_MusicPlay(MUSIC_MAIN1)
                Else
                    Call sound_MusicPlay(MUSIC_MAIN2)

                End If
                Func = FUNC_MAIN
            Case FUNC_MAIN
                Call GameMain()
            Case FUNC_CLEAR
                Call Clear()
            Case FUNC_GAMEOVER
                Call GameOver()
            End Select

            '裏画面を表画面に反映
            Call DxLibDLL.DX.ScreenFlip()

            ' The quit check runs after the flip, so the last frame is shown before the loop ends.
            If CheckQuit() = 1 Then Exit Do
            ' FPSの表示
            If (sConfig.showFPS) Then
                Call DxLibDLL.DX.SetWindowText(sTitle & "(FPS:" & Format(oFPS.FPS, "00.0") & ")")
            End If
            Call oFPS.Wait()
        Loop

        ' Shuts the library down before End terminates the process.
        Call DxLibDLL.DX.DxLib_End()
        End

    End Sub

    Public Sub DxInit() ' DXライブラリ関連の初期化処理を行う 
        Call DxLibDLL.DX.ChangeWindowMode(WindowMode) 'ウインドウモード
        Call DxLibDLL.DX.SetWindowText(sTitle) 'ウインドウのタイトルをセット
        Call DxLibDLL.DX.DxLib_Init()
        ' Drawing targets the back buffer, which ScreenFlip shows each frame.
        Call DxLibDLL.DX.SetDrawScreen(DxLibDLL.DX.DX_SCREEN_BACK)
    End Sub

    Public Sub ImageLoad() 'イメージファイルを読込む
        Call sound_SndLoad()
        Call score_LoadCaption()
        Call scene_LoadImage()
        Call shot_LoadImage()
        Call laser_LoadImage()
        Call enemy_LoadImage()
        Call ballet_LoadImage()
        Call background_LoadImage()
        Call fighter_LoadImageHP()

        ' Splits the strip into ten NUM_WIDTH by NUM_HEIGHT images, laid out ten across in one
        ' row, and stores their handles in aHndNum.
        Call DxLibDLL.DX.LoadDivGraph("m\num-cap.png", 10, 10, 1, NUM_WIDTH, NUM_HEIGHT, aHndNum)

    End Sub

    Public Sub GameInit() 'ゲーム全体初期化処理を行う
        Call score_ResetHiscore()
    End Sub

    Public Sub Title() 'タイトル表示フェーズを行う
        ' Runs every frame on the title, so the background and score are reset continually until
        ' play starts.
        Call background_Init()
        Call score_DrawScore_New()
        Call score_ResetScore()
        Call scene_Title()
    End Sub

    Public Sub PlayInit() 'プレイ開始初期化フェーズを行う
        Call fighter_Create()
    End Sub

    Public Sub StageInit() 'ステージ開始初期化フェーズを行う
        Call background_StageInit()
        Call score_ClearStageScore()
        Call shot_Clear()
        Call enemy_PoperClear()
        Call enemy_Clear()
        Call ballet_Clear(True)
        ' Through laser_Erase this also resets the score rate.
        Call laser_Erase()
        Call perticle_Clear()

        Call BossEntry_Reset()
    End Sub

    Public Sub GameMain() 'ゲームメインフェーズを行う
        Dim b As Boolean

        ' After the kill countdown in fighter_Main calls SetFade, FadeOut runs each frame until it
        ' returns True. At that point all stage and boss music stops and the game-over phase
        ' starts with its 180-frame timer. The play processing below keeps running during the
        ' fade.
        If (IsFade() = True) Then
            b = FadeOut()
            If (b = True) Then
                'ゲームオーバーのためBGMを止める
                Call sound_MusicStop(MUSIC_MAIN1)
                Call sound_MusicStop(MUSIC_MAIN2)
                Call sound_MusicStop(MUSIC_BOSS)
                'ゲームオーバー曲をならす
                Call sound_MusicPlay(MUSIC_GAMEOVER)
                Call scene_SetGameOverTime()
                Func = FUNC_GAMEOVER
            End If
        End If

        If (BossIsEntry()) Then 'ボス戦の時はボスの残りHPゲージを表示
            Call enemy_DrawBossHP()
        Else
            Call score_DrawScore_New() 'スコアを表示
        End If

        Call background_Main() 'バックグラウンドを表示

        Call msg_Draw() '表示されているメッセージを表示
        Call fighter_DrawInfo() '自機ステータス表示
        '---自機の処理を行う
        Call fighter_Main() 'フェーズを行う
        Call shot_Main() 'シューターを制御する
        Call laser_Main() 'レーザーを表示する
        Call enemy_Main() '敵機を制御する
        Call ballet_Main() '弾を制御する
        Call perticle_Main() 'パーティクル（残骸）を制御する

        '判定を行う
        Call hitcheck_Main()
        '時間をカウントアップする
        Call background_TimeCountUp()
    End Sub

    Public Sub Clear() 'クリア表示を行う
        Call sound_MusicStop(MUSIC_BOSS)
        ' Clear lasts a single pass: it advances the stage and hands straight over to stage setup.
        Call background_GoNextStage()
        Func = FUNC_STAGEINIT
    End Sub

    Public Sub GameOver() 'ゲームオーバー表示を行う
        Call dSetDrawBright(255)
        Call scene_GameOver()
    End Sub

    Public Function CheckQuit() As Integer 'QUIT判定を行う
        ' ProcessMessage returns -1 when the window is closed or an error occurs.
        If (DxLibDLL.DX.ProcessMessage() = -1) Or (DxLibDLL.DX.CheckHitKey(DxLibDLL.DX.KEY_INPUT_ESCAPE) = 1) Then
            CheckQuit = 1
        Else
            CheckQuit = 0
        End If

    End Function

End Module
