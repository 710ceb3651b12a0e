''' <summary>
''' 一覧・詳細作成で使う列挙型
''' </summary>
Public Module cEnum

    ''' <summary>
    ''' Both members are 0 and 1, so a stored 0/1 flag maps directly with CType; any other integer
    ''' also converts without error but matches no member.
    ''' </summary>
    Public Enum ENUM_ONOFF
        オフ = 0
        オン = 1
    End Enum

    Public Enum ENUM_KAIIN
        一般 = 0
        会員 = 1
    End Enum

    Public Enum ENUM_KYOJIGYO
        居住用 = 0
        事業用 = 1
    End Enum

    Public Enum ENUM_MAKEMODE
        エリア別物件一覧 = 0
        駅別物件一覧 = 1
    End Enum

    ''' <summary>
    ''' Only 5 has a name; other integers cast to this type become unnamed values.
    ''' </summary>
    Public Enum ENUM_PICTURE_KIND
        動画 = 5
    End Enum

    ''' <summary>
    ''' Values run 0 to 4 with no gaps.
    ''' </summary>
    Public Enum C_Syubetu
        K_KODATE = 0
        K_MANSION = 1
        K_TOCHI = 2
        J_ZENBU = 3
        J_ICHIBU = 4
    End Enum

    Public Enum enumBunrui
        kasi = 0
        mansion = 1
        tatemono = 2
        chusyaj = 3
        inquiry = 4
    End Enum

    Public Enum Shubetu_INDEX
        Uri_Tikunai = 0
        Uri_Central = 1
        Uri_Tochi = 2
        Tosi = 3
        TosiKindai = 4
    End Enum

    '公開オプション
    Public Enum HP_INDEX
        kouIdma = 0
        mirapoX = 1
        Dears = 2
    End Enum

    '物件分類
    Public Enum BUKKEN_CLASS
        BUY_CONTRACT = 0
        BUY_ORDER = 1
    End Enum

    Public Enum SYUBETSU
        SYUBETSU_TOCHI = 2
    End Enum

    '公開オプション
    Public Enum PRIVATE_NO
        ''' <summary>
        ''' Numbering starts at 2; 0 and 1 have no member.
        ''' </summary>
        PNO_PRIVATE_PROC = 2
        PNO_PRIVATE = 3
    End Enum

    '詳細ページ（0:一般、1:会員）
    Public Enum USE_FLD
        FLD_ALL = 0
        FLD_SHOSAI = 1
    End Enum

    Public Enum TEST_MODE
        TEST = 1
    End Enum

    Public Enum PhoneType
        Pho_YES = 1
    End Enum

    ''' <summary>
    ''' The first member shares the enum's name, so it is written CDET_HEAD.CDET_HEAD.
    ''' </summary>
    Public Enum CDET_HEAD
        CDET_HEAD = 0
        CDET_MANSION = 1
        CDET_TOCHI = 2
        CDET_ZAITAKU = 3
        CDET_ITAKU = 4
    End Enum

    ''' <summary>
    ''' Being a structure, assigning it to another variable copies the Kcl field rather than sharing
    ''' it.
    ''' </summary>
    Public Structure EkiKcl_Struct_k
        Public Kcl As Integer
    End Structure

    Public Structure EkiName_Struct
        Public Name As String
    End Structure

End Module
