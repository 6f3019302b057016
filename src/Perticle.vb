' Models one debris particle with fixed-point coordinates scaled by 100, so integer velocities can
' move it by fractions of a pixel. Move advances the position, changes the vertical speed and
' fades the brightness. It flags BeErase when the particle leaves the play area or goes dark. Draw
' renders the particle as a grey 5×5 box at its unscaled position.
Option Explicit On

Imports DAT_HOR.DxLibModule

Public Class Perticle

    Private fX As Integer 'X
    Private fY As Integer 'Y
    Private fVX As Integer 'x velo
    Private fVY As Integer 'y velo
    Private fG As Integer
    Private fBright As Integer
    Private fErase As Boolean

    '**************************************************************
    ' Constructor
    '--Param:IN:自機の左上X座標
    '--      :IN:自機の左上Y座標
    '**************************************************************
    Public Sub New(ByVal pX As Integer, pY As Integer)
        Call MyBase.New()
        ' Stored in hundredths of a pixel; for example, a start of 320 becomes 32000.
        fX = pX * 100
        fY = pY * 100
        fVX = Rnd(1000) - 500
        fVY = -Rnd(50)
        fG = Rnd(10)
        fBright = 255
        fErase = False
    End Sub

    '**************************************************************
    ' 移動処理
    '**************************************************************
    Public Sub Move()
        fX += fVX
        fY += fVY
        ' The area kept is x 0 to 640 and y 40 to 440, counting the box's 5 px size.
        If (fX / 100 < 0 Or fX / 100 + 5 > 640) Then
            fErase = True
        End If
        If (fY / 100 < 40 Or fY / 100 + 5 > 440) Then
            fErase = True
        End If
        ' fG is subtracted after the move, so it changes the vertical speed from the next frame
        ' on.
        fVY -= fG
        ' Starting from 255 and falling by two per frame, brightness reaches -1 on the 128th move,
        ' so no particle lives longer than 128 frames.
        fBright -= 2
        If (fBright <= 0) Then
            fErase = True
        End If
    End Sub

    '**************************************************************
    ' 表示処理
    '**************************************************************
    Public Sub Draw()
        Dim vX As Integer
        Dim vY As Integer
        Dim vClr As UInteger

        ' Dividing by 100 converts back to pixels, and the assignment rounds to Integer. Equal R,
        ' G and B give a grey that darkens as fBright drops.
        vX = fX / 100
        vY = fY / 100
        vClr = dGetColor(fBright, fBright, fBright)
        Call BoxDraw(vX, vY, vX + 5, vY + 5, vClr, 1)

    End Sub

    Public ReadOnly Property BeErase As Boolean 'パーティクルの消去状態を返す
        Get
            Return fErase
        End Get
    End Property

End Class
