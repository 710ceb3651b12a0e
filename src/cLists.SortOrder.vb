' Builds sort-order strings and type filter conditions from the site settings held in cProperty.
' SrchSetSortOrder reads six item/direction pairs from HpColor entries chosen by p_intKaiin and
' stores each result in its own p_SortOrder field. WhereBunrui turns the gHp visibility flags into
' a parenthesised OR condition on a type column. GetHPColorIndex and GetHpVisible map a type and
' membership value to an HpColor index or to one of those same visibility flags. Everything is
' read from cProperty, so those settings must be loaded before any call.
Option Explicit On


Partial Public Class cLists


    ''' <summary>
    ''' ソート順設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SrchSetSortOrder()

        Dim strOrder As String = String.Empty
        Dim i As Integer
        ' Base HpColor index: 2 when p_intKaiin is 1, otherwise 0. The K fields read entry
        ' intJissakai and the J fields read entry intJissakai + 1, which matches GetHPColorIndex
        ' with mode 0 or 1.
        Dim intJissakai As Integer
        Dim strSortItemList() As String
        Dim j As Integer
        Dim k As Integer

        'HPデータ色分けより並び順情報の取得
        intJissakai = IIf(p_intKaiin = 1, 2, 0)
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai).strStationSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For i = 0 To UBound(strSortItemList)
            ' One shared direction is appended to every item, with commas only between items.
            ' Items {"A","B"} with direction "DESC" give "A DESC,B DESC". If the split yields no
            ' items, the loop body never runs and the field stays empty.
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(i) & " " & cProperty.HpColor(intJissakai).strStationSortOrder
        Next
        p_SortOrderK = strOrder '賃貸土地サイトソート順
        ' The buffer is reset before each block because strOrder accumulates; without the reset,
        ' the next field would start with the previous field's items.
        strOrder = String.Empty

        'HPデータ色分けより並び順情報の取得
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai + 1).strStationSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For j = 0 To UBound(strSortItemList)
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(j) & " " & cProperty.HpColor(intJissakai + 1).strStationSortOrder
        Next
        p_SortOrderJ = strOrder '住居系サイトソート順
        strOrder = String.Empty

        'HPデータ色分けより並び順情報の取得
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai).strSyuSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For i = 0 To UBound(strSortItemList)
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(i) & " " & cProperty.HpColor(intJissakai).strSyuSortOrder
        Next
        p_SortOrderK2 = strOrder '賃貸土地サイトソート順
        strOrder = String.Empty

        'HPデータ色分けより並び順情報の取得
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai + 1).strSyuSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For j = 0 To UBound(strSortItemList)
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(j) & " " & cProperty.HpColor(intJissakai + 1).strSyuSortOrder
        Next
        p_SortOrderJ2 = strOrder '住居系サイトソート順
        strOrder = String.Empty

        'HPデータ色分けより並び順情報の取得
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai).strSrchSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For i = 0 To UBound(strSortItemList)
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(i) & " " & cProperty.HpColor(intJissakai).strSrchSortOrder
        Next
        p_SortOrderK3 = strOrder '賃貸土地サイトソート順
        strOrder = String.Empty

        'HPデータ色分けより並び順情報の取得
        strSortItemList = cCommon.SortItemsSplit(cProperty.HpColor(intJissakai + 1).strSrchSortItem, "価格,物件番号") '「価格,物件番号」を除外して分解
        For j = 0 To UBound(strSortItemList)
            strOrder = strOrder & IIf(strOrder <> "", ",", "") & strSortItemList(j) & " " & cProperty.HpColor(intJissakai + 1).strSrchSortOrder
        Next
        p_SortOrderJ3 = strOrder '住居系サイトソート順
    End Sub

    ''' <summary>
    ''' 物件種別に関するWHERE条件作成
    ''' </summary>
    ''' <param name="i">0:サイトへの出力設定、1:サイト検索条件に使う物件種別</param>
    ''' <param name="srchFlag">0:　省略　、True:検索条件での物件種別を選択</param>
    ''' <returns></returns>
    Private Function WhereBunrui(ByVal i As Integer, Optional ByVal srchFlag As Boolean = False) As String
        Dim strWhere As String = String.Empty
        Dim strcol As String

        ' srchFlag picks the column name: "物件種別" when True, "種別" otherwise.
        strcol = IIf(srchFlag, "物件", "") & "種別"
        ' With i = 0, the k, m and t flags add values 0, 1 and 2. Any other i uses the z and i
        ' flags for values 3 and 4. With only k and t visible, the result is "(種別 = 0 OR 種別 = 2)
        ' ".
        If i = 0 Then
            '種別
            If cProperty.gHp.blnVisible_k Then strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & strcol & " = 0"
            If cProperty.gHp.blnVisible_m Then strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & strcol & " = 1"
            If cProperty.gHp.blnVisible_t Then strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & strcol & " = 2"

            ' When no flag is set, an empty string is returned so the caller can omit the
            ' condition. Otherwise the closing parenthesis and a trailing space are appended.
            If strWhere = "" Then Return "" Else strWhere = strWhere & IIf(strWhere = "", "", ") ")
        Else
            If cProperty.gHp.blnVisible_z Then strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & strcol & " = 3"
            If cProperty.gHp.blnVisible_i Then strWhere = strWhere & IIf(strWhere = "", "(", " OR ") & strcol & " = 4"
            If strWhere = "" Then Return "" Else strWhere = strWhere & IIf(strWhere = "", "", ") ")
        End If
        Return strWhere
    End Function
    ''' <summary>
    ''' 種別と出力種別からHPカラムのインデックスを求める
    ''' </summary>
    ''' <param name="intMode">種別</param>
    ''' <param name="intKaiin">会員・一般　種別</param>
    ''' <returns></returns>
    Private Function GetHPColorIndex(ByVal intMode As Integer, ByVal intKaiin As Integer) As Integer
        ' Member value 1 with mode 1 gives index 3; value 0 with mode 0 gives 0.
        Return intKaiin * 2 + intMode
    End Function


    ''' <summary>
    ''' 物件種別の表示・非表示取得
    ''' </summary>
    ''' <param name="intSyubetsu">種別</param>
    ''' <returns>True：表示　False:非表示</returns>
    ''' <remarks></remarks>
    Private Function GetHpVisible(ByVal intSyubetsu As Integer) As Boolean
        Dim blnVisible As Boolean = False

        ' A type value that matches none of the cases leaves the result False.
        Select Case intSyubetsu
            Case enumBunrui.kasi
                blnVisible = cProperty.gHp.blnVisible_k '表示非表示
            Case enumBunrui.mansion
                blnVisible = cProperty.gHp.blnVisible_m '表示非表示
            Case enumBunrui.tatemono
                blnVisible = cProperty.gHp.blnVisible_t '表示非表示
            Case enumBunrui.chusyaj
                blnVisible = cProperty.gHp.blnVisible_z '表示非表示
            Case enumBunrui.inquiry
                blnVisible = cProperty.gHp.blnVisible_i '表示非表示
        End Select

        Return blnVisible
    End Function

End Class
