''' <summary>
''' Checks ship movement, the stage's enemy timetable and the random helpers by driving frames and
''' reading positions, or by sampling Rnd and RandAng.
''' </summary>
Public Class ShipAndEnemyTests

    <Fact>
    Public Sub ArrowsMoveTheShipInsideThePlayArea()
        NewPlay()
        Press(Keys.Right, True)
        Frames(1)
        Assert.Equal(4.0, fighter_GetX(), 6)
        Press(Keys.Down, True)
        Frames(1)
        ' Diagonal moves keep speed 4: each axis gets 4/√2 ≈ 2.83 px.
        Assert.Equal(4 + 4 / Math.Sqrt(2), fighter_GetX(), 6)
        Assert.Equal(224 + 4 / Math.Sqrt(2), fighter_GetY(), 6)
        Press(Keys.Down, False)
        Frames(200)
        Assert.Equal(608.0, fighter_GetX(), 6)
    End Sub

    <Fact>
    Public Sub Stage1SendsEnemiesFromTheRight()
        NewPlay(0)
        Frames(1)
        ' Frame 0 pops a small enemy at x 608, moved 4 px left since, and a group.
        Assert.Equal(EnemyClasses.SMALL, enemy_GetClass(0))
        Assert.Equal(604.0, enemy_GetX(0))
        Assert.True(enemy_PoperExists(0))
        Frames(13)
        Assert.False(enemy_Exists(1))
        Frames(1)
        ' Enemy 1 is absent after 14 frames and at 604 after 15, so it pops 14 frames after the
        ' first; enemy 2 follows 15 later.
        Assert.Equal(604.0, enemy_GetX(1))
        Frames(15)
        Assert.Equal(604.0, enemy_GetX(2))
    End Sub

    <Fact>
    Public Sub RandomNumbersCoverTheirWholeRange()
        Dim vSeen(3) As Boolean
        Dim vAng As Double
        For r As Integer = 1 To 300
            vSeen(Rnd(2)) = True
            vAng = RandAng(32)
            Assert.InRange(vAng, -32.0, 32.0)
        Next
        ' Rnd(2) yields 0, 1 and 2 over 300 draws but never 3.
        Assert.Equal({True, True, True, False}, vSeen)
    End Sub

End Class
