''' <summary>
''' Compile-time constants for the play field, pool sizes, speeds and type codes. The SCREEN values
''' define the rectangle (x 160 to 480, y 0 to 480) that the fighter is clamped to and that shots
''' are dropped outside of. The *_MAX values bound the loops over the Val pools, and speeds are
''' pixels per Move call.
''' </summary>
Module modConst
    Public Const SCREEN_X As Integer = 160
    Public Const SCREEN_Y As Integer = 0
    Public Const SCREEN_W As Integer = 320
    Public Const SCREEN_H As Integer = 480
    ''' <summary>
    ''' Each matching Val array is declared with an upper index at least this large.
    ''' </summary>
    Public Const SHOTS_MAX As Integer = 100
    Public Const ENEMIES_MAX As Integer = 100
    Public Const BALLETS_MAX As Integer = 200
    Public Const BOMBS_MAX As Integer = 100
    Public Const ITEMS_MAX As Integer = 50

    ''' <summary>
    ''' The shot types that Shot tests and the values of fNowArm.
    ''' </summary>
    Public Const MULTI_SHOT As Integer = 0
    Public Const LASER As Integer = 1
    ''' <summary>
    ''' Frames between multi-shot volleys; the laser uses 15 / 2, stored as 8.
    ''' </summary>
    Public Const SHOT_RAPID As Integer = 15
    Public Const ZAKO_POP As Integer = 100
    Public Const ZAKO_POP_PTS As Integer = 20
    Public Const ITEM_RAPID As Integer = 30
    Public Const BALLET_RAPID As Integer = 50
    Public Const BALLET_RAPID_PTS As Integer = 30
    ''' <summary>
    ''' Applied separately on each axis, so diagonals move 4 px both ways.
    ''' </summary>
    Public Const MY_SPEED As Integer = 4
    ''' <summary>
    ''' Laser shots travel at twice this.
    ''' </summary>
    Public Const SHOT_SPEED As Integer = 5
    Public Const ENEMY_SPEED As Integer = 3
    Public Const BALLET_SPEED As Integer = 4
    Public Const ENEMY_NORMAL As Integer = 1
    Public Const ENEMY_ZOMBIE As Integer = 2
    Public Const ENEMY_KAO As Integer = 3
    Public Const ENEMY_BOU As Integer = 4
    Public Const ENEMY_S5 As Integer = 5
    Public Const ENEMY_S6 As Integer = 6
    ''' <summary>
    ''' ENEMY_ZAKO contact costs 1 HP; every other type costs 100.
    ''' </summary>
    Public Const ENEMY_ZAKO As Integer = 0
    Public Const ENEMY_MIDBOSS As Integer = 1
    Public Const ENEMY_MAINBOSS As Integer = 2
    Public Const MOVE_QUICK As Integer = 1
    Public Const MOVE_UTURN As Integer = 2
    Public Const MOVE_CHARGE As Integer = 3
    Public Const MOVE_RANDOM As Integer = 4
    Public Const MOVE_FIX As Integer = 5
    Public Const MOVE_STRATE As Integer = 6
    Public Const MOVE_BOSS As Integer = 7
    Public Const BALLET_AIM As Integer = 0
    Public Const BALLET_ANGLE As Integer = 1
    Public Const BALLET_LASER As Integer = 2
    Public Const BALLET_REFLECT As Integer = 3
    ''' <summary>
    ''' BALLET_G_NORMAL bullets cost 1 HP and all other bullet types 2.
    ''' </summary>
    Public Const BALLET_G_NORMAL As Integer = 0
    Public Const BALLET_G_LASER As Integer = 1
    Public Const BALLET_G_REFLECT As Integer = 2
    Public Const STATE_PLAY = 0
    Public Const STATE_ERROR = (-1)
    Public Const STATE_CLEAR = 1
    Public Const STATE_GAMEOVER = 2
    Public Const STATE_RETURN = 3

    ''' <summary>
    ''' DIFF_EASY skips level loss and vBai growth, DIFF_NORMAL adds 1 to vBai, and any other value
    ''' such as DIFF_HARD doubles it.
    ''' </summary>
    Public Const DIFF_EASY = 1
    Public Const DIFF_NORMAL = 0
    Public Const DIFF_HARD = 2

End Module
