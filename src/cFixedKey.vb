' Defines placeholder tokens of the form "[[ %name% ]]" for company, contact, customer, date and
' property-count fields, and holds settings fixed at construction. Creating an instance resets
' cProperty._keyCollection to a one-element array, so keys gathered earlier are dropped. The
' constructor's Boolean then sets p_UraHtmlFlg, p_intKaiin and p_strLinkTarget together. Dispose
' only records that it has run.
Option Strict Off
Option Explicit On


Partial Public Class cFixedKey
    Implements IDisposable
#Region "宣言 - クラス変数"
    Private disposedValue As Boolean        ' 重複する呼び出しを検出するには
    'URLタイプのビットフラグ
    Private p_UraHtmlFlg As Boolean
    Private p_intKaiin As Integer
    Private p_strLinkTarget As String

    ''' <summary>
    ''' Set once in the constructor from its optional argument, which is False when omitted.
    ''' </summary>
    Dim m_touMode As Boolean

#End Region

#Region "宣言 - 定数"
    ''' <summary>
    ''' Every key is wrapped in "[[ %" and "% ]]", with the spaces and percent signs part of the
    ''' string value.
    ''' </summary>
    Private Const FIXED_KEY_COMPANY As String = "[[ %会社名% ]]"        '会社名
    Private Const FIXED_KEY_EMAIL As String = "[[ %Email% ]]"           'EMAILアドレス
    Private Const FIXED_KEY_TEL As String = "[[ %TEL% ]]"               'TEL
    Private Const FIXED_KEY_FAX As String = "[[ %FAX% ]]"               'FAX
    Private Const FIXED_KEY_ADDRESS As String = "[[ %住所% ]]"          '住所
    Private Const FIXED_KEY_URL As String = "[[ %URL% ]]"               '会社URL
    Private Const FIXED_KEY_PH_URL As String = "[[ %携帯用URL% ]]"     '携帯用URL
    Private Const FIXED_KEY_CUSTNAME As String = "[[ %顧客名% ]]"       '顧客名
    Private Const FIXED_KEY_LAST_CUSTNAME As String = "[[ %顧客名(姓)% ]]"       '顧客名(姓)
    Private Const FIXED_KEY_FIRST_CUSTNAME As String = "[[ %顧客名(名)% ]]"       '顧客名(名)
    Private Const FIXED_KEY_TANTONAME As String = "[[ %担当者% ]]"      '担当者
    Private Const FIXED_KEY_CUSTOFFICE As String = "[[ %勤務先% ]]"     '勤務先
    Private Const FIXED_KEY_CUSTSECTION As String = "[[ %部署名% ]]"    '部署
    Private Const FIXED_KEY_CUSTPOST As String = "[[ %役職% ]]"         '役職
    Private Const FIXED_KEY_AGENTNAME As String = "[[ %業者名% ]]"      '業者名
    Private Const FIXED_KEY_TODAY As String = "[[ %本日% ]]"            '本日
    Private Const FIXED_KEY_ALL_COUNT As String = "[[ %全物件数% ]]"            '物件数
    Private Const FIXED_KEY_OPEN_COUNT As String = "[[ %空き物件数% ]]"        '物件数
    Private Const FIXED_KEY_REACH_COUNT As String = "[[ %成約物件数% ]]"        '物件数
    Private Const FIXED_KEY_SYODAN_COUNT As String = "[[ %商談中件数% ]]"        '物件数
    Private Const FIXED_KEY_HPUP_COUNT As String = "[[ %HP公開数% ]]"                       '物件数
    Private Const FIXED_KEY_NONE_HPUP_COUNT As String = "[[ %HP未公開数% ]]"           '物件数
    Private Const FIXED_KEY_NEW_COUNT As String = "[[ %新着全物件数% ]]"
    Private Const FIXED_KEY_MEMBER_COUNT As String = "[[ %会員物件数% ]]"
#End Region

    ''' <summary>
    ''' マッチングしたフレーム中のKEY項目のみを保持させる
    ''' </summary>
    ''' <remarks></remarks>
    Private _matchKey As String() = Nothing

#Region "入出力 - プロパティ"
    ''' <summary>
    ''' The constructor never assigns this field, so it keeps the structure's default value.
    ''' </summary>
    Private struct As cDefine.STRUCT_BUKKENMAXMIN
#End Region

#Region "処理 - Sub/Function"
    ''' <summary>
    ''' The cache is reached through the class name rather than this instance, so constructing a
    ''' second object also empties what the first one collected.
    ''' </summary>
    Public Sub New(ByVal blnKaiinflg As Boolean, Optional ByVal touMode As Boolean = False)
        'キャッシュ初期化
        ReDim cProperty._keyCollection(0)

        'URL設定
        p_UraHtmlFlg = blnKaiinflg
        ' True gives p_intKaiin 1 and a link prefix of "../"; False gives 0 and an empty prefix.
        If blnKaiinflg Then
            p_intKaiin = 1
        Else
            p_intKaiin = 0
        End If

        'リンクパス
        If blnKaiinflg Then
            p_strLinkTarget = "../"
        Else
            p_strLinkTarget = ""
        End If

        ' 投げ込みチラシモード時はフラグ建つ（初期値はFalse）
        m_touMode = touMode
    End Sub

#End Region

#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guarded block is empty, so a repeated call only sets the flag again and releases
        ' nothing.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic による Dispose メソッドの定義を追加して、正しく実装されたメソッド 'Dispose' をオーバーライドします。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    '固定キーマスタ.モード
    Public Enum FIXED_KEY_MODE
        ''' <summary>
        ''' The values are written out explicitly, so reordering the members does not change the
        ''' numbers.
        ''' </summary>
        enmBukkenSearch = 0
        enmUseFixedKey = 1
        enmTeikeiFixedKey = 2
    End Enum

End Class
