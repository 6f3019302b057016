' Loads every music track and sound effect at start-up into two handle tables and plays them by
' index. The MUSIC_ and SE_ constants are those indices, so their values must match the order of
' the file names in sound_SndLoad.
Option Explicit On

Module SoundModule

Private hndTitle As Integer
Private hndMain As Integer
Private hndBoss As Integer
Private hndGameOver As Integer

Public Const MUSIC_TITLE As Integer = 0
Public Const MUSIC_MAIN1 As Integer = 1
Public Const MUSIC_MAIN2 As Integer = 2
Public Const MUSIC_BOSS As Integer = 3
Public Const MUSIC_GAMEOVER As Integer = 4

Public Const SE_CRASH1 As Integer = 0
Public Const SE_CRASH2 As Integer = 1
Public Const SE_DAMAGE As Integer = 2
Public Const SE_SHOT As Integer = 3
Public Const SE_LASER As Integer = 4

''' <summary>
''' The index range is 0 to 4, matching the five constants in each group; a larger index throws.
''' </summary>
Private hndMusic(4) As Integer
Private hndSE(4) As Integer

Public Sub sound_SndLoad() '全てのサウンドファイルをローロードする
    Dim vM() As String
    Dim vSe() As String
    Dim r1 As Integer
    Dim r2 As Integer

    ReDim vM(4)
    ReDim vSe(4)

    vM(0) = "m\title.mp3"
    vM(1) = "m\BGM1.mp3"
    vM(2) = "m\BGM2.mp3"
    vM(3) = "m\BossBGM.mp3"
    vM(4) = "m\GameOver.mp3"

    vSe(0) = "m\crash1.mp3"
    vSe(1) = "m\crash2.mp3"
    vSe(2) = "m\shock.wav"
    vSe(3) = "m\shot.mp3"
    vSe(4) = "m\laser.mp3"

    ' Entry r of each name list fills entry r of its handle table, so vM(3) ends up in
    ' hndMusic(MUSIC_BOSS).
    For r1 = 0 To 4
        hndMusic(r1) = SndLoad(vM(r1))
    Next

    For r2 = 0 To 4
        hndSE(r2) = SndLoad(vSe(r2))
    Next

End Sub

Public Sub sound_MusicPlay(ByVal pNo As Integer) 'サウンドの再生を行う
    ' Music is played with mode 3 and effects with mode 1; only music has a stop routine.
    Call SndPlay(hndMusic(pNo), 3)
End Sub

Public Sub sound_MusicStop(ByVal pNo As Integer) 'サウンドの停止を行う
    Call SndStop(hndMusic(pNo))
End Sub

Public Sub sound_SEPlay(ByVal pNo As Integer) 'サウンドの再生を行う
    Call SndPlay(hndSE(pNo), 1)
End Sub

End Module
