Option Explicit On

Imports DAT_HOR.DxLibModule

Public Class Ballet
    Inherits Sprite

    Private fVX As Double 'X方向の速度
    Private fVY As Double 'Y方向の速度
    Private Const SPEED As Integer = 3

    ''' <summary>
    ''' A bullet centred on (pX, pY). AIM_AIMING heads for the ship and AIM_RADIAN flies at pAngle.
    ''' pShift adds 0 to 2 px a frame to the speed, so that a volley spreads out.
    ''' </summary>
    Public Sub New(ByVal pX As Double, ByVal pY As Double, ByVal pType As Integer, ByVal pAngle As Double, ByVal pShift As Boolean)
        Dim vSpeed As Double
        Handle = ballet_GetHandle(pType)
        X = pX - Width / 2
        Y = pY - Height / 2
        If (pType = AIM_AIMING) Then
            pAngle = DxAtan2(pX, pY)
        End If
        vSpeed = SPEED
        If (pShift) Then
            vSpeed += Rnd(2)
        End If
        fVX = dCos(pAngle) * vSpeed
        fVY = dSin(pAngle) * vSpeed
        Revise = DFALSE
    End Sub

    Public Sub MoveEx() '速度に従って移動する
        Call Move(fVX, fVY)
    End Sub

End Class
