''' <summary>
''' The player ship, driven from the joypad once per tick through MoveEx. Each tick it reads the
''' pad, moves (normalising diagonals), fires shots on a fixed rhythm or a laser sized by charge
''' level, and gains charge. It also counts down invincibility. Firing sets ShotFlag or LaserFlag,
''' and these flags are exposed as read-write properties for other code to read and clear. Damage
''' lowers HP, then either sets IsKill or starts invincibility.
''' </summary>
Public Class Fighter
    Inherits Sprite

    Private fHP As Integer
    Private fCharge As Integer
    Private fTime As Integer        '時間
    Private fKill As Boolean        '死亡フラグ
    Private fInvinsible As Integer   '無敵時間
    Private fShotFlag As Boolean    '弾を打ったフラグ
    Private fLaserFlag As Boolean

    Private Const SPEED As Integer = 4
    Private Const RAPID As Integer = 15

    Sub New()
        Handle = ImgLoad("m\fighter.png")
        X = 0
        Y = 240.0 - Height / 2
        fHP = 5
        fCharge = 0
        fTime = 0
        fInvinsible = 0
        fKill = False
        Revise = DTRUE
    End Sub

    Public Sub MoveEx()

        Dim vPad As JoyPadInfo
        Dim vRate As Double
        Dim vX As Double = 0
        Dim vY As Double = 0

        vPad = Stick()

        'アナログ値に換算
        If IntToBool(vPad.Up) Or IntToBool(vPad.Down) Then
            If IntToBool(vPad.Left) Or IntToBool(vPad.Right) Then
                vRate = Math.Sqrt(2)
            Else
                vRate = 1
            End If
        Else
            vRate = 1
        End If

        If IntToBool(vPad.Up) Then
            vY = -SPEED / vRate
        End If

        ' Later checks overwrite earlier ones, so Down wins over Up and Right wins over Left when
        ' both are held.
        If IntToBool(vPad.Down) Then
            vY = SPEED / vRate
        End If

        If IntToBool(vPad.Left) Then
            vX = -SPEED / vRate
        End If

        If IntToBool(vPad.Right) Then
            vX = SPEED / vRate
        End If

        'ショット
        If IntToBool(vPad.GetTrig(sConfig.ShotButton)) AndAlso fTime Mod RAPID = 0 Then
            Me.FireShot()
            ResetCharge()
        End If

        'レーザー
        If IntToBool(vPad.GetTrig(sConfig.LaserButton)) AndAlso ChargeLev() > 0 Then
            'ChargeLev 0:なし 1:小　2:中　3:大
            sound_SEPlay(SE_LASER)
            fLaserFlag = True
            ' ChargeLev is read before ResetCharge, because the reset would drop it to level 0.
            laser_Create(ChargeLev())
            ResetCharge()
        End If

        Move(vX, vY)

        'チャージ
        GainCharge()

        ' fTime wraps at 99999.
        fTime = (fTime + 1) Mod 99999

        If fInvinsible > 0 Then
            fInvinsible -= 1
        End If

    End Sub

    Public Sub FireShot()

        fShotFlag = True
        sound_SEPlay(SE_SHOT)
        For ii As Integer = 0 To 2
            shot_Create(ii)
        Next

    End Sub

    Public Sub GainCharge()

        ' Charge grows 10 per tick. It reaches level 1 after 30 ticks, level 2 after 60 and the
        ' capped level 3 after 100.
        fCharge += 10
        If fCharge > 1000 Then
            fCharge = 1000
        End If

    End Sub

    Public Sub ResetCharge()

        fCharge = 0

    End Sub

    Public Sub Damage()

        ' Invincibility is not checked here; a hit during fInvinsible still costs HP unless the
        ' caller checks IsInvinsible first.
        fHP -= 1

        ' Starting from 5 HP, the fifth counted hit kills. A lethal hit exits before invincibility
        ' is granted.
        If fHP <= 0 Then
            fKill = True
            Exit Sub
        End If

        'ダメージ受けてなおかつ生きてたら無敵状態になる
        fInvinsible = 60

    End Sub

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

    Public ReadOnly Property IsInvinsible As Boolean
        Get
            If fInvinsible > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property Charge As Integer
        Get
            Return fCharge
        End Get
    End Property

    Public ReadOnly Property ChargeLev As Integer
        Get
            ' Level 3 is reached only at the 1000 cap set by GainCharge.
            If fCharge < 300 Then
                Return 0
            ElseIf fCharge >= 300 And fCharge < 600 Then
                Return 1
            ElseIf fCharge >= 600 And fCharge < 1000 Then
                Return 2
            Else
                Return 3
            End If
        End Get
    End Property

    Public Property ShotFlag As Boolean
        Get
            Return fShotFlag
        End Get
        Set(value As Boolean)
            fShotFlag = value
        End Set
    End Property

    Public Property LaserFlag As Boolean
        Get
            Return fLaserFlag
        End Get
        Set(value As Boolean)
            fLaserFlag = value
        End Set
    End Property

End Class
