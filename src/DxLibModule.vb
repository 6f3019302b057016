Option Explicit On

''' <summary>
''' The game's helpers over DxLibDLL.DX: images, shapes, text, colours, pad 1, sounds, the fade,
''' random numbers and angles.
''' </summary>
Module DxLibModule

Private vFade As Boolean 'フェード中フラグ
Private vBright As Integer 'フェード中の明るさ

''' <summary>
''' One reading of pad 1. Up, Down, Left, Right and Start are 1 while held, else 0.
''' </summary>
Public Structure JoyPadInfo
    Dim Up As Integer
    Dim Down As Integer
    Dim Left As Integer
    Dim Right As Integer
    Dim Start As Integer
    Private fInput As Integer

    Public Sub New(ByVal pInput As Integer)
        fInput = pInput
        Up = BooltoInt((pInput And DxLibDLL.DX.PAD_INPUT_UP) <> 0)
        Down = BooltoInt((pInput And DxLibDLL.DX.PAD_INPUT_DOWN) <> 0)
        Left = BooltoInt((pInput And DxLibDLL.DX.PAD_INPUT_LEFT) <> 0)
        Right = BooltoInt((pInput And DxLibDLL.DX.PAD_INPUT_RIGHT) <> 0)
        Start = GetTrig(10)
    End Sub

    ''' <summary>
    ''' 1 while button pNo is held. Button 1 is PAD_INPUT_1 and each further button the next bit up,
    ''' so 10 is PAD_INPUT_10.
    ''' </summary>
    Public Function GetTrig(ByVal pNo As Integer) As Integer
        GetTrig = BooltoInt((fInput And (DxLibDLL.DX.PAD_INPUT_1 << (pNo - 1))) <> 0)
    End Function
End Structure

Public Function ImgLoad(ByVal pPath As String) As Integer '画像を読込む
    ImgLoad = DxLibDLL.DX.LoadGraph(pPath)
End Function

Public Sub ImgDraw(ByVal pX As Integer, ByVal pY As Integer, ByVal pHandle As Integer, ByVal pTrans As Boolean) '画像を描画する
    Call DxLibDLL.DX.DrawGraph(pX, pY, pHandle, BooltoInt(pTrans))
End Sub

Public Sub BoxDraw(ByVal pX1 As Integer, ByVal pY1 As Integer, ByVal pX2 As Integer, ByVal pY2 As Integer, ByVal pColor As UInteger, ByVal pFill As Integer) '四角形を描画する
    Call DxLibDLL.DX.DrawBox(pX1, pY1, pX2, pY2, pColor, pFill)
End Sub

Public Sub CircleDraw(ByVal pX As Integer, ByVal pY As Integer, ByVal pR As Integer, ByVal pColor As UInteger) '塗りつぶした円を描画する
    Call DxLibDLL.DX.DrawCircle(pX, pY, pR, pColor, DTRUE)
End Sub

''' <summary>
''' Draws pNum as pDigits zero-padded digits from the tiles in aHndNum, one every NUMDRAW_WIDTH px.
''' For example, 1234 in 8 digits at x 94 is 00001234, its last tile at x 206.
''' </summary>
Public Sub NumDraw(ByVal pX As Integer, ByVal pY As Integer, ByVal pNum As Integer, ByVal pDigits As Integer) '数字を描画する
    Dim r As Integer
    For r = pDigits - 1 To 0 Step -1
        Call ImgDraw(pX + r * NUMDRAW_WIDTH, pY, aHndNum(pNum Mod 10), True)
        pNum \= 10
    Next
End Sub

Public Sub DrawText(ByVal pX As Integer, ByVal pY As Integer, ByVal pStr As String, ByVal pColor As UInteger) '文字列を描画する
    Call DxLibDLL.DX.DrawString(pX, pY, pStr, pColor)
End Sub

Public Function dGetStringLength(ByVal pStr As String) As Integer '文字列の長さを返す
    dGetStringLength = Len(pStr)
End Function

Public Function dGetStringWidth(ByVal pStr As String, ByVal pLen As Integer) As Integer '文字列の描画幅を返す
    dGetStringWidth = DxLibDLL.DX.GetDrawStringWidth(pStr, pLen)
End Function

Public Function dGetColor(ByVal pR As Integer, ByVal pG As Integer, ByVal pB As Integer) As UInteger '色コードを返す
    dGetColor = DxLibDLL.DX.GetColor(pR, pG, pB)
End Function

Public Sub dSetDrawBright(ByVal pBright As Integer) '描画の明るさを設定する
    Call DxLibDLL.DX.SetDrawBright(pBright, pBright, pBright)
End Sub

Public Function dSin(ByVal pRad As Double) As Double
    dSin = Math.Sin(pRad)
End Function

Public Function dCos(ByVal pRad As Double) As Double
    dCos = Math.Cos(pRad)
End Function

''' <summary>
''' A whole number from 0 to pMax inclusive. It takes precedence over VB's own Rnd in this namespace.
''' </summary>
Public Function Rnd(ByVal pMax As Integer) As Integer
    Rnd = DxLibDLL.DX.GetRand(pMax)
