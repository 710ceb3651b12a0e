''' <summary>
''' 一覧・詳細作成で使う定数
''' </summary>
Public Module cConst

    Public Const C0 As Integer = 0
    Public Const C1 As Integer = 1
    Public Const C2 As Integer = 2
    Public Const C10 As Integer = 10
    Public Const C21 As Integer = 21

    '徒歩表示モード
    Public Const NASI As Integer = 0

    '画像公開方式
    Public Const gc_IMG_TYPE_KAIIN As Integer = 2
    ''' <summary>
    ''' Together with gc_IMG_TYPE_KAIIN (2), this is one of the two 画像公開方式 values that put a member
    ''' link in place of member-only images on public detail pages.
    ''' </summary>
    Public Const gc_IMG_TYPE_EXCEPT_VIEW_AREA_IMP As Integer = 3

End Module
