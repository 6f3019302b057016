Imports System.Reflection
Imports DxLibDLL

' The modules of the game hold one play at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the game as Main does, one state at a time.
''' </summary>
Friend Module Play

    ''' <summary>
    ''' A new play as Main starts it (load, title, Start, stage 1), at frame pTime of the stage. From
    ''' 3300 to the boss at 3600 no enemy comes.
    ''' </summary>
    Public Sub NewPlay(Optional ByVal pTime As Integer = 3301)
        For Each vKey As Keys In {Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Z, Keys.X, Keys.Space}
            Press(vKey, False)
        Next
        ConfigLoad()
        ImageLoad()
        GameInit()
        Func = FUNC_TITLE
        Title()
        PlayInit()
        StageAt(pTime)
    End Sub

    Public Sub StageAt(ByVal pTime As Integer)
        StageInit()
        For r As Integer = 1 To pTime
            background_TimeCountUp()
        Next
        Func = FUNC_MAIN
    End Sub

    Public Sub Frames(ByVal pCount As Integer)
        For r As Integer = 1 To pCount
            GameMain()
        Next
    End Sub

    Public Sub Press(ByVal pKey As Keys, ByVal pDown As Boolean)
        DX.KeyChange(pKey, pDown)
    End Sub

    ''' <summary>
    ''' A private field of a module or object of the game, for what no getter shows.
    ''' </summary>
    Public Function Peek(ByVal pType As Type, ByVal pField As String, Optional ByVal pObject As Object = Nothing) As Object
        Return pType.GetField(pField, BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance).GetValue(pObject)
    End Function

End Module
