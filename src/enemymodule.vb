''' <summary>
''' Spawns, moves, draws and removes the stage's enemies according to the background timer. On each
''' call, enemy_Main adds spawners, random small enemies, big enemies and the boss at set times,
''' then lets the spawners pop, moves the enemies (erasing any that leave) and draws them. Enemies
''' and spawners sit in fixed slot arrays where Nothing marks a free slot, and a creation request is
''' dropped when no slot is free. enemy_Damage handles kills, and the boss kill starts a countdown
''' in enemy_Main that ends by setting Func. The boss's slot id and entry flag are shared with the
''' HP bar and BossIsEntry.
''' </summary>
Friend Module EnemyModule
    Public Const ENEMIES_MAX As Integer = 100
    Public Const POPERS_MAX As Integer = 50

    ''' <summary>
    ''' Seven images indexed by enemy type; types passed to enemy_GetHandle must be 0 to 6.
    ''' </summary>
    Private hndEnemy(6) As Integer 'いろいろ
    ''' <summary>
    ''' All loops use only indices 0 to ENEMIES_MAX - 1.
    ''' </summary>
    Private oEnemy(ENEMIES_MAX) As Enemy
    ''' <summary>
    ''' Spawner slots, used like oEnemy: the bound gives 51 elements, but the loops use only 0 to
    ''' 49.
    ''' </summary>
    Private oPoper(POPERS_MAX) As ZakoPoper
    ''' <summary>
    ''' Set when the boss is popped and cleared only by BossEntry_Reset, so a kill starts the clear
    ''' countdown only in between.
    ''' </summary>
    Private vBossEntryFlag As Boolean
    ''' <summary>
    ''' Boss slot from enemy_Create, or -1 if there was no room. Both enemy_Damage and the HP bar
    ''' read it.
    ''' </summary>
    Private vBossID As Integer
    ''' <summary>
    ''' Frames left before the clear state. 0 means no countdown is running.
    ''' </summary>
    Private vClearTime As Integer

    Public Sub enemy_LoadImage()

        ' The index order here fixes the type numbers that callers pass to enemy_GetHandle.
        hndEnemy(0) = ImgLoad("m\enemy1.png")
        hndEnemy(1) = ImgLoad("m\enemy2.png")
        hndEnemy(2) = ImgLoad("m\enemy3.png")
        hndEnemy(3) = ImgLoad("m\enemy_b1.png")
        hndEnemy(4) = ImgLoad("m\enemy_b2.png")
        hndEnemy(5) = ImgLoad("m\boss1.png")
        hndEnemy(6) = ImgLoad("m\boss2.png")

    End Sub

    ''' <summary>
    ''' With no As clause the handle comes back as Object.
    ''' </summary>
    Public Function enemy_GetHandle(pType As Integer)

        Return hndEnemy(pType)

    End Function

    Public Sub enemy_Main()

        'ザコ
        If background_GetNowTime() < 3300 And background_GetNowTime() Mod 200 = 0 Then
            ' A spawner starts every 200 ticks from 0 to 3200, which is 17 in all if the timer
            ' reaches each value.
            enemy_CreatePoper()
        End If

        ' Both checks read the same time, so at 1400 and 2800 (multiples of both 200 and 70) a
        ' spawner and a random enemy start in the same call.
        If background_GetNowTime() < 3300 And background_GetNowTime() Mod 70 = 0 Then
            enemy_RandomPop()
        End If

        '大型ザコ
        If background_GetNowTime() = 1000 Or background_GetNowTime() = 2000 Then
            ' Equality tests: big enemies appear only if the timer lands exactly on 1000 and 2000.
            enemy_PopBigZako()
        End If

        'ボス
        If background_GetNowTime() = 3600 Then
            enemy_PopBoss()
        End If

        ' Spawners pop before movement, so a new enemy moves in the same call. Drawing comes last,
        ' so it shows updated positions and skips enemies erased for leaving.
        enemy_ZakoPop()
        enemy_Move()
        enemy_Draw()

        ' Counts down after the boss's kill, then sets Func to FUNC_CLEAR.
        If vClearTime > 0 Then
            vClearTime -= 1
            If vClearTime <= 0 Then
                ' The countdown set to 180 at the kill reaches zero after 180 calls, and Func is
                ' set on that call only.
                Func = FUNC_CLEAR
            End If
        End If

    End Sub

    Public Sub enemy_CreatePoper()

        Dim vId As Integer

        vId = enemy_GetPoperID()

        If vId <> -1 Then
            oPoper(vId) = New ZakoPoper()
        End If

    End Sub

    ''' <summary>
    ''' Each live spawner pops once per call and is freed as soon as it reports PopEnd.
    ''' </summary>
    Public Sub enemy_ZakoPop()

        For ii As Integer = 0 To POPERS_MAX - 1
            If enemy_PoperExists(ii) = True Then
                oPoper(ii).Pop()
                If oPoper(ii).PopEnd = True Then
                    enemy_PoperErase(ii)
                End If
            End If
        Next

    End Sub

    Public Sub enemy_RandomPop()

        ' The two arrays pair by index. vPopMax caps the index, so lower difficulty draws only
        ' from the first entries.
        Dim vMoveType() As Integer = New Integer() {0, 3, 5, 4}

        Dim vEnemyType() As Integer = New Integer() {0, 1, 2, 1}

        Dim vRand As Integer
        Dim vPopMax As Integer

        ' A difficulty that matches no case leaves vPopMax at 0, the EASYEST pool.
        Select Case background_GetDiff()
            Case Diff.EASYEST
                vPopMax = 0

            Case Diff.EASY
                vPopMax = 1

            Case Diff.NORMAL
                vPopMax = 2

            ' Every difficulty from HARD up uses all four entries.
            Case Is >= Diff.HARD
                vPopMax = 3
        End Select

        vRand = Rnd(vPopMax)
        ' Enemies enter at x 608 with y 40 plus Rnd(368). Rnd(1) passed through IntToBool decides
        ' whether the enemy may shoot. Index 3 gives enemy type 1 with move type 4.
        enemy_Create(vEnemyType(vRand), vMoveType(vRand), IntToBool(Rnd(1)), 608, 40 + Rnd(368))

    End Sub

    Public Sub enemy_PopBigZako()

        Dim vType As Integer
        Dim vMoveType As Integer

        ' Odd stages get the S variant with BigZako1 and even stages the L variant. The enemy can
        ' always shoot and enters at x 540.
        If background_GetNowStage() Mod 2 <> 0 Then
            vType = EnemyType.BIG_ZAKO_S
            vMoveType = MoveType.BigZako1
        Else
            vType = EnemyType.BIG_ZAKO_L
            vMoveType = MoveType.BigZako2
        End If

        enemy_Create(vType, vMoveType, True, 540, (40 + Rnd(300)))

    End Sub

    Public Sub enemy_PopBoss()

        Dim x As Double
        Dim y As Double
        ' Indexed by BossKind, so its values must be 0 or 1. For kind 0, x = 640 - 166 = 474 and y
        ' = 240 - 125 = 115.
        Dim vBX() As Double = New Double() {166, 250}
        Dim vBY() As Double = New Double() {250, 165}
        Dim vKind As Integer

        ' The stage tracks stop before the boss track starts.
        sound_MusicStop(MUSIC_MAIN1)
        sound_MusicStop(MUSIC_MAIN2)
        sound_MusicPlay(MUSIC_BOSS)

        If background_GetNowStage() Mod 2 <> 0 Then
            vKind = BossKind.STAGE1
        Else
            vKind = BossKind.STAGE2
        End If

        ' For kind 1, x = 640 - 250 = 390 and y = 240 - 165 / 2 = 157.5.
        x = 640 - vBX(vKind)
        y = 240 - vBY(vKind) / 2
        ' -1 if every slot is taken; the HP bar reads this id.
        vBossID = enemy_Create(EnemyType.BOSS_A + vKind, MoveType.BOSS, True, x, y)

        ' Set whether or not a slot was found.
        vBossEntryFlag = True

    End Sub

    ''' <summary>
    ''' Returns the new slot or -1. An enemy requested while every slot is full is dropped without
    ''' an error.
    ''' </summary>
    Public Function enemy_Create(pEType As Integer, pMType As Integer, pCanShot As Boolean, pX As Double, pY As Double) As Integer

        Dim vId As Integer

        vId = enemy_GetID()

        If vId <> -1 Then
            oEnemy(vId) = New Enemy(pEType, pMType, pCanShot, pX, pY)
        End If

        Return vId

    End Function

    Public Sub enemy_Move()


        For ii As Integer = 0 To ENEMIES_MAX - 1
            If enemy_Exists(ii) = True Then
                oEnemy(ii).MoveMain()
                ' The enemy is erased on the same call that Out equals DTRUE, so enemy_Draw never
                ' draws it that frame.
                If oEnemy(ii).Out = DTRUE Then
                    enemy_Erase(ii)
                End If
            End If
        Next

    End Sub

    Public Sub enemy_Draw()

        For ii As Integer = 0 To ENEMIES_MAX - 1
            If enemy_Exists(ii) = True Then
                oEnemy(ii).Draw()
            End If
        Next

    End Sub

    Public Sub enemy_Erase(pId As Integer)

        ' A cleared slot can be reused by enemy_GetID, and the getters then return -1 (HP returns
        ' 0).
        oEnemy(pId) = Nothing

    End Sub

    Public Sub enemy_Clear()

        For ii As Integer = 0 To ENEMIES_MAX - 1
            enemy_Erase(ii)
        Next

    End Sub

    Public Function enemy_Exists(pId As Integer) As Boolean

        If oEnemy(pId) IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub enemy_Damage(pEn As Integer, pDam As Integer)

        ' Particles and score by enemy class, 0 to 2.
        Dim vPerticles() As Integer = New Integer() {50, 100, 300}
        Dim vScore() As Integer = New Integer() {100, 1000, 5000}
        Dim vX As Integer
        Dim vY As Integer

        ' pEn must hold an enemy, because calling Damage on Nothing throws a
        ' NullReferenceException.
        oEnemy(pEn).Damage(pDam)

        ' Class and position are read before enemy_Erase, because the getters return -1 once the
        ' slot is empty.
        If oEnemy(pEn).IsKill = True Then
            ' Classes up to MIDDLE get the small explosion.
            If enemy_GetClass(pEn) <= EnemyClasses.MIDDLE Then
                sound_SEPlay(SEKind.SMALL_EXPLOSION)
            Else
                sound_SEPlay(SEKind.LARGE_EXPLOSION)
            End If
            ' The flag to score_GainScore is True only when the killing damage was exactly 1.
            If pDam = 1 Then        'pDam ボスの場合,レーザーの場合は 1 にする
                ' The class indexes both tables, so class 1 gives 1000 points and 100 particles.
                score_GainScore(vScore(enemy_GetClass(pEn)), True)
            Else
                score_GainScore(vScore(enemy_GetClass(pEn)), False)
            End If
            ' Particles start at the centre. x 100 with width 64 gives 132, and CInt rounds halves
            ' to even.
            vX = CInt(enemy_GetX(pEn) + enemy_GetW(pEn) / 2)
            vY = CInt(enemy_GetY(pEn) + enemy_GetH(pEn) / 2)

            perticle_PerticlesCreate(vX, vY, vPerticles(enemy_GetClass(pEn)))

            enemy_Erase(pEn)

            ' The boss's kill starts the 180-frame countdown.
            If vBossEntryFlag = True And pEn = vBossID Then
                vClearTime = 180
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the first empty slot, or -1 when full; callers must check.
    ''' </summary>
    Public Function enemy_GetID() As Integer

        Dim vId As Integer = -1

        For ii As Integer = 0 To ENEMIES_MAX - 1
            If enemy_Exists(ii) = False Then
                vId = ii
                Exit For
            End If
        Next

        Return vId

    End Function

    Public Function enemy_GetX(pid As Integer) As Double

        ' Returns -1 for an empty slot. The other getters below use the same sentinel, except
        ' enemy_GetHP.
        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).X
        Else
            Return -1
        End If

    End Function

    Public Function enemy_GetY(pid As Integer) As Double

        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).Y
        Else
            Return -1
        End If

    End Function

    Public Function enemy_GetW(pid As Integer) As Double

        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).Width
        Else
            Return -1
        End If

    End Function

    Public Function enemy_GetH(pid As Integer) As Double

        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).Height
        Else
            Return -1
        End If

    End Function

    Public Function enemy_GetClass(pid As Integer) As Integer

        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).EnemyClass
        Else
            Return -1
        End If

    End Function

    Public Function enemy_GetHP(pid As Integer) As Integer

        If enemy_Exists(pid) = True Then
            Return oEnemy(pid).HP
        Else
            ' An empty slot reads as 0 HP, so the boss bar shows empty once the boss is erased.
            Return 0
        End If

    End Function

    Public Sub BossEntry_Reset()

        ' Only place that clears the flag, so BossIsEntry stays True after the boss dies until
        ' this is called.
        vBossEntryFlag = False

    End Sub

    Public Function BossIsEntry() As Boolean

        Return vBossEntryFlag

    End Function

    Public Sub enemy_PoperErase(pid As Integer)

        oPoper(pid) = Nothing

    End Sub

    Public Sub enemy_PoperClear()

        For ii As Integer = 0 To POPERS_MAX - 1
            enemy_PoperErase(ii)
        Next

    End Sub

    Public Function enemy_PoperExists(pid As Integer) As Boolean

        If oPoper(pid) IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same first-free search as enemy_GetID, over the spawner slots.
    ''' </summary>
    Public Function enemy_GetPoperID() As Integer

        Dim vId As Integer = -1

        For ii As Integer = 0 To POPERS_MAX - 1
            If enemy_PoperExists(ii) = False Then
                vId = ii
                Exit For
            End If
        Next

        Return vId

    End Function

    Public Sub enemy_DrawBossHP()

        Dim vStartX As Integer
        Dim vStartY As Integer
        Dim vFineColor As UInteger
        Dim vBaseColor As UInteger
        ' Full bar width in pixels, so the bar spans x 10 to 630.
        Const vHPOnBaseX As Integer = 620

        vFineColor = dGetColor(255, 255, 255)
        vBaseColor = dGetColor(255, 0, 0)

        vStartX = 10
        vStartY = 5
        ' The white full-width box is drawn first, then red over it for the remaining HP.
        BoxDraw(vStartX, vStartY, vStartX + vHPOnBaseX, vStartY + 15, vFineColor, 1)
        ' Width is HP / 150 * 620, so 75 HP gives 310 pixels.
        BoxDraw(vStartX, vStartY, vStartX + CInt(enemy_GetHP(vBossID) / 150 * vHPOnBaseX), vStartY + 15, vBaseColor, 1)

    End Sub

End Module
