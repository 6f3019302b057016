' Holds the globals, constants and enums that the other modules share, and ConfigLoad, which fills
' WindowMode, sTitle and sConfig from config.ini through EasyIni's GetValue. Func holds the
' current FUNC_ processing number. The SCREEN_ constants bound the play area that Sprite.Move
' clamps to or reports leaving.
Imports EasyIni.ConfigFile

Module ValiableAndConstModule

    'ウィンドウモードで起動するか
    Public WindowMode As Integer

    'ウィンドウモード時のタイトルバーに表示する文字列
    Public sTitle As String

    '画像保管用ハンドル
    Public aHndNum(10) As Integer

    '現在の処理番号
    Public Func As Integer

    'コンフィグ変数
    Public sConfig As Config

    'フォントハンドル
    Public hndDrawFont As Integer

    'ゲームコンフィグ
    Public Structure Config
        Dim showFPS As Boolean
        Dim showHit As Boolean
        Dim ShotButton As Integer
        Dim LaserButton As Integer
    End Structure

    'キャラ管理構造体
    Public Structure MoveInfo
        Dim VX As Double
        Dim VY As Double
    End Structure

    '定数群
    Public Const SCREEN_X As Integer = 0
    ''' <summary>
    ''' The play area starts 40 pixels down, so it spans y 40 to 440 and x 0 to 640.
    ''' </summary>
    Public Const SCREEN_Y As Integer = 40
    Public Const SCREEN_W As Integer = 640
    Public Const SCREEN_H As Integer = 400
    ''' <summary>
    ''' DTRUE and DFALSE are integer flags, used for Sprite's Revise and Out and as DrawGraph's
    ''' transparency argument.
    ''' </summary>
    Public Const DTRUE As Integer = 1
    Public Const DFALSE As Integer = 0
    ''' <summary>
    ''' The FUNC_ values are spaced by 100, with stage setup at 250 between play setup and main
    ''' play.
    ''' </summary>
    Public Const FUNC_INIT As Integer = 0
    Public Const FUNC_TITLE As Integer = 100
    Public Const FUNC_PLAYINIT As Integer = 200
    Public Const FUNC_STAGEINIT As Integer = 250
    Public Const FUNC_MAIN As Integer = 300
    Public Const FUNC_CLEAR As Integer = 400
    Public Const FUNC_GAMEOVER As Integer = 500
    Public Const FUNC_QUIT As Integer = 600
    Public Const AIM_AIMING As Integer = 0
    Public Const AIM_RADIAN As Integer = 1
    '数字系
    Public Const NUM_WIDTH As Integer = 24
    Public Const NUM_HEIGHT As Integer = 24
    Public Const NUMDRAW_WIDTH As Integer = 16
    ''' <summary>
    ''' Move types above 10, so that they meet none of the Case 0 to Case 10 of Enemy.
    ''' </summary>
    Public Enum MoveType
        BigZako1 = 11
        BigZako2 = 12
        BOSS = 13
    End Enum
    Public Enum Diff
        EASYEST = 0
        EASY = 1
        NORMAL = 2
        HARD = 3
    End Enum
    Public Enum EnemyClasses
        SMALL = 0
        MIDDLE = 1
        LARGE = 2
    End Enum
    ''' <summary>
    ''' Image indexes of enemy_LoadImage; BOSS_A + BossKind is boss1 or boss2.
    ''' </summary>
    Public Enum EnemyType
        BIG_ZAKO_S = 3
        BIG_ZAKO_L = 4
        BOSS_A = 5
    End Enum
    Public Enum BossKind
        STAGE1 = 0
        STAGE2 = 1
    End Enum
    Public Enum SEKind
        ''' <summary>
        ''' These take the values of SE_CRASH1 and SE_CRASH2, so either name refers to the same
        ''' sound.
        ''' </summary>
        SMALL_EXPLOSION = SE_CRASH1
        LARGE_EXPLOSION = SE_CRASH2
    End Enum

    ''' <summary>
    ''' Each value comes back from GetValue as a string, so a non-numeric entry makes CInt throw at
    ''' that key and stops the load there.
    ''' </summary>
    Public Sub ConfigLoad() '設定ファイルを読込む
        Const vFile As String = "config.ini"
        WindowMode = CInt(GetValue(vFile, "Window", "WindowMode"))
        sTitle = GetValue(vFile, "Window", "Title")
        sConfig.showFPS = IntToBool(CInt(GetValue(vFile, "Config", "ShowFPS")))
        sConfig.showHit = IntToBool(CInt(GetValue(vFile, "Config", "ShowHit")))
        sConfig.ShotButton = CInt(GetValue(vFile, "Config", "ShotButton"))
        sConfig.LaserButton = CInt(GetValue(vFile, "Config", "LaserButton"))
    End Sub
End Module
