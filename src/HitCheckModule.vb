Option Explicit On

Module HitCheckModule

''' <summary>
''' Runs once a frame from GameMain, after everything has moved. An enemy that enemy_Damage erased
''' is not touched again, since every check asks enemy_Exists first.
''' </summary>
Public Sub hitcheck_Main() '当たり判定を行う
    Call hitcheck_ShotToEnemy()
    Call hitcheck_LaserToEnemy()
    Call hitcheck_BalletToFighter()
End Sub

Public Function hitcheck_IsHit(ByVal pX1 As Double, ByVal pY1 As Double, ByVal pW1 As Double, ByVal pH1 As Double,
                               ByVal pX2 As Double, ByVal pY2 As Double, ByVal pW2 As Double, ByVal pH2 As Double) As Boolean '矩形の重なりを返す
    hitcheck_IsHit = (pX1 < pX2 + pW2) And (pX2 < pX1 + pW1) And (pY1 < pY2 + pH2) And (pY2 < pY1 + pH1)
End Function

''' <summary>
''' One shot hits one enemy. The large enemies (the bosses) take 1 from a shot, as enemy_Damage
''' expects of them.
''' </summary>
Public Sub hitcheck_ShotToEnemy()
    Dim vS As Integer
    Dim vE As Integer
    Dim vDam As Integer
    For vS = 0 To SHOTS_MAX - 1
        For vE = 0 To ENEMIES_MAX - 1
            If (shot_Exists(vS) And enemy_Exists(vE)) Then
                If (hitcheck_IsHit(shot_GetX(vS), shot_GetY(vS), shot_GetW(vS), shot_GetH(vS), enemy_GetX(vE), enemy_GetY(vE), enemy_GetW(vE), enemy_GetH(vE))) Then
                    If (enemy_GetClass(vE) = EnemyClasses.LARGE) Then
                        vDam = 1
                    Else
                        vDam = shot_GetAP(vS)
                    End If
                    Call enemy_Damage(vE, vDam)
                    Call shot_Erase(vS)
                End If
            End If
        Next
    Next
End Sub

''' <summary>
''' The laser takes 1 from each enemy it overlaps, on every frame.
''' </summary>
Public Sub hitcheck_LaserToEnemy()
    Dim vE As Integer
    If (laser_Exists()) Then
        For vE = 0 To ENEMIES_MAX - 1
            If (enemy_Exists(vE)) Then
                If (hitcheck_IsHit(laser_GetX(), laser_GetY(), laser_GetW(), laser_GetH(), enemy_GetX(vE), enemy_GetY(vE), enemy_GetW(vE), enemy_GetH(vE))) Then
                    Call enemy_Damage(vE, 1)
                End If
            End If
        Next
    End If
End Sub

''' <summary>
''' A bullet hits the ship only at its centre, ±3 px (the blue dot of showHit). The hit makes the
''' ship invincible or destroys it, so it takes one hit a frame.
''' </summary>
Public Sub hitcheck_BalletToFighter()
    Dim vB As Integer
    Dim vX As Double
    Dim vY As Double
    For vB = 0 To BALLETS_MAX - 1
        If (fighter_Exists() And Not fighter_Invinsible() And ballet_Exists(vB)) Then
            vX = fighter_GetX() + fighter_GetW() / 2 - 3
            vY = fighter_GetY() + fighter_GetH() / 2 - 3
            If (hitcheck_IsHit(vX, vY, 6, 6, ballet_GetX(vB), ballet_GetY(vB), ballet_GetW(vB), ballet_GetH(vB))) Then
                Call fighter_Damage()
                Call ballet_Erase(vB)
            End If
        End If
    Next
End Sub

End Module
