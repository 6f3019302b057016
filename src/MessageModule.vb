' Shows the stage-clear summary as ClearMessage rows held in a fixed pool of slots.
' msg_CreateMessage builds five text lines and gives each one the first free slot. msg_Draw draws
' every live row each frame and frees a slot once its message reports it is done.
Option Explicit On

Imports DAT_HOR.ClearMessage

Module MessageModule

Private Const MSGS_MAX As Integer = 10
Private oMsg(MSGS_MAX) As ClearMessage

Public Sub msg_CreateMessage(ByVal pBonus1 As Integer, ByVal pBonus2 As Integer, ByVal pShield As Integer, ByVal pStgScore As Long)
    Dim vMessage() As String
    Dim vRowY As Integer
    Dim vY As Integer
    Dim r As Integer
    Dim vTotal As Long
    Dim vMsgID As Integer
    ReDim vMessage(4)
    vMessage(0) = "STAGE " & Format(background_GetNowStage(), "0") & " CLEAR!"
    vMessage(1) = "ONLY LASER BONUS:" & Format(pBonus1, "000000") & "pts."
    ' pBonus2 is printed as passed in; this routine does not compute it from pShield. The
    ' six-digit formats pad with zeros, so 4500 shows as 004500.
    vMessage(2) = "SHIELD BONUS:" & Format(pShield, "0") & "x15000=" & Format(pBonus2, "000000")
    ' The total adds both bonuses to the stage score for display only; nothing is added to the
    ' score here.
    vTotal = pStgScore + pBonus1 + pBonus2
    vMessage(3) = "STAGE SCORE:" & Format(vTotal, "000000") & "pts."
    vMessage(4) = "Let's Try Next Stage!"
    vY = 180
    For r = 0 To 4
        ' Rows sit 30 px apart starting at y 180: 180, 210, 240, 270 and 300.
        vRowY = vY + r * 30
        vMsgID = msg_GetMsgID()
        ' When every slot is busy, the row is dropped silently.
        If (vMsgID <> -1) Then
            oMsg(vMsgID) = New ClearMessage(vRowY, vMessage(r))
        End If
    Next
End Sub

Public Sub msg_Draw()
    Dim vID As Integer
    For vID = 0 To MSGS_MAX - 1
        If (msg_Exists(vID)) Then
            oMsg(vID).Draw()
            ' This is checked after Draw, so a finishing message is drawn one last time before its
            ' slot is freed.
            If (oMsg(vID).BeErase) Then
                Call msg_Erase(vID)
            End If
        End If
    Next vID
End Sub

Public Function msg_Exists(ByVal pid As Integer) As Boolean
    If (Not oMsg(pid) Is Nothing) Then
        msg_Exists = True
    Else
        msg_Exists = False
    End If
End Function

Public Function msg_GetMsgID() As Integer
    Dim r As Integer
    Dim vID As Integer
    vID = -1
    ' A linear search from 0 returns the lowest free slot, or -1 if there is none.
    For r = 0 To MSGS_MAX - 1
        If (msg_Exists(r) = False) Then
            vID = r
            Exit For
        End If
    Next r

    msg_GetMsgID = vID
End Function

Public Sub msg_Erase(ByVal pid As Integer)
    oMsg(pid) = Nothing
End Sub

Public Sub msg_Clear()
    Dim i As Integer
    For i = 0 To MSGS_MAX - 1
        Call msg_Erase(i)
    Next i
End Sub

End Module
