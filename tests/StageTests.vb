''' <summary>
''' Follows a play to the end of a stage and of the game: the boss fight, Clear with its bonuses and
''' stage count, and game over back to the title.
''' </summary>
Public Class StageTests

    <Fact>
    Public Sub KillingTheBossClearsTheStageWithItsBonuses()
        NewPlay()
        msg_Clear()
        Press(Keys.Z, True)
        Frames(1)
        Press(Keys.Z, False)
        Frames(299)
        Assert.True(BossIsEntry())
        ' A large enemy left over from before the boss falls, and the fight goes on.
        enemy_Damage(enemy_Create(EnemyType.BIG_ZAKO_S, MoveType.BigZako1, False, 300, 100), 20)
        ' Bullets are cleared each frame so the ship stays whole; 180 frames after the big enemy
        ' falls, play goes on.
        For r As Integer = 1 To 180
            ballet_Clear(True)
            Frames(1)
        Next
        Assert.Equal(FUNC_MAIN, Func)
        enemy_Damage(0, 150)
        ' The boss's first volley is taken away, so that the ship stays whole.
        ballet_Clear(True)
        Frames(179)
        Assert.Equal(FUNC_MAIN, Func)
        Frames(1)
        ' The stage ends exactly 180 frames after the 150 damage to enemy 0.
        Assert.Equal(FUNC_CLEAR, Func)

        Clear()
        Assert.Equal(FUNC_STAGEINIT, Func)
        Assert.Equal(2, background_GetNowStage())
        Assert.Equal(1, background_GetDiff())
        ' The total adds a shield bonus of 5 × 15000; the clear messages show no laser bonus.
        Assert.Equal(1000 + 5000 + 5 * 15000, GetStageScore())
        Dim vMsg As Object() = Peek(GetType(MessageModule), "oMsg")
        Assert.Equal({"STAGE 1 CLEAR!", "ONLY LASER BONUS:000000pts.", "SHIELD BONUS:5x15000=075000", "STAGE SCORE:081000pts.", "Let's Try Next Stage!"},
                     Array.ConvertAll(vMsg.Take(5).ToArray(), Function(o) CStr(Peek(GetType(ClearMessage), "fMsg", o))))
        ' Clear also resets the shot flag.
        Assert.False(fighter_GetShotFlag())

        ' Stage 2: the laser alone pays 50000 more, and the next stage counts afresh.
        StageAt(3301)
        Frames(100)
        Press(Keys.X, True)
        Frames(1)
        Press(Keys.X, False)
        Dim vScore As Long = GetStageScore()
        Clear()
        Assert.Equal(50000 + 5 * 15000, GetStageScore() - vScore)
        vScore = GetStageScore()
        Clear()
        Assert.Equal(5 * 15000, GetStageScore() - vScore)
        Clear()
        Clear()
        ' Four more Clears take stage 2 to 6 and difficulty 1 to 4.
        Assert.Equal(6, background_GetNowStage())
        Assert.Equal(4, background_GetDiff())
    End Sub

    <Fact>
    Public Sub FiveHitsEndThePlayAndKeepTheHighScore()
        NewPlay()
        score_GainScore(160000, False)
        For r As Integer = 1 To 5
            fighter_Damage()
        Next
        Assert.False(fighter_Exists())
        ' After five hits the ship is gone; fading is on by frame 128, and game over begins on
        ' frame 179, when fading stops.
        Frames(128)
        Assert.True(IsFade())
        Frames(50)
        Assert.Equal(FUNC_MAIN, Func)
        Frames(1)
        Assert.Equal(FUNC_GAMEOVER, Func)
        Assert.False(IsFade())
        For r As Integer = 1 To 180
            GameOver()
        Next
        Assert.Equal(FUNC_TITLE, Func)
        Title()
        ' Title resets the score to 0 but keeps 160000 as the high score.
        Assert.Equal(0L, Peek(GetType(scoreModule), "vScore"))
        Assert.Equal(160000L, Peek(GetType(scoreModule), "vHiscore"))
    End Sub

End Class
