''' <summary>
''' An enemy sprite whose constructor fixes HP from its enemy type and movement timing from its move
''' type. MoveMain is meant to run once per tick: it dispatches to one MoveSub routine, which
''' changes the sMove velocity when vTime reaches set milestones. It then applies Move and advances
''' vTime. The Attack routines all spawn bullets through ballet_Create from the sprite centre.
''' Damage lowers HP and raises IsKill, which other code reads to remove the enemy.
''' </summary>
Public Class Enemy
    Inherits Sprite

    Private fEnemyType As Integer   'さらに Class によって分岐 これはマイナーチェンジ版のイメージ
    Private fMoveType As Integer
    Private fHP As Integer
    Private fKill As Boolean
    Private fStopTime As Integer
    Private fTurnTime As Integer
    Private vTime As Integer

    Private Const SPEED As Integer = 4
    Private Const PI As Double = 3.14

    Private sMove As MoveInfo
    Private fCanShot As Boolean
    Private fRapid As Integer
    Private vUzuBaseRad As Double
    Private vUzuCnt As Integer

    Sub New(pEnemyType As Integer, pMoveType As Integer, pCanShot As Boolean, pX As Double, pY As Double)

        fEnemyType = pEnemyType
        Handle = enemy_GetHandle(fEnemyType)

        fMoveType = pMoveType
        ' These bands match EnemyClass. Types up to 2 (small) get 6 HP, types 3 and 4 (middle) get
        ' 20, and types 5 and up (large) get 150.
        If fEnemyType <= 2 Then
            fHP = 6
        ElseIf fEnemyType >= 3 And fEnemyType <= 4 Then
            fHP = 20
        ElseIf fEnemyType >= 5 Then
            fHP = 150
        End If

        ' fStopTime is the tick at which the enemy halts, and fTurnTime is how long it stays
        ' halted. fRapid is the divisor used to space shots, for the move types that fire
        ' repeatedly while halted.
        Select Case fMoveType
            Case 0
                fStopTime = 50 + Rnd(30)
                fTurnTime = 60 + Rnd(20)

            Case 1, 2
                fStopTime = 50 + Rnd(20)
                fTurnTime = 60 + Rnd(20)

            Case 3
                fStopTime = 100 + Rnd(30)
                fTurnTime = 60 + Rnd(20)

            Case 4
                fStopTime = 60 + Rnd(30)
                fTurnTime = 15
                fRapid = 5

            Case 5
                fStopTime = 30 + Rnd(20)

            Case MoveType.BigZako1
                fStopTime = 30 + Rnd(20)
                fTurnTime = 60
                fRapid = 20

            Case MoveType.BigZako2
                fStopTime = 30 + Rnd(20)
                fTurnTime = 60
                fRapid = 5

            Case MoveType.BOSS
                ' The boss fires faster on even stages and at higher difficulty. For example,
                ' difficulty 2 gives a 20-tick interval on an odd stage and 10 on an even one.
                If background_GetNowStage() Mod 2 <> 0 Then
                    If background_GetDiff() < 2 Then
                        fRapid = 30
                    ElseIf background_GetDiff() >= 2 And background_GetDiff() <= 3 Then
                        fRapid = 20
                    ElseIf background_GetDiff() > 3 Then
                        fRapid = 10
                    End If
                Else
                    If background_GetDiff() < 2 Then
                        fRapid = 15
                    ElseIf background_GetDiff() >= 2 And background_GetDiff() <= 3 Then
                        fRapid = 10
                    ElseIf background_GetDiff() > 3 Then
                        fRapid = 5
                    End If
                End If

            ' Move types 6 to 10 set no timing, so fStopTime, fTurnTime and fRapid stay at zero.
            Case 6

            Case 7

            Case 8

            Case 9

            Case 10

        End Select

        X = pX
        Y = pY
        vUzuCnt = 0

        fCanShot = pCanShot
        fKill = False
        Revise = DFALSE

    End Sub

    Public Sub MoveMain()

        Select Case fMoveType
            Case 0
                MoveSub0()

            Case 1
                MoveSub1()

            Case 2
                MoveSub2()

            Case 3
                MoveSub3()

            Case 4
                MoveSub4()

            Case 5
                MoveSub5()

            Case MoveType.BigZako1
                MoveSub_BigZako1()

            Case MoveType.BigZako2
                MoveSub_BigZako2()

            Case MoveType.BOSS
                MoveSub_Boss()

            Case 6

            Case 7

            Case 8

            Case 9

            Case 10

        End Select

        ' The velocity is applied after the routine, so a change made this tick takes effect at
        ' once.
        Move(sMove.VX, sMove.VY)

        ' vTime wraps at 65535 back to 0, which makes the routine's vTime = 0 start step run
        ' again.
        vTime = (vTime + 1) Mod 65535

    End Sub

    Private Sub MoveSub0()

        ' Each milestone is tested with equality, so it fires once per pass of vTime. For example,
        ' with fStopTime 60 and fTurnTime 70, the enemy moves left at 4 until tick 60, waits until
        ' tick 130, then moves left again.
        If vTime = 0 Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
            If fCanShot = True Then
                Attack_Aiming()
            End If
        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

    End Sub

    Private Sub MoveSub1()

        Dim vVY() As Double = New Double() {-1, 0, 1}

        If vTime = 0 Then
            sMove.VX = 0
            sMove.VY = SPEED
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
            If fCanShot = True Then
                Attack_Aiming()
            End If
        End If

        ' The enemy leaves to the right with a vertical speed picked from vVY and scaled by SPEED,
        ' giving -4, 0 or 4.
        If vTime = fStopTime + fTurnTime Then
            sMove.VX = SPEED
            sMove.VY = vVY(Rnd(2)) * SPEED
        End If

    End Sub

    Private Sub MoveSub2()

        Dim vVY() As Double = New Double() {-1, 0, 1}

        If vTime = 0 Then
            sMove.VX = 0
            sMove.VY = -SPEED
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
            If fCanShot = True Then
                Attack_Aiming()
            End If
        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = SPEED
            sMove.VY = vVY(Rnd(2)) * SPEED
        End If

    End Sub

    Private Sub MoveSub3()

        Dim vVY() As Double = New Double() {-1, 0, 1}

        If vTime = 0 Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

        ' Unlike MoveSub0 to MoveSub2, this routine fires without checking fCanShot.
        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
            Attack_Aiming()
        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = SPEED
            sMove.VY = vVY(Rnd(2)) * SPEED
        End If

    End Sub

    Private Sub MoveSub4()

        'テトラヴィスL:小 テトラヴィスL:中

        If vTime = 0 Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0

        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = 2 * SPEED
            sMove.VY = 0
        End If

        ' Shots fire only while halted, on ticks that are multiples of fRapid. With fTurnTime 15
        ' and fRapid 5, exactly 3 shots come out before the enemy leaves at 8 per tick.
        If vTime >= fStopTime And vTime < (fStopTime + fTurnTime) Then
            If vTime Mod fRapid = 0 Then
                Attack_Baramaki()
            End If
        End If


    End Sub

    Private Sub MoveSub5()

        Dim vRad As Double
        'テトラヴィスL:大
        If vTime = 0 Then
            ' The heading is computed once, at spawn, with speed 2 * SPEED = 8. The enemy never
            ' halts, and fStopTime only triggers the aimed shot.
            vRad = DxAtan2(X + Width / 2, Y + Height / 2)
            sMove.VX = dCos(vRad) * (SPEED * 2)
            sMove.VY = dSin(vRad) * (SPEED * 2)
        End If

        If vTime = fStopTime Then
            If fCanShot = True Then
                Attack_Aiming()
            End If
        End If

    End Sub

    Private Sub MoveSub_BigZako1()
        '大型ザコ:小
        If vTime = 0 Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = SPEED
            sMove.VY = 0
        End If

        ' With a 60-tick halt and fRapid 20, this fires three 3-way spreads.
        If vTime >= fStopTime And vTime < (fStopTime + fTurnTime) Then
            If vTime Mod fRapid = 0 Then
                Attack_nWay(3, 15)
            End If
        End If

    End Sub

    Private Sub MoveSub_BigZako2()
        '大型ザコ:大
        If vTime = 0 Then
            sMove.VX = -SPEED
            sMove.VY = 0
        End If

        If vTime = fStopTime Then
            sMove.VX = 0
            sMove.VY = 0
        End If

        If vTime = fStopTime + fTurnTime Then
            sMove.VX = SPEED
            sMove.VY = 0
        End If

        ' With a 60-tick halt and fRapid 5, this fires 12 spiral shots, each turned PI/8 from the
        ' one before.
        If vTime >= fStopTime And vTime < (fStopTime + fTurnTime) Then
            If vTime Mod fRapid = 0 Then
                Attack_Uzumaki()
            End If
        End If

    End Sub

    Private Sub MoveSub_Boss()

        Dim vMinY As Integer = 50
        Dim vMaxY As Integer = 430
        ' The boss moves only vertically, at 1 pixel per tick.
        Dim vVY() As Integer = New Integer() {-1, 1}

        If vTime = 0 Then
            sMove.VX = 0
            sMove.VY = vVY(Rnd(1))
        End If

        ' The vertical speed flips when the top reaches 50 or the bottom reaches 430, which keeps
        ' the boss bouncing inside that band.
        If Y <= vMinY Or Y + Height >= vMaxY Then
            sMove.VY = -1 * sMove.VY
        End If

        If vTime Mod fRapid = 0 Then
            If background_GetNowStage() Mod 2 <> 0 Then
                ' On odd stages the boss alternates a 5-way and a 4-way spread. On even stages
                ' each volley is two Baramaki shots.
                If vUzuCnt Mod 2 = 0 Then
                    Attack_nWay(5, 15)
                Else
                    Attack_nWay(4, 15)
                End If
                ' vUzuCnt is shared with Attack_Uzumaki. Here it serves only as a 0/1 toggle.
                vUzuCnt = (vUzuCnt + 1) Mod 2
            Else
                For i As Integer = 0 To 1
                    Attack_Baramaki()
                Next
            End If
        End If

    End Sub

    Public Sub Attack_Aiming()

        ' Angle is left as Nothing; AIM_AIMING bullets get their direction inside the Ballet.
        ballet_Create(X + Width / 2, Y + Height / 2, AIM_AIMING, Nothing, True)

    End Sub

    Public Sub Attack_Baramaki()

        Dim vRad As Double
        Dim vShift As Double
        Dim vFlag As Boolean

        ' The base direction comes from DxAtan2 at the sprite centre, and the random shift is
        ' added to it.
        vRad = DxAtan2(X + Width / 2, Y + Height / 2)
        vShift = RandAng(0.785) 'PI / 4 0~(PI/4)ラジアンの範囲でランダム

        ' The large class passes False as the last flag; every other class passes True.
        If EnemyClass = EnemyClasses.LARGE Then
            vFlag = False
        Else
            vFlag = True
        End If

        ballet_Create(X + Width / 2, Y + Height / 2, AIM_RADIAN, vRad + vShift, vFlag)

    End Sub

    Public Sub Attack_nWay(pWay As Integer, pAng As Single)

        Dim vAng As Single
        Dim vRad As Double
        Dim vShift As Boolean

        vAng = RadianToAngle(DxAtan2(X + Width / 2, Y + Height / 2))

        ' The first angle is chosen so the fan is centred on vAng. With 5 ways at 15, it starts at
        ' +30 and steps down to -30. With 4 ways, it starts at 2*15 - 7.5 = +22.5 and steps to
        ' -22.5.
        If pWay Mod 2 = 0 Then
            vAng = vAng + (Int(pWay / 2)) * pAng - pAng / 2
        Else
            vAng = vAng + (Int(pWay / 2)) * pAng
        End If

        If EnemyClass = EnemyClasses.LARGE Then
            vShift = False
        Else
            vShift = True
        End If

        For i As Integer = 0 To pWay - 1
            vRad = AngleToRadian(vAng - pAng * i)
            ballet_Create(X + Width / 2, Y + Height / 2, AIM_RADIAN, vRad, vShift)
        Next

    End Sub

    Private Sub Attack_Uzumaki()

        Dim vRad As Double
        Dim vPitch As Double

        ' The base angle is captured only when the counter is 0. Each 16-shot cycle therefore
        ' turns from a fixed base, and a new aim is taken after each full cycle.
        If vUzuCnt = 0 Then
            vUzuBaseRad = DxAtan2(X + Width / 2, Y + Height / 2)
        End If

        ' Sixteen steps of PI/8 add up to one full turn, after which the counter wraps.
        vPitch = PI / 8
        vRad = vUzuBaseRad + vPitch * vUzuCnt
        ballet_Create(X + Width / 2, Y + Height / 2, AIM_RADIAN, vRad, True)
        vUzuCnt = (vUzuCnt + 1) Mod 16

    End Sub

    Public Sub Damage(pDam As Integer)

        fHP -= pDam

        If fHP <= 0 Then
            ' Above HARD difficulty, a dying enemy fires one last aimed shot.
            If background_GetDiff() > Diff.HARD Then
                Attack_Aiming()
            End If
            fKill = True
        End If

    End Sub

    ''' <summary>
    ''' The class bands match the constructor's HP bands.
    ''' </summary>
    Public ReadOnly Property EnemyClass As Integer
        Get
            If fEnemyType < 3 Then
                Return EnemyClasses.SMALL
            ElseIf fEnemyType = 3 Or fEnemyType = 4 Then
                Return EnemyClasses.MIDDLE
            ElseIf fEnemyType >= 5 Then
                Return EnemyClasses.LARGE
            Else
                Return -1
            End If

        End Get
    End Property

    Public ReadOnly Property HP As Integer
        Get
            Return fHP
        End Get
    End Property

    Public ReadOnly Property IsKill As Boolean
        Get
            Return fKill
        End Get
    End Property

End Class
