' Holds at most one laser beam, spawned at the ship's front edge and erased once the Laser object
' reports it is finished. laser_Main draws the beam each frame. Erasing also calls
' score_ResetRate, which returns the score multiplier to 1. While laser_Exists is true,
' fighter_Main skips movement. The geometry getters return -1 when no beam exists.
Option Explicit On

Imports DAT_HOR.DxLibModule
Imports DAT_HOR.HitCheckModule

Module LaserModule

Private oLaser As Laser
''' <summary>
''' Indexed by level 1 to 3; element 0 is never loaded.
''' </summary>
Private hndLaser(3) As Integer

Public Sub laser_LoadImage()
    hndLaser(1) = ImgLoad("m\SuperLaserL1.png")
    hndLaser(2) = ImgLoad("m\SuperLaserL2.png")
    hndLaser(3) = ImgLoad("m\SuperLaserL3.png")
End Sub

Public Function laser_GetHandle(ByVal pIdx As Integer) As Integer 'レーザー画像ハンドルを返す
    laser_GetHandle = hndLaser(pIdx)
End Function

Public Sub laser_Create(ByVal pLev As Integer)
    ' Upward offset per level from the ship's vertical centre; index 0 means no offset, and a pLev
    ' above 3 throws.
    Dim vLevs() As Integer = {0, 16, 48, 90}
    Dim vX As Integer
    Dim vY As Integer
    vX = Int(fighter_GetX()) + Int(fighter_GetW())
    ' For example, a ship at Y 100 with height 30 at level 2 gives 100 + 15 - 48 = 67. X is the
    ' ship's right edge, and a new laser replaces any existing one.
    vY = Int(fighter_GetY()) + Int(fighter_GetH()) / 2
    vY -= vLevs(pLev)
    oLaser = New Laser(vX, vY, pLev)
End Sub

Public Sub laser_Erase()
    oLaser = Nothing
    score_ResetRate()
End Sub

Public Sub laser_Main()
    If (laser_Exists()) Then
        Call oLaser.DrawEx
        ' DrawEx runs first, so the final frame is still drawn before the beam is removed.
        If (oLaser.BeErase) Then
            Call laser_Erase()
        End If
    End If
End Sub

Public Function laser_Exists() As Boolean
    If (Not oLaser Is Nothing) Then
        laser_Exists = True
    Else
        laser_Exists = False
    End If
End Function

Public Function laser_GetX() As Double
    If (laser_Exists()) Then
        laser_GetX = oLaser.X
    Else
        laser_GetX = -1
    End If
End Function

Public Function laser_GetY() As Double
    If (laser_Exists()) Then
        laser_GetY = oLaser.Y
    Else
        laser_GetY = -1
    End If
End Function

Public Function laser_GetW() As Double
    If (laser_Exists()) Then
        laser_GetW = oLaser.Width
    Else
        laser_GetW = -1
    End If
End Function

Public Function laser_GetH() As Double
    If (laser_Exists()) Then
        laser_GetH = oLaser.Height
    Else
        laser_GetH = -1
    End If
End Function

End Module