End Function

''' <summary>
''' A random value from -pRange to +pRange, in steps of a thousandth of pRange.
''' </summary>
Public Function RandAng(ByVal pRange As Double) As Double
    RandAng = pRange * (DxLibDLL.DX.GetRand(2000) - 1000) / 1000
End Function

''' <summary>
''' The angle in radians from (pX, pY) to the centre of the ship, so that dCos and dSin of it head
''' towards the ship.
''' </summary>
Public Function DxAtan2(ByVal pX As Double, ByVal pY As Double) As Double
    DxAtan2 = Math.Atan2(fighter_GetY() + fighter_GetH() / 2 - pY, fighter_GetX() + fighter_GetW() / 2 - pX)
End Function

Public Function RadianToAngle(ByVal pRad As Double) As Double
    RadianToAngle = pRad * 180 / Math.PI
End Function

Public Function AngleToRadian(ByVal pAngle As Double) As Double
    AngleToRadian = pAngle * Math.PI / 180
End Function

Public Function IntToBool(ByVal pVal As Integer) As Boolean
    IntToBool = (pVal <> 0)
End Function

Public Function BooltoInt(ByVal pVal As Boolean) As Integer
    If (pVal) Then
        BooltoInt = DTRUE
    Else
        BooltoInt = DFALSE
    End If
End Function

Public Function Stick() As JoyPadInfo 'パッド1の入力状態を返す
    Stick = New JoyPadInfo(DxLibDLL.DX.GetJoypadInputState(DxLibDLL.DX.DX_INPUT_KEY_PAD1))
End Function

Public Function SndLoad(ByVal pPath As String) As Integer 'サウンドを読込む
    SndLoad = DxLibDLL.DX.LoadSoundMem(pPath)
End Function

Public Sub SndPlay(ByVal pHandle As Integer, ByVal pType As Integer) 'サウンドを再生する
    Call DxLibDLL.DX.PlaySoundMem(pHandle, pType)
End Sub

Public Sub SndStop(ByVal pHandle As Integer) 'サウンドを停止する
    Call DxLibDLL.DX.StopSoundMem(pHandle)
End Sub

Public Sub SetFade() 'フェードアウトを開始する
    vFade = True
    vBright = 255
End Sub

Public Function IsFade() As Boolean 'フェード中かを返す
    IsFade = vFade
End Function

''' <summary>
''' Each call lowers the brightness by 5 from 255. The call that reaches 0 ends the fade and returns
''' True.
''' </summary>
Public Function FadeOut() As Boolean 'フェードアウトを進める
    vBright -= 5
    Call dSetDrawBright(vBright)
    If (vBright <= 0) Then
        vFade = False
    End If
    FadeOut = Not vFade
End Function

End Module
