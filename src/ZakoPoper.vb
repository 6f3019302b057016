''' <summary>
''' Sends one group of small enemies from one side, one enemy per 15 Pop calls.
''' </summary>
Public Class ZakoPoper

    Dim fType As Integer
    Dim fMove As Integer
    Dim fPopBaseX As Double
    Dim fPopBaseY As Double
    Dim fCanShot As Boolean
    Dim vTime As Integer
    Dim vPopCnt As Integer
    Dim fEnd As Boolean

    Public Sub New()
        Dim [type](5) As Integer
        Dim move(5) As Integer
        Dim diffTbl(5) As Integer
        Dim diff As Integer

        [type] = New Integer() {0, 0, 0, 1, 1, 2}
        move = New Integer() {0, 1, 2, 3, 4, 5}
        diffTbl = New Integer() {0, 3, 1, 2, 5, 4}

        '自分のモードから抽選レンジを生成
        Select Case background_GetDiff()
            ' A difficulty below 0 matches no case and leaves diff at 0.
            Case 0
                diff = 1
            Case 1
                diff = 3
            Case 2
                diff = 4
            Case Is >= 3
                diff = 5
        End Select

        '登場する敵を決定する
        Dim vPattern As Integer = diffTbl(Rnd(diff))

        'タイプ・動き方を決定
        fType = [type](vPattern)
        ' Indexes 0 to 2 give type 0, 3 and 4 give type 1, and 5 gives type 2. Move equals the
        ' index.
        fMove = move(vPattern)

        '基準座標を決める
        If fMove = 1 Then
            '上から
            fPopBaseX = SCREEN_X + 0.5 * SCREEN_W + Rnd(0.45 * SCREEN_W)
            ' Top and bottom groups start from x 320 plus up to 288.
            fPopBaseY = SCREEN_Y
        ElseIf fMove = 2 Then
            '下から
            fPopBaseX = SCREEN_X + 0.5 * SCREEN_W + Rnd(0.45 * SCREEN_W)
            ' Minus 32 keeps a 32-pixel enemy above the bottom edge at 440.
            fPopBaseY = SCREEN_Y + SCREEN_H - 32
        Else
            '右から
            fPopBaseX = SCREEN_X + SCREEN_W - 32
            fPopBaseY = SCREEN_Y + Rnd(SCREEN_H - 32)
        End If

        '発射に抽選
        If Rnd(5 - background_GetDiff()) = 0 Then
            '弾を撃つ
            fCanShot = True
        Else
            '念のためfalse
            fCanShot = False
        End If

        ' The shot choice is made once, so every enemy of the group shares it.
        vTime = 0
        If fType = 1 Then
            '赤
            vPopCnt = 3
        Else
            vPopCnt = 5

        End If

        fEnd = False

    End Sub

    Public Sub Pop()

        Dim popX As Double
        Dim popY As Double

        vTime += 1

        ' Only every 15th call spawns, so a 5-enemy group takes 75 calls.
        If vTime Mod 15 <> 0 Then
            Exit Sub
        End If

        If fMove = 1 Or fMove = 2 Then
            popX = fPopBaseX + RandAng(32)
            ' After the jitter, top and bottom spawns clamp only the right edge.
            If popX + 32 > SCREEN_X + SCREEN_W Then
                popX = SCREEN_X + SCREEN_W - 32
            End If

            popY = fPopBaseY

        Else
            popX = fPopBaseX
            popY = fPopBaseY + RandAng(32)
            If popY < SCREEN_Y Then
                popY = SCREEN_Y
            End If

            If popY + 32 > SCREEN_Y + SCREEN_H Then
                popY = SCREEN_Y + SCREEN_H - 32
            End If
        End If

        enemy_Create(fType, fMove, fCanShot, popX, popY)

        vPopCnt -= 1

        ' PopEnd turns True after the 3rd or 5th enemy.
        If vPopCnt <= 0 Then
            fEnd = True
        End If
    End Sub

    Public ReadOnly Property PopEnd
        Get
            Return fEnd
        End Get
    End Property
End Class
