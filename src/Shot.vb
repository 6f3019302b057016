' Defines a player bullet as a Sprite that moves with a fixed velocity set at creation. The
' constructor picks the image and attack power from pType and splits SPEED into X and Y parts from
' pAngle. MoveEx then applies that velocity each frame.
Option Explicit On

Imports DAT_HOR.DxLibModule

Public Class Shot
    Inherits Sprite

    Private fAP As Integer '攻撃力
    Private vVX As Double 'X方向の速度
    Private vVY As Double 'Y方向の速度
    Private Const SPEED As Integer = 6

    Public Sub New(ByVal pX As Double, ByVal pY As Double, ByVal pType As Integer, ByVal pAngle As Double)
        ' Attack power by type: type 0 gives 3, type 1 gives 2, and any other type throws.
        Dim vAP() As Integer = {3, 2}
        Handle = shot_GetHandle(pType)
        X = pX
        Y = pY
        vVX = dCos(pAngle) * SPEED
        vVY = dSin(pAngle) * SPEED
        fAP = vAP(pType)
        Revise = DFALSE
    End Sub

    Public Sub MoveEx() '速度に従って移動する
        Call Move(vVX, vVY)
    End Sub

    Public ReadOnly Property Pow As Integer 'AP値を返す
        Get
            Return fAP
        End Get
    End Property

End Class
