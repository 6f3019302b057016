''' <summary>
''' Image sprite moved inside the play area. Revise picks between clamping it to the edge and
''' setting Out.
''' </summary>
Public Class Sprite

    Dim fHandle As Integer
    Dim fX As Double
    Dim fY As Double
    Dim fW As Double
    Dim fH As Double
    Dim fHosei As Integer
    Dim fOut As Integer

    Public Sub Draw()
        DxLibDLL.DX.DrawGraph(fX, fY, fHandle, DTRUE)
    End Sub

    Public Sub Move(pVX As Double, pVY As Double)
        fX += pVX
        fY += pVY

        ' With Revise at DTRUE the sprite is pushed back inside. Otherwise it keeps its new
        ' position and only Out is set.
        If fX < SCREEN_X Then
            If fHosei = DTRUE Then
                fX = SCREEN_X
            Else
                ' Nothing in this class clears Out again.
                fOut = DTRUE
            End If
        End If
        ' The far side is tested, so a 32-wide sprite clamps to fX 608.
        If fX + fW > SCREEN_X + SCREEN_W Then
            If fHosei = DTRUE Then
                fX = SCREEN_X + SCREEN_W - fW
            Else
                fOut = DTRUE
            End If
        End If


        If fY < SCREEN_Y Then
            If fHosei = DTRUE Then
                fY = SCREEN_Y
            Else
                fOut = DTRUE
            End If
        End If
        ' The bottom limit is 440, so a 32-high sprite clamps to fY 408.
        If fY + fH > SCREEN_Y + SCREEN_H Then
            If fHosei = DTRUE Then
                fY = SCREEN_Y + SCREEN_H - fH
            Else
                fOut = DTRUE
            End If
        End If
    End Sub

    Public Property Handle
        Get
            Return fHandle
        End Get
        Set(value)
            fHandle = value
            ' Width and height come from the image, so set Handle before Move. Until then both are
            ' 0 and no edge accounts for size.
            DxLibDLL.DX.GetGraphSize(fHandle, fW, fH)
        End Set
    End Property


    Public Property X
        Get
            Return fX
        End Get
        Set(value)
            fX = value
        End Set
    End Property


    Public Property Y
        Get
            Return fY
        End Get
        Set(value)
            fY = value
        End Set
    End Property

    Public ReadOnly Property Width
        Get
            Return fW
        End Get
    End Property

    Public ReadOnly Property Height
        Get
            Return fH
        End Get
    End Property

    Public Property Revise
        Get
            Return fHosei
        End Get
        Set(value)
            fHosei = value
        End Set
    End Property

    Public ReadOnly Property Out
        Get
            Return fOut
        End Get
    End Property

End Class
