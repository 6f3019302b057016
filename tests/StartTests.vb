''' <summary>
''' Checks start-up: reading the settings and leaving the title for a new play.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub ConfigLoadReadsTheSettings()
        ConfigLoad()
        Assert.Equal(1, WindowMode)
        Assert.Equal("DATHOR", sTitle)
        Assert.False(sConfig.showFPS)
        Assert.False(sConfig.showHit)
        Assert.Equal(1, sConfig.ShotButton)
        Assert.Equal(2, sConfig.LaserButton)
    End Sub

    <Fact>
    Public Sub StartOnTheTitleBeginsAPlay()
        NewPlay()
        Func = FUNC_TITLE
        Title()
        Assert.Equal(FUNC_TITLE, Func)
        Press(Keys.Space, True)
        ' Title stays put until Space is held, then moves to play init.
        Title()
        Assert.Equal(FUNC_PLAYINIT, Func)
    End Sub

End Class
