Option Explicit On

''' <summary>
''' Keeps every enemy bullet in a fixed pool of slots, where an empty slot holds Nothing.
''' ballet_Create finds the lowest free slot through ballet_GetID and builds a Ballet there. Once a
''' frame, ballet_Main moves each live bullet and then either frees it or draws it. The hit checks
''' read bullets through the getters by slot number. ballet_LoadImage must run before the first
''' bullet is created.
''' </summary>
Module BalletModule

Public Const BALLETS_MAX As Integer = 500
Private hndBallet(2) As Integer
''' <summary>
''' A slot is free exactly when it is Nothing, so ballet_Erase only has to clear the reference.
''' </summary>
Private oBallet(BALLETS_MAX) As Ballet

Public Sub ballet_LoadImage()
    ' The slots are indexed by bullet type, because Ballet's constructor looks up its image
    ' through ballet_GetHandle(pType).
    hndBallet(AIM_AIMING) = ImgLoad("m\ballet1.png")
    hndBallet(AIM_RADIAN) = ImgLoad("m\ballet2.png")
End Sub

Public Function ballet_GetHandle(ByVal pType As Integer) As Integer '弾画像ハンドルを返す
    ballet_GetHandle = hndBallet(pType)
End Function

''' <summary>
''' When all slots are in use, the bullet is dropped.
''' </summary>
Public Sub ballet_Create(ByVal pX As Double, ByVal pY As Double, ByVal pType As Integer, ByVal pAngle As Double, ByVal pShift As Boolean)
    Dim vNewId As Integer
    vNewId = ballet_GetID()
    If (vNewId <> -1) Then
        oBallet(vNewId) = New Ballet(pX, pY, pType, pAngle, pShift)
    End If
End Sub

Public Sub ballet_Main()
    Dim vID As Integer
    For vID = 0 To BALLETS_MAX - 1
        If (ballet_Exists(vID)) Then
            Call oBallet(vID).MoveEx()
            ' A bullet that left the play area is released before it is drawn.
            If (oBallet(vID).Out = DTRUE) Then
                Call ballet_Erase(vID)
            Else
                Call oBallet(vID).Draw()
            End If
        End If
    Next
End Sub

Public Sub ballet_Erase(ByVal pid As Integer)
    oBallet(pid) = Nothing
End Sub

Public Sub ballet_Clear(ByVal pAll As Boolean) 'pAll が True ならすべての弾を取り払う
    Dim vID As Integer
    ' With pAll False, no bullet is removed.
    If (pAll) Then
        For vID = 0 To BALLETS_MAX - 1
            Call ballet_Erase(vID)
        Next
    End If
End Sub

Public Function ballet_Exists(ByVal pId As Integer) As Boolean
    If (Not oBallet(pId) Is Nothing) Then
        ballet_Exists = True
    Else
        ballet_Exists = False
    End If
End Function

''' <summary>
''' Returns the lowest free slot, or -1 when the pool is full.
''' </summary>
Public Function ballet_GetID() As Integer
    Dim vID As Integer
    Dim r As Integer
    vID = -1
    ' The scan starts at slot 0, so the lowest freed slot is reused first; for example, with slots
    ' 0 to 2 in use and slot 1 erased, the next bullet goes into slot 1.
    For r = 0 To BALLETS_MAX - 1
        If (ballet_Exists(r) = False) Then
            vID = r
            Exit For
        End If
    Next r

    ballet_GetID = vID
End Function
'--座標を返す
Public Function ballet_GetX(ByVal pId As Integer) As Double
    If (ballet_Exists(pId)) Then
        ballet_GetX = oBallet(pId).X
    Else
        ' An empty slot gives -1, which is why callers check ballet_Exists first.
        ballet_GetX = -1
    End If
End Function

Public Function ballet_GetY(ByVal pId As Integer) As Double
    If (ballet_Exists(pId)) Then
        ballet_GetY = oBallet(pId).Y
    Else
        ballet_GetY = -1
    End If
End Function

Public Function ballet_GetW(ByVal pId As Integer) As Double
    If (ballet_Exists(pId)) Then
        ballet_GetW = oBallet(pId).Width
    Else
        ballet_GetW = -1
    End If
End Function

Public Function ballet_GetH(ByVal pId As Integer) As Double
    If (ballet_Exists(pId)) Then
        ballet_GetH = oBallet(pId).Height
    Else
        ballet_GetH = -1
    End If
End Function

End Module
