' Manages debris particles in a fixed pool of slots, where Nothing marks a free slot.
' perticle_PerticlesCreate spawns a burst at one point. perticle_Main moves every live particle,
' frees those that flag BeErase, then draws the rest. perticle_Clear empties the pool at stage
' start.
Option Explicit On

Module PerticleModule

Public Const PERTICLES_MAX As Integer = 10000
Private oPerticle(PERTICLES_MAX) As Perticle

''' <summary>
''' Each particle in the burst takes its own slot, so a kill in fighter_Damage asks for 50. Once the
''' pool is full, the remaining particles are skipped.
''' </summary>
Public Sub perticle_PerticlesCreate(ByVal pX As Integer, ByVal pY As Integer, ByVal pCnt As Integer)
    Dim r As Integer
    For r = 1 To pCnt
        Call perticle_Create(pX, pY)
    Next
End Sub

Public Sub perticle_Create(ByVal pX As Integer, ByVal pY As Integer)
    Dim vNewId As Integer
    ' The search is linear from slot 0, so each creation scans further as live particles fill the
    ' low slots.
    vNewId = perticle_GetID()
    If (vNewId <> -1) Then
        oPerticle(vNewId) = New Perticle(pX, pY)
    End If
End Sub

Public Sub perticle_Main()
    '--パーティクルを移動して
    Call perticle_Move()
    Call perticle_Draw()

End Sub

Public Sub perticle_Move()
    Dim vID As Integer
    For vID = 0 To PERTICLES_MAX
        If (perticle_Exists(vID)) Then
            Call oPerticle(vID).Move()
            ' A slot is freed on the same pass in which its particle flags BeErase.
            If (oPerticle(vID).BeErase) Then
                Call perticle_Erase(vID)
            End If
        End If
    Next
End Sub

Public Sub perticle_Draw()
    Dim vID As Integer
    For vID = 0 To PERTICLES_MAX - 1
        If (perticle_Exists(vID)) Then
            Call oPerticle(vID).Draw()
        End If
    Next
End Sub

Public Sub perticle_Erase(ByVal pid As Integer)
    oPerticle(pid) = Nothing
End Sub

Public Sub perticle_Clear()
    Dim vID As Integer
    For vID = 0 To PERTICLES_MAX - 1
        Call perticle_Erase(vID)
    Next
End Sub

Public Function perticle_GetID() As Integer
    Dim vID As Integer
    Dim r As Integer
    vID = -1
    For r = 0 To PERTICLES_MAX - 1
        If (perticle_Exists(r) = False) Then
            vID = r
            Exit For
        End If
    Next r

    perticle_GetID = vID
End Function

Public Function perticle_Exists(ByVal pid As Integer) As Boolean
    If (Not oPerticle(pid) Is Nothing) Then
        perticle_Exists = True
    Else
        perticle_Exists = False
    End If
End Function

End Module
