''' <summary>
''' Checks how shots, the charged laser and enemy bullets deal damage: each test starts a play,
''' places targets directly, holds keys and steps frames, then reads hit points and score.
''' </summary>
Public Class HitTests

    <Fact>
    Public Sub ShotsDestroyASmallEnemy()
        NewPlay()
        Dim vEn As Integer = enemy_Create(0, 0, False, 200, 220)
        Press(Keys.Z, True)
        Frames(15)
        Assert.True(shot_Exists(2))
        Assert.False(shot_Exists(3))
        Assert.Equal(6, enemy_GetHP(vEn))
        ' The next three come 15 frames later, as the first straight shot hits.
        Frames(1)
        Assert.True(shot_Exists(5))
        Assert.False(shot_Exists(0))
        ' Shot 0 is gone and the enemy lost 3 of its 6 hit points, so each shot takes 3.
        Assert.Equal(3, enemy_GetHP(vEn))
        Frames(14)
        ' A second hit brings 3 to 0: the enemy goes, scoring 100 and leaving a particle.
        Assert.False(enemy_Exists(vEn))
        Assert.Equal(100, GetStageScore())
        Assert.True(perticle_Exists(0))
    End Sub

    <Fact>
    Public Sub TheBossTakesOneFromEachShot()
        NewPlay()
        Dim vBoss As Integer = enemy_Create(EnemyType.BOSS_A, MoveType.BOSS, False, 100, 115)
        Press(Keys.Z, True)
        Frames(1)
        Press(Keys.Z, False)
        Frames(20)
        Assert.False(shot_Exists(0) Or shot_Exists(1) Or shot_Exists(2))
        Assert.Equal(147, enemy_GetHP(vBoss))
    End Sub

    <Fact>
    Public Sub TheChargedLaserHoldsTheShipAndDoublesTheScore()
        NewPlay()
        Frames(100)
        For Each vY As Integer In {150, 200, 250}
            enemy_Create(0, 0, False, 400, vY)
        Next
        Press(Keys.X, True)
        Press(Keys.Right, True)
        Frames(1)
        Press(Keys.X, False)
        Assert.Equal(180.0, laser_GetH())
        Dim vX As Double = fighter_GetX()
        Frames(58)
        Assert.True(laser_Exists())
        Frames(1)
        Assert.False(laser_Exists())
        ' Though Right was held, the ship stayed put; the three kills score 100, 200 and 400, each
        ' double the last.
        Assert.Equal(vX, fighter_GetX())
        Assert.Equal(100 + 200 + 400, GetStageScore())
    End Sub

    <Fact>
    Public Sub EnemyBulletsWearDownTheShield()
        NewPlay()
        ' The ship's centre is at (16, 240): an aimed bullet from (216, 400) heads 200 left, 160 up.
        ballet_Create(216, 400, AIM_AIMING, 0, False)
        Frames(1)
        ' Each frame moves the bullet 3 px toward the ship: 200 and 160 over √64000 ≈ 252.98 give
        ' about −2.37 and −1.90.
        Assert.Equal(-3 * 200 / Math.Sqrt(200 ^ 2 + 160 ^ 2), ballet_GetX(0) - 212, 6)
        Assert.Equal(-3 * 160 / Math.Sqrt(200 ^ 2 + 160 ^ 2), ballet_GetY(0) - 396, 6)
        ballet_Clear(True)

        ballet_Create(16, 240, AIM_RADIAN, 0, False)
        Frames(1)
        Assert.Equal(4, fighter_GetHP())
        Assert.True(fighter_Invinsible())
        Frames(58)
        ballet_Create(16, 240, AIM_RADIAN, 0, False)
        Frames(1)
        Assert.Equal(4, fighter_GetHP())
        ballet_Clear(True)
        ' The hit at 59 frames did nothing; one a frame later takes a hit point.
        ballet_Create(16, 240, AIM_RADIAN, 0, False)
        Frames(1)
        Assert.Equal(3, fighter_GetHP())
    End Sub

End Class
