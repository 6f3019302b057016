Option Explicit On

''' <summary>
''' The charged laser, from the ship's nose across the screen. It lasts 60 frames.
''' </summary>
Public Class Laser
    Inherits Sprite

    Private fTime As Integer '表示したフレーム数

    Private Const LIFE As Integer = 60

    Public Sub New(ByVal pX As Integer, ByVal pY As Integer, ByVal pLev As Integer)
        Handle = laser_GetHandle(pLev)
        X = pX
        Y = pY
        fTime = 0
    End Sub

    Public Sub DrawEx() '表示してフレームを数える
        Call Draw()
        fTime += 1
    End Sub

    Public ReadOnly Property BeErase As Boolean '消去状態を返す
        Get
            Return fTime >= LIFE
        End Get
    End Property

End Class
