Option Explicit On

''' <summary>
''' One line of the stage-clear message, in white, centred across the screen for 180 frames.
''' </summary>
Public Class ClearMessage

    Private fY As Integer
    Private fMsg As String
    Private fTime As Integer '表示したフレーム数

    Private Const LIFE As Integer = 180

    Public Sub New(ByVal pY As Integer, ByVal pMsg As String)
        fY = pY
        fMsg = pMsg
        fTime = 0
    End Sub

    Public Sub Draw()
        Dim vW As Integer
        vW = dGetStringWidth(fMsg, dGetStringLength(fMsg))
        Call DrawText((SCREEN_W - vW) \ 2, fY, fMsg, dGetColor(255, 255, 255))
        fTime += 1
    End Sub

    Public ReadOnly Property BeErase As Boolean '消去状態を返す
        Get
            Return fTime >= LIFE
        End Get
    End Property

End Class
