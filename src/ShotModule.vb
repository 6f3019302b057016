' Keeps the player's bullets in a fixed pool of slots, where Nothing means free. shot_Create
' places a bullet at the ship's front edge in one of three directions. shot_Main moves each live
' bullet, frees those reported out of the screen, then draws the rest. The getters give other code
' access by slot index and return -1 for an empty slot. shot_Clear empties the pool at stage
' start.
Option Explicit On

Module ShotModule

Public Const SHOTS_MAX As Integer = 100
''' <summary>
''' Only indices 0 and 1 are loaded, one for each shot type.
''' </summary>
Private hndShot(2) As Integer
Private oShot(SHOTS_MAX) As Shot

Public Sub shot_LoadImage()
    hndShot(0) = ImgLoad("m\shot1.png")
    hndShot(1) = ImgLoad("m\shot2.png")
End Sub

Public Function shot_GetHandle(ByVal pType As Integer) As Integer 'ショット画像ハンドルを返す
    shot_GetHandle = hndShot(pType)
End Function

Public Sub shot_Create(ByVal pDir As Integer)
    ' Indexed by pDir: 0 fires straight with type 0, while 1 fires at -0.43 and 2 at +0.43, both
    ' with type 1.
    Dim vTypes() As Integer = {0, 1, 1}
    Dim vAngle() As Double = {0, -0.43, 0.43}
    Dim vNewId As Integer
    Dim vX As Double
    Dim vY As Double
    ' With no free slot, the request is dropped.
    vNewId = shot_GetID()
    If (vNewId <> -1) Then
        ' The start X is the ship's right edge. Y is the ship's top for pDir 0, 11 px above the
        ' top for 1 and the bottom for 2; for a ship at Y 100 with height 30, these are 100, 89
        ' and 130.
        vX = fighter_GetX() + fighter_GetW()
        Select Case pDir
            Case 0
                vY = fighter_GetY()
            Case 1
                vY = fighter_GetY() - 11
            Case 2
                vY = fighter_GetY() + fighter_GetH()
        End Select
        oShot(vNewId) = New Shot(vX, vY, vTypes(pDir), vAngle(pDir))
    End If
End Sub

Public Sub shot_Main()
    '--ショットを動かして
    Call shot_Move()
    Call shot_Draw()
End Sub

Public Sub shot_Move()
    Dim vID As Integer
    For vID = 0 To SHOTS_MAX - 1
        If (shot_Exists(vID)) Then
            ' Erased right after moving, so a bullet that leaves the screen is not drawn that
            ' frame.
            Call oShot(vID).MoveEx
            If (oShot(vID).Out = DTRUE) Then
                Call shot_Erase(vID)
            End If
        End If
    Next
End Sub

Public Sub shot_Draw()
    Dim vID As Integer
    For vID = 0 To SHOTS_MAX - 1
        If (shot_Exists(vID)) Then
            Call oShot(vID).Draw()
        End If
    Next
End Sub

Public Sub shot_Erase(ByVal pid As Integer) 'イメージデータのあるインデックスの弾を削除
    oShot(pid) = Nothing
End Sub

Public Sub shot_Clear() 'すべてのショットを取り払う
    Dim vID As Integer
    For vID = 0 To SHOTS_MAX - 1
        Call shot_Erase(vID)
    Next
End Sub

Public Function shot_Exists(ByVal pId As Integer) As Boolean
    If (Not oShot(pId) Is Nothing) Then
        shot_Exists = True
    Else
        shot_Exists = False
    End If
End Function

Public Function shot_GetID() As Integer
    Dim vID As Integer
    Dim r As Integer
    vID = -1
    ' Returns the first free slot from 0, or -1 when every slot is in use.
    For r = 0 To SHOTS_MAX - 1
        If (shot_Exists(r) = False) Then
            vID = r
            Exit For
        End If
    Next r

    shot_GetID = vID
End Function
'--座標を返す
Public Function shot_GetX(ByVal pId As Integer) As Double
    If (shot_Exists(pId)) Then
        shot_GetX = oShot(pId).X
    Else
        shot_GetX = -1
    End If
End Function

Public Function shot_GetY(ByVal pId As Integer) As Double
    If (shot_Exists(pId)) Then
        shot_GetY = oShot(pId).Y
    Else
        shot_GetY = -1
    End If
End Function

Public Function shot_GetW(ByVal pId As Integer) As Double
    If (shot_Exists(pId)) Then
        shot_GetW = oShot(pId).Width
    Else
        shot_GetW = -1
    End If
End Function

Public Function shot_GetH(ByVal pId As Integer) As Double
    If (shot_Exists(pId)) Then
        shot_GetH = oShot(pId).Height
    Else
        shot_GetH = -1
    End If
End Function

Public Function shot_GetAP(ByVal pId As Integer) As Integer 'AP値を返す
    If (shot_Exists(pId)) Then
        shot_GetAP = oShot(pId).Pow
    Else
        ' Returns -1 for an empty slot, so callers should check shot_Exists before using the value
        ' as damage.
        shot_GetAP = -1
    End If
End Function

End Module
