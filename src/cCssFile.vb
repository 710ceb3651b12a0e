''' <summary>
''' Builds the relative path of the stylesheet for a page from four settings: page type, member
''' type, data type and device type. The constructor sets defaults, callers adjust the properties,
''' and then GetCssFileName combines them. It puts together a file name from prefixes and a
''' page-specific suffix under "option/". Unless only the bare name is requested, it also puts a
''' "../" prefix in front, one for each directory level the page sits below the base.
''' </summary>
Public Class cCssFile
    'ページで使用するスタイルシートの改行内容を格納する変数
    ' 0 - ページ種別
    ' 1 - メンバー種別
    ' 2 - データ種別
    ' 3 - デバイス種別
    ' 4 - ページ配置階層

    ''' <summary>
    ''' ページ種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ENUM_PAGE_TYPE
        BUKKEN_LIST_PAGE = 0        '物件一覧ページ
        STATION_PAGE = 1
        ''' <summary>
        ''' Takes the implicit value 2; this is the only page type that adds two extra directory
        ''' levels in GetCssFileName.
        ''' </summary>
        DESCRIPTON_PAGE             '物件詳細ページ
    End Enum

    ''' <summary>
    ''' メンバー種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ENUM_MEMBER_TYPE
        ''' <summary>
        ''' On PC this adds neither a name prefix nor a directory level, so the name starts directly
        ''' with the data or page part.
        ''' </summary>
        NOTHING_MEMBER = -1
        NORMAL_MODE = 0             'メンバー外コンテンツページ
        MEMBER_MODE                 'メンバー内のコンテンツ


    End Enum

    ''' <summary>
    ''' データ種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ENUM_DATA_TYPE
        NOTHING_DATA = -1
        ''' <summary>
        ''' Follows -1 implicitly, so KYOJYU_MODE is 0 and JIGYOU_MODE is 1; the data type only
        ''' affects PC file names.
        ''' </summary>
        KYOJYU_MODE                 '居住
        JIGYOU_MODE                 '事業

    End Enum

    ''' <summary>
    ''' デバイス種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ENUM_DEVICE_TYPE

        PC_DEVICE = 0
        MOBILE_DEVICE
    End Enum

    ''' <summary>
    ''' These backing fields hold the only state read by GetCssFileName, so a name always reflects
    ''' the latest property values.
    ''' </summary>
    Dim _m_PageType As ENUM_PAGE_TYPE
    Dim _m_MemberType As ENUM_MEMBER_TYPE
    Dim _m_DataType As ENUM_DATA_TYPE
    Dim _m_DeviceType As ENUM_DEVICE_TYPE

    Public Property m_PageType() As ENUM_PAGE_TYPE
        Get
            Return _m_PageType
        End Get
        Set(ByVal value As ENUM_PAGE_TYPE)
            _m_PageType = value
        End Set
    End Property

    Public Property m_MemberType() As ENUM_MEMBER_TYPE
        Get
            Return _m_MemberType
        End Get
        Set(ByVal value As ENUM_MEMBER_TYPE)
            _m_MemberType = value
        End Set
    End Property

    Public Property m_DataType() As ENUM_DATA_TYPE
        Get
            Return _m_DataType
        End Get
        Set(ByVal value As ENUM_DATA_TYPE)
            _m_DataType = value
        End Set
    End Property

    Public Property m_DeviceType() As ENUM_DEVICE_TYPE
        Get
            Return _m_DeviceType
        End Get
        Set(ByVal value As ENUM_DEVICE_TYPE)
            _m_DeviceType = value
        End Set
    End Property

    ''' <summary>
    ''' With these defaults, GetCssFileName() returns "option/bukken_page.css" with no "../" prefix.
    ''' </summary>
    Sub New()
        'ページタイプ
        Me.m_PageType = ENUM_PAGE_TYPE.BUKKEN_LIST_PAGE
        'メンバー状態
        Me.m_MemberType = ENUM_MEMBER_TYPE.NOTHING_MEMBER
        'メンバーデータ 物件
        Me.m_DataType = ENUM_DATA_TYPE.NOTHING_DATA
        'デバイス タイプ
        Me.m_DeviceType = ENUM_DEVICE_TYPE.PC_DEVICE
    End Sub

    '2016-07-28
    ''' <summary>
    ''' ディレクトリ構成をもったファイル名を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCssFileName(Optional ByVal blnFileNameOnly As Boolean = False) As String

        ' Collects the "../" steps separately from the name, because they are only put in front
        ' when blnFileNameOnly is False.
        Dim dimDirChangeStr As String = ""
        Dim strFileName As String = ""

        'ディレクトリ、ファイル名設定処理
        If blnFileNameOnly = False Then
            strFileName = "option/"
        End If

        Select Case Me.m_DeviceType
            Case ENUM_DEVICE_TYPE.PC_DEVICE
                Select Case Me.m_MemberType
                    Case ENUM_MEMBER_TYPE.NORMAL_MODE
                        strFileName += "normal_"
                    Case ENUM_MEMBER_TYPE.MEMBER_MODE
                        strFileName += "kaiin_"
                        ' Member pages on PC sit one directory deeper, so one more level is needed
                        ' to reach the stylesheet.
                        dimDirChangeStr += "../"
                End Select

                Select Case Me.m_DataType
                    Case ENUM_DATA_TYPE.KYOJYU_MODE
                        strFileName += "kyojyu_"      '居住
                    Case ENUM_DATA_TYPE.JIGYOU_MODE
                        strFileName += "jigyou_"      '事業
                End Select
            ' Mobile ignores the data type and gives members no name prefix; it only adds one more
            ' "../" for them.
            Case ENUM_DEVICE_TYPE.MOBILE_DEVICE
                strFileName += "ph_"      'スマートフォン
                dimDirChangeStr += "../"  '一つ上のディレクトリ

                If Me.m_MemberType = ENUM_MEMBER_TYPE.MEMBER_MODE Then
                    dimDirChangeStr += "../"
                End If

        End Select

        'ページ種別
        Select Case Me.m_PageType
            Case ENUM_PAGE_TYPE.BUKKEN_LIST_PAGE
                strFileName += "bukken_page.css"
            Case ENUM_PAGE_TYPE.STATION_PAGE
                strFileName += "station_page.css"
            Case ENUM_PAGE_TYPE.DESCRIPTON_PAGE
                strFileName += "description_page.css"
                dimDirChangeStr += "../../"   '二つ上のディレクトリ
        End Select

        ' Example: mobile, member mode and description page give "../" + "../" + "../../" +
        ' "option/ph_description_page.css"; with blnFileNameOnly set, the result is
        ' "ph_description_page.css".
        If blnFileNameOnly = False Then
            strFileName = dimDirChangeStr + strFileName
        End If

        Return strFileName
    End Function

End Class
