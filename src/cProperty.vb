''' <summary>
''' Holds process-wide state in Shared members, so any form or module can read or replace it without
''' passing an instance around: paths and names as strings, a set of DataTables and DataSets, lists
''' of cDefine item types, string arrays and Boolean flags. Every property is a plain get/set pair
''' over a private Shared field with no checks, so whichever caller assigns last wins, and the value
''' lasts until the process ends. Members with an initializer, such as the String.Empty strings, the
''' lists, gHp and the Hashtable, can be used at once. The DataTables, DataSets, arrays and
''' UpDateDay stay Nothing until some caller assigns them, so any code that reads them must run
''' after that load. A second group of public Shared fields is exposed directly, without property
''' wrappers, next to a small structure and an enum.
''' </summary>
Public Class cProperty

#Region "*** Property項目 ***"

    ''' <summary>
    ''' Filled from Application.StartupPath, the executable's folder, when the class's Shared fields
    ''' are first initialized. The setter can replace it for every caller at once, so paths built
    ''' from it before and after an assignment can differ.
    ''' </summary>
    Private Shared _AppPath As String = System.Windows.Forms.Application.StartupPath

    Public Shared Property AppPath() As String
        Get
            Return _AppPath
        End Get
        Set(ByVal value As String)
            _AppPath = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as String.Empty rather than Nothing, so callers can concatenate or compare it before
    ''' it is assigned without a null check.
    ''' </summary>
    Private Shared _ComputerName As String = String.Empty

    Public Shared Property ComputerName() As String
        Get
            Return _ComputerName
        End Get
        Set(ByVal value As String)
            _ComputerName = value
        End Set
    End Property

    Private Shared _HtmlDir As String = String.Empty

    Public Shared Property HtmlDir() As String
        Get
            Return _HtmlDir
        End Get
        Set(ByVal value As String)
            _HtmlDir = value
        End Set
    End Property

    Private Shared _MapArea As String = String.Empty

    Public Shared Property MapArea() As String
        Get
            Return _MapArea
        End Get
        Set(ByVal value As String)
            _MapArea = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the neighbouring strings it has no initializer, so it reads as Nothing until
    ''' assigned, and calling a String method on it before then throws NullReferenceException.
    ''' </summary>
    Private Shared _UpDateDay As String

    Public Shared Property UpDateDay() As String
        Get
            Return _UpDateDay
        End Get
        Set(ByVal value As String)
            _UpDateDay = value
        End Set
    End Property

    ''' <summary>
    ''' The DataTable and DataSet fields from here on have no initializer and are Nothing until a
    ''' caller assigns them. The getter hands out the stored reference itself, so rows added or
    ''' removed through one caller's variable are seen by every other reader.
    ''' </summary>
    Private Shared _DtBukken As DataTable

    Public Shared Property DtBukken() As DataTable
        Get
            Return _DtBukken
        End Get
        Set(ByVal value As DataTable)
            _DtBukken = value
        End Set
    End Property

    Private Shared _DtPicture As DataTable

    Public Shared Property DtPicture() As DataTable
        Get
            Return _DtPicture
        End Get
        Set(ByVal value As DataTable)
            _DtPicture = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from _DtPicture, and neither setter touches the other, so assigning one leaves
    ''' the other as it was.
    ''' </summary>
    Private Shared _dsPicture As DataSet

    Public Shared Property dsPicture() As DataSet
        Get
            Return _dsPicture
        End Get
        Set(ByVal value As DataSet)
            _dsPicture = value
        End Set
    End Property

    Private Shared _DtEnsen As DataTable

    Public Shared Property DtEnsen() As DataTable
        Get
            Return _DtEnsen
        End Get
        Set(ByVal value As DataTable)
            _DtEnsen = value
        End Set
    End Property

    Private Shared _DtEki As DataTable

    Public Shared Property DtEki() As DataTable
        Get
            Return _DtEki
        End Get
        Set(ByVal value As DataTable)
            _DtEki = value
        End Set
    End Property

    Private Shared _DtSrch As DataTable

    Public Shared Property DtSrch() As DataTable
        Get
            Return _DtSrch
        End Get
        Set(ByVal value As DataTable)
            _DtSrch = value
        End Set
    End Property

    Private Shared _DtSrchGr As DataTable

    Public Shared Property DtSrchGr() As DataTable
        Get
            Return _DtSrchGr
        End Get
        Set(ByVal value As DataTable)
            _DtSrchGr = value
        End Set
    End Property

    Private Shared _DtFixedKey As DataTable

    Public Shared Property DtFixedKey() As DataTable
        Get
            Return _DtFixedKey
        End Get
        Set(ByVal value As DataTable)
            _DtFixedKey = value
        End Set
    End Property

    Private Shared _DtTokushoku As DataTable

    Public Shared Property DtTokushoku() As DataTable
        Get
            Return _DtTokushoku
        End Get
        Set(ByVal value As DataTable)
            _DtTokushoku = value
        End Set
    End Property

    Private Shared _DtTokusen As DataTable

    Public Shared Property DtTokusen() As DataTable
        Get
            Return _DtTokusen
        End Get
        Set(ByVal value As DataTable)
            _DtTokusen = value
        End Set
    End Property

    Private Shared _DtArea As DataTable

    Public Shared Property DtArea() As DataTable
        Get
            Return _DtArea
        End Get
        Set(ByVal value As DataTable)
            _DtArea = value
        End Set
    End Property

    Private Shared _DtAreaEki As DataTable

    Public Shared Property DtAreaEki() As DataTable
        Get
            Return _DtAreaEki
        End Get
        Set(ByVal value As DataTable)
            _DtAreaEki = value
        End Set
    End Property

    Private Shared _DtTou As DataTable

    Public Shared Property DtTou() As DataTable
        Get
            Return _DtTou
        End Get
        Set(ByVal value As DataTable)
            _DtTou = value
        End Set
    End Property

    Private Shared _DtTouBukken As DataTable

    Public Shared Property DtTouBukken() As DataTable
        Get
            Return _DtTouBukken
        End Get
        Set(ByVal value As DataTable)
            _DtTouBukken = value
        End Set
    End Property

    ''' <summary>
    ''' Set only through its own property, like every other member here, so nothing in this class
    ''' keeps it in step with _DtEki.
    ''' </summary>
    Private Shared _DtEkiPrev As DataTable

    Public Shared Property DtEkiPrev() As DataTable
        Get
            Return _DtEkiPrev
        End Get
        Set(ByVal value As DataTable)
            _DtEkiPrev = value
        End Set
    End Property

    Private Shared _DtDetailPrev As DataTable

    Public Shared Property DtDetailPrev() As DataTable
        Get
            Return _DtDetailPrev
        End Get
        Set(ByVal value As DataTable)
            _DtDetailPrev = value
        End Set
    End Property

    Private Shared _DtShubetu As DataTable

    Public Shared Property DtShubetu() As DataTable
        Get
            Return _DtShubetu
        End Get
        Set(ByVal value As DataTable)
            _DtShubetu = value
        End Set
    End Property

    Private Shared _DtPriceChange As DataTable

    Public Shared Property DtPriceChange() As DataTable
        Get
            Return _DtPriceChange
        End Get
        Set(ByVal value As DataTable)
            _DtPriceChange = value
        End Set
    End Property

    ''' <summary>
    ''' A separate field from _DtPriceChange, and neither setter updates the other.
    ''' </summary>
    Private Shared _DsPriceChange As DataSet

    Public Shared Property DsPriceChange() As DataSet
        Get
            Return _DsPriceChange
        End Get
        Set(ByVal value As DataSet)
            _DsPriceChange = value
        End Set
    End Property

    Private Shared _DtAddTag As DataTable

    Public Shared Property DtAddTag() As DataTable
        Get
            Return _DtAddTag
        End Get
        Set(ByVal value As DataTable)
            _DtAddTag = value
        End Set
    End Property

    Private Shared _DtMadori As DataTable

    Public Shared Property DtMadori() As DataTable
        Get
            Return _DtMadori
        End Get
        Set(ByVal value As DataTable)
            _DtMadori = value
        End Set
    End Property

    Private Shared _DtLocalInfo As DataTable

    Public Shared Property DtLocalInfo() As DataTable
        Get
            Return _DtLocalInfo
        End Get
        Set(ByVal value As DataTable)
            _DtLocalInfo = value
        End Set
    End Property

    Private Shared _DtRank As DataTable

    Public Shared Property DtRank() As DataTable
        Get
            Return _DtRank
        End Get
        Set(ByVal value As DataTable)
            _DtRank = value
        End Set
    End Property

    ''' <summary>
    ''' Created eagerly, so gHp is never Nothing unless a caller explicitly assigns Nothing through
    ''' the setter.
    ''' </summary>
    Private Shared _gHp As cDefine.HP_COLOR_CLASS = New cDefine.HP_COLOR_CLASS

    Public Shared Property gHp() As cDefine.HP_COLOR_CLASS
        Get
            Return _gHp
        End Get
        Set(ByVal value As cDefine.HP_COLOR_CLASS)
            _gHp = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, so a For Each over HpColor runs zero times instead of throwing
    ''' before any colours are loaded. Assigning through the setter swaps the whole list, and
    ''' readers still holding the old reference keep the old contents.
    ''' </summary>
    Private Shared _HpColor As List(Of cDefine.HP_CATEGORY_COLOR_CLASS) = New List(Of cDefine.HP_CATEGORY_COLOR_CLASS)

    Public Shared Property HpColor() As List(Of cDefine.HP_CATEGORY_COLOR_CLASS)
        Get
            Return _HpColor
        End Get
        Set(ByVal value As List(Of cDefine.HP_CATEGORY_COLOR_CLASS))
            _HpColor = value
        End Set
    End Property

    ''' <summary>
    ''' Array fields without an initializer are Nothing, so reading pShintikuNo.Length before
    ''' assignment throws. Callers must test for Nothing, not for a length of 0.
    ''' </summary>
    Private Shared _pShintikuNo() As String

    Public Shared Property pShintikuNo() As String()
        Get
            Return _pShintikuNo
        End Get
        Set(ByVal value As String())
            _pShintikuNo = value
        End Set
    End Property

    Private Shared _strSyubetuM() As String

    Public Shared Property strSyubetuM() As String()
        Get
            Return _strSyubetuM
        End Get
        Set(ByVal value As String())
            _strSyubetuM = value
        End Set
    End Property

    ''' <summary>
    ''' Initialized to an empty list for the same reason as _HpColor, so Count is 0 rather than an
    ''' exception before loading.
    ''' </summary>
    Private Shared _uTokusen As List(Of cDefine.TOKUSEN_ITEM_CLASS) = New List(Of cDefine.TOKUSEN_ITEM_CLASS)

    Public Shared Property uTokusen() As List(Of cDefine.TOKUSEN_ITEM_CLASS)
        Get
            Return _uTokusen
        End Get
        Set(ByVal value As List(Of cDefine.TOKUSEN_ITEM_CLASS))
            _uTokusen = value
        End Set
    End Property

    Private Shared _uTrain As List(Of cDefine.TRAIN_CLASS) = New List(Of cDefine.TRAIN_CLASS)

    Public Shared Property uTrain() As List(Of cDefine.TRAIN_CLASS)
        Get
            Return _uTrain
        End Get
        Set(ByVal value As List(Of cDefine.TRAIN_CLASS))
            _uTrain = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean flags here start False and change only when a caller sets them. Nothing in this
    ''' class resets them.
    ''' </summary>
    Private Shared _blnFtpClient As Boolean = False

    Public Shared Property blnFtpClient() As Boolean
        Get
            Return _blnFtpClient
        End Get
        Set(ByVal value As Boolean)
            _blnFtpClient = value
        End Set
    End Property

    Private Shared _blnZipUpload As Boolean = False

    Public Shared Property blnZipUpload() As Boolean
        Get
            Return _blnZipUpload
        End Get
        Set(ByVal value As Boolean)
            _blnZipUpload = value
        End Set
    End Property

    Private Shared _PROGRE As Boolean = False

    Public Shared Property PROGRE() As Boolean
        Get
            Return _PROGRE
        End Get
        Set(ByVal value As Boolean)
            _PROGRE = value
        End Set
    End Property

#End Region

#Region "*** public項目 ***"

    ''' <summary>
    ''' The fields in this region are public Shared fields, not properties, so any code can assign
    ''' them directly, and they cannot be used where a property is required, such as data binding.
    ''' Each starts as String.Empty.
    ''' </summary>
    Public Shared _souBukken As String = String.Empty

    Public Shared _akiBukken As String = String.Empty

    Public Shared _seiyakuBukken As String = String.Empty

    Public Shared _syoudanBukken As String = String.Empty

    Public Shared _hpKoukai As String = String.Empty

    Public Shared _hpMiKoukai As String = String.Empty

    Public Shared _newBukken As String = String.Empty

    Public Shared _kaiinBukken As String = String.Empty

    ''' <summary>
    ''' Created eagerly and shared by all callers. Keys and values are stored as Object, so readers
    ''' must cast what they get back, and a missing key returns Nothing rather than throwing.
    ''' </summary>
    Public Shared _userKeys As Hashtable = New Hashtable

    ''' <summary>
    ''' A Structure, so each element of _keyCollection is a value. Copying an element into a local
    ''' and changing Name or Value there leaves the array entry unchanged, so edits must go through
    ''' the array index.
    ''' </summary>
    Public Structure KeyCollections
        Public Name As String
        Public Value As String
    End Structure

    ''' <summary>
    ''' Nothing until a caller assigns or ReDims it, so indexing it first, for example
    ''' _keyCollection(0), throws NullReferenceException.
    ''' </summary>
    Public Shared _keyCollection() As KeyCollections = Nothing

#End Region

    ''' <summary>
    ''' The only member has the value 1, so a variable of this type left at its default of 0 matches
    ''' no named member, and comparing it with ENUM_FREE_USER_TYPE gives False.
    ''' </summary>
    Public Enum ENUM_SYSTEM_TYPE
        ENUM_FREE_USER_TYPE = 1
    End Enum

End Class
