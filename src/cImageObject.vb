' Builds the picture list for one property number by selecting rows from in-memory picture tables,
' deriving a relative path and an absolute file path for each row, and keeping only the entries
' that pass the visibility and existence checks. GetPhoto and GetPhotoMobile store the property
' number, the row's kind and its display order in the class fields before calling the private path
' helpers, because those helpers read the fields instead of taking parameters. GetDirectoryNo
' turns kind plus display order into the folder name, and both the relative and the absolute path
' builders use it. Errors are logged and give an empty or partial list, or False.
Imports System.Text
Public Class cImageObject

    ''' <summary>
    ''' Set again for every row inside the loops, and read by GetDirectoryNo, GetFilePath,
    ''' GetFilePathAbs and GetMoviePath, so a row's values must be in place before any of those
    ''' helpers is called.
    ''' </summary>
    Private intPicKind As Integer
    Private lngBknNo As Long
    Private intPrevNo As Integer

    ''' <summary>
    ''' 物件種別
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intBknKind As Integer = -1

    ''' <summary>
    ''' モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intMode As Integer = 0

    ''' <summary>
    ''' 詳細かどうか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property blnDetail As Boolean = False

    ''' <summary>
    ''' プロパティの初期化
    ''' </summary>
    ''' <param name="BknKind"></param>
    ''' <param name="Mode"></param>
    ''' <remarks></remarks>
    Public Sub InitProperty(ByVal BknKind As Integer, Optional ByVal Mode As Integer = 0, Optional ByVal Detail As Boolean = False)
        ' A BknKind below zero makes GetPhoto look the kind up from DtBukken on its next call.
        intBknKind = BknKind
        intMode = Mode
        blnDetail = Detail
    End Sub

    ''' <summary>
    ''' 画像情報取得
    ''' </summary>
    ''' <param name="BukkenNo">物件番号</param>
    ''' <param name="PictKind">画像の種類</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPhoto(ByVal BukkenNo As Long, Optional ByVal PictKind As cDefine.PIC_KIND = cDefine.PIC_KIND.Pict_All, Optional ByVal PictCount As Integer = 0) As List(Of cDefine.PICTURE_DATA_CLASS)

        Dim rtnSyubetu As Integer

        ' Must be set before GetBukkenKind runs, because that lookup filters on lngBknNo.
        lngBknNo = BukkenNo
        '物件種別取得
        If intBknKind < 0 Then intBknKind = GetBukkenKind()

        Dim lstPicData As New List(Of cDefine.PICTURE_DATA_CLASS)

        Dim lngDirNo As Long

        Dim cmnd As New StringBuilder
        cmnd.Append("物件番号=" & lngBknNo)

        'レコード件数セット
        Dim recCnt As Integer = 0

        ' Pict_All is expanded into the three stored kinds (floor plan, exterior, panorama); any
        ' other value filters on that single kind.
        If PictKind = cDefine.PIC_KIND.Pict_All Then
            cmnd.Append(" AND (種類=" & cDefine.PIC_KIND.Pict_Madori & " OR 種類=" & cDefine.PIC_KIND.Pict_Exterior & " OR 種類=" & cDefine.PIC_KIND.Pict_Pano & ")")
        Else
            cmnd.Append(" AND 種類=" & PictKind)
        End If
        ' Picture tables are grouped by hundreds of the property number, e.g. 12345 - 45 = 12300
        ' selects "PictureTable12300"; a missing table throws and ends in the catch below.
        lngDirNo = BukkenNo - BukkenNo Mod 100
        Try
            ' Sorting by kind and then display order fixes the order of the returned list.
            Dim rows() As DataRow = cProperty.dsPicture.Tables("PictureTable" & lngDirNo).Select(cmnd.ToString, "種類 ASC , 表示順 ASC")

            ' A PictCount of 0 means no limit. Otherwise rows are counted before the file checks,
            ' so PictCount 3 with 5 rows examines only the first 3 and may return fewer than 3.
            rtnSyubetu = IIf(PictCount = 0, rows.Count, PictCount)

            For Each dtPict As DataRow In rows

                'レコード件数カウント
                recCnt += 1

                'レコード件数が表示件数を超えていれば抜ける
                If recCnt > rtnSyubetu Then Exit For

                Dim PictDate As New cDefine.PICTURE_DATA_CLASS

                Dim strDirecrory As String = String.Empty
                Dim blnExist As Boolean = True

                PictDate.lngBukkenNo = lngBknNo
                ' intPicKind and intPrevNo must be set here, before GetFilePath and
                ' GetFilePathAbs, which read them.
                intPicKind = dtPict("種類")
                PictDate.intKind = intPicKind
                intPrevNo = dtPict("表示順")
                PictDate.intPrev = intPrevNo
                PictDate.intKaiin = dtPict("画像公開")

                'フォルダ名を取得
                If intMode = 0 Then
                    ' In mode 0, member-only pictures (画像公開=1) live under "kaiin/", and the detail
                    ' view adds "../../" to climb out of its deeper page folder.
                    If blnDetail Then
                        strDirecrory = "../../" & IIf(dtPict("画像公開") = 1, "kaiin/", "")
                    Else
                        strDirecrory = IIf(dtPict("画像公開") = 1, "kaiin/", "")
                    End If
                Else
                    ' In any other mode the page sits inside the member area, so public pictures
                    ' (画像公開=0) need an extra "../" to reach them.
                    If blnDetail Then
                        strDirecrory = "../../" & IIf(dtPict("画像公開") = 0, "../", "")
                    Else
                        strDirecrory = IIf(dtPict("画像公開") = 0, "../", "")
                    End If
                End If

                'ファイル名を取得
                Dim strFileName As String = Replace(GetFilePath(dtPict("画像公開")), "\", "/")
                ' GetFilePath returns an empty string only for a panorama with no movie file
                ' found; such an entry is then marked as missing.
                If String.IsNullOrEmpty(strFileName) Then
                    blnExist = False
                End If

                ' In the detail view, a panorama shows an icon thumbnail (home360 for a GoPano
                ' HTML path, animovie otherwise), and the real target goes into strMovieFilePath.
                If blnDetail And intPicKind = cDefine.PIC_KIND.Pict_Pano Then
                    If InStr(strFileName, "gopano") > 0 Then
                        '完全パス(サムネイル)をセット
                        PictDate.strFilePath = Replace(IIf(intMode = 0, "../../", "../../../") & "option\home360.gif", "\", "/")
                        '完全パス(クラス)をセット
                        PictDate.strFilePathAbs = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("option\") & "home360.gif"
                    Else
                        '完全パス(サムネイル)をセット
                        PictDate.strFilePath = Replace(IIf(intMode = 0, "../../", "../../../") & "option\animovie.gif", "\", "/")
                        '完全パス(クラス)をセット
                        PictDate.strFilePathAbs = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("option\") & "animovie.gif"
                    End If
                    PictDate.strMovieFilePath = strDirecrory & strFileName
                Else
                    '完全パス(サムネイル)をセット
                    PictDate.strFilePath = strDirecrory & strFileName
                    '完全パス(クラス)をセット
                    PictDate.strFilePathAbs = GetFilePathAbs(dtPict("画像公開"))
                End If

                '画像登録
                PictDate.strComm = dtPict("コメント")
                PictDate.strSimComm = dtPict("簡易コメント")

                ' Member-only pictures are left out of the detail view in mode 0. A panorama whose
                ' name was found is kept without a disk check. Every other entry is kept only if
                ' strFilePathAbs exists on disk.
                If dtPict("画像公開") <> 1 OrElse Not blnDetail OrElse intMode = 1 Then
                    If intPicKind = cDefine.PIC_KIND.Pict_Pano AndAlso blnExist Then
                        lstPicData.Add(PictDate)
                    ElseIf IO.File.Exists(PictDate.strFilePathAbs) Then
                        lstPicData.Add(PictDate)
                    End If
                End If

            Next

        Catch ex As Exception
            Call cLogger.LogWrite("画像取得時エラー", cLogger.MessageType.Err, ex)
            ' Any exception drops the rows already collected, so the caller gets either a full
            ' result or an empty one.
            lstPicData = New List(Of cDefine.PICTURE_DATA_CLASS)
        End Try

        Return lstPicData
    End Function

    ''' <summary>
    ''' 画像フルパスを取得
    ''' </summary>
    ''' <param name="intPicKaiin">公開種類</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFilePathAbs(ByVal intPicKaiin As Integer) As String

        ' Produces AppPath\B_Html\[kaiin\]<dir>\<symbol><number>p<dir>.jpg. For example, a floor
        ' plan with display order 3 maps to dir 11, giving ...\11\<symbol>12345p11.jpg.
        Dim PicDir As String = GetDirectoryNo()
        Dim strFile As String = String.Empty
        ' For a panorama, PicDir is "a\" and the name comes from GetMoviePath instead of the .jpg
        ' pattern.
        If intPicKind = cDefine.PIC_KIND.Pict_Pano Then
            Dim MoviePath As String = GetMoviePath(intPicKaiin)
            strFile = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & IIf(intPicKaiin = 1, cCommon.VBAddBackslash("kaiin"), "") & cCommon.VBAddBackslash(PicDir) & MoviePath
        Else
            strFile = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & IIf(intPicKaiin = 1, cCommon.VBAddBackslash("kaiin"), "") & cCommon.VBAddBackslash(PicDir) & cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "p" & PicDir & ".jpg"
        End If

        Return strFile

    End Function

    ''' <summary>
    ''' 画像パスを取得
    ''' </summary>
    ''' <param name="intPicKaiin">公開種類</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFilePath(ByVal intPicKaiin As Integer) As String
        Dim PicDir As String = GetDirectoryNo()
        ' The relative counterpart of GetFilePathAbs, without AppPath, B_Html or kaiin; GetPhoto
        ' adds the kaiin or "../" prefix itself.
        If intPicKind = cDefine.PIC_KIND.Pict_Pano Then
            Dim MoviePath As String = GetMoviePath(intPicKaiin)
            If String.IsNullOrEmpty(MoviePath) Then
                PicDir = String.Empty
            Else
                PicDir = cCommon.VBAddBackslash(PicDir) & MoviePath
            End If
        Else
            ' The folder number is used twice, as the folder and as the file suffix, e.g. exterior
            ' order 2 gives dir 5 and the path "5\<symbol><number>p5.jpg".
            PicDir = cCommon.VBAddBackslash(PicDir) & cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "p" & PicDir & ".jpg"
        End If
        Return PicDir
    End Function

    ''' <summary>
    ''' GoPanoHTMLファイルパスの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMoviePath(ByVal intPicKaiin As Integer) As String

        Dim strImageFile As String = String.Empty
        ' A GoPano HTML file takes priority: the result is "<number>\gopano\gopano.html", relative
        ' to the "a" folder.
        If IsGoPanoHTML(intPicKaiin) Then
            '物件番号 + "\" + "gopano" + "gopano.html"
            strImageFile = CStr(lngBknNo) & cCommon.VBAddBackslash("gopano") & "gopano.html"
        Else
            ' Searches the "a" folder and its subfolders for "<symbol><number>pa*".
            ' Directory.GetFiles throws if the folder does not exist, and GetPhoto's catch handles
            ' that.
            Dim strFiles() As String = System.IO.Directory.GetFiles(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & IIf(intPicKaiin = 1, cCommon.VBAddBackslash("kaiin"), "") & cCommon.VBAddBackslash("a\"), cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "pa*", System.IO.SearchOption.AllDirectories)
            If strFiles.Count > 0 Then
                ' Only the extension of the first match is kept, lowercased; the name is rebuilt
                ' as "<symbol><number>pa" plus that extension, so ".MP4" becomes ".mp4".
                strImageFile = cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "pa" & System.IO.Path.GetExtension(strFiles(0)).ToLower()
            Else
                strImageFile = String.Empty
            End If
        End If

        Return strImageFile
    End Function

    ''' <summary>
    ''' GoPanoHTMLが存在するかどうかを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsGoPanoHTML(ByVal intPicKaiin As Integer) As Boolean
        ' Checks for B_Html\[kaiin\]a\<number>\gopano\gopano.html under AppPath.
        Dim strImageFile As String = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & IIf(intPicKaiin = 1, cCommon.VBAddBackslash("kaiin"), "") & cCommon.VBAddBackslash("a\") & lngBknNo & cCommon.VBAddBackslash("gopano") & "gopano.html"
        If IO.File.Exists(strImageFile) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 画像フォルダNoの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDirectoryNo() As String

        ' Panoramas map to "a\", and any other kind maps to an empty string. The integer results
        ' are converted implicitly to strings.
        Dim PictDirectory As String = String.Empty

        '画像ディレクトリ
        If intPicKind = cDefine.PIC_KIND.Pict_Madori Then '間取
            ' Floor plans keep orders 1 and 2 as folders "1" and "2", and order 3 and above shift
            ' by 8, e.g. order 3 maps to "11".
            If intPrevNo > 2 Then
                PictDirectory = intPrevNo + 8
            Else
                PictDirectory = intPrevNo
            End If
        ElseIf intPicKind = cDefine.PIC_KIND.Pict_Exterior Then '外観
            ' Exterior orders 1 to 5 map to folders 4 to 8, and order 6 and above shift by 7, e.g.
            ' order 6 maps to "13".
            If intPrevNo > 5 Then
                PictDirectory = intPrevNo + 7
            Else
                PictDirectory = intPrevNo + 3
            End If
        ElseIf intPicKind = cDefine.PIC_KIND.Pict_Pano Then 'パノラマ
            PictDirectory = "a\"
        End If

        Return PictDirectory

    End Function

    ''' <summary>
    ''' 物件種別の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>パラメーターがブランクの場合、自処理内で物件種別を取得</remarks>
    Private Function GetBukkenKind() As Integer
        ' Falls back to kind 0 when DtBukken has no row for the number.
        Dim rowsArray() As DataRow = cProperty.DtBukken.Select("物件番号=" & lngBknNo)
        Dim rtnSyubetu As Integer = 0

        If rowsArray.Count > 0 Then
            rtnSyubetu = CInt(rowsArray(0).Item("種別"))
        End If

        Return rtnSyubetu

    End Function


    ''' <summary>
    ''' 画像情報取得(Mobile)
    ''' </summary>
    ''' <param name="BukkenNo">物件番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPhotoMobile(ByVal BukkenNo As Long, ByVal intSyubetu As Integer, ByVal Kokai As Integer) As List(Of cDefine.PICTURE_DATA_MOBILE_CLASS)

        cLogger.LogWrite("画像取得処理(Mobile) 物件番号:" & BukkenNo, cLogger.MessageType.Debug, Nothing)

        lngBknNo = BukkenNo
        ' Overwrites any kind set by InitProperty, so later GetPhoto calls on this instance use
        ' this kind.
        intBknKind = intSyubetu

        Dim lstPicData As New List(Of cDefine.PICTURE_DATA_MOBILE_CLASS)

        Dim cmnd As New StringBuilder
        cmnd.Append("物件番号=" & lngBknNo)

        ' Only public floor-plan and exterior rows are read; panoramas and member-only pictures
        ' never appear in the mobile list.
        cmnd.Append(" AND (種類=" & cDefine.PIC_KIND.Pict_Madori & " OR 種類=" & cDefine.PIC_KIND.Pict_Exterior & ") AND 画像公開=0")

        Try
            ' Reads the single DtPicture table, not the per-hundred tables that GetPhoto uses.
            Dim rows() As DataRow = cProperty.DtPicture.Select(cmnd.ToString, "種類 ASC , 表示順 ASC")

            If rows.Count > 0 Then
                For Each dtPict As DataRow In rows
                    Dim PictDate As New cDefine.PICTURE_DATA_MOBILE_CLASS

                    intPicKind = dtPict("種類")
                    intPrevNo = dtPict("表示順")

                    ' The existence check looks in B_Html\i\, the mobile image folder.
                    If GetFileExistsMobile() Then
                        PictDate.intKind = intPicKind
                        PictDate.intPrev = intPrevNo
                        ' A Kokai of 0 prefixes "../../", and any other value prefixes
                        ' "../../../../i/". For example, floor plan order 1 gives
                        ' ".../1/<symbol><number>p1.jpg".
                        PictDate.strFilePath = Replace(IIf(Kokai = 0, "../../", "../../../../" & cCommon.VBAddBackslash("i")), "\", "/") & GetDirectoryNo() & "/" & cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "p" & GetDirectoryNo() & ".jpg"

                        lstPicData.Add(PictDate)
                    End If

                Next

            End If

        Catch ex As Exception
            Call cLogger.LogWrite("画像取得時エラー(Mobile)", cLogger.MessageType.Err, ex)
            ' Unlike GetPhoto, the list is not reset here, so rows added before the exception are
            ' still returned.
            cmnd.Clear()
        End Try

        Return lstPicData

    End Function

    ''' <summary>
    ''' モバイル用画像存在有無取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFileExistsMobile() As Boolean
        ' Builds AppPath\B_Html\i\<dir>\<symbol><number>p<dir>.jpg from the current field values.
        Return System.IO.File.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "i\" & cCommon.VBAddBackslash(GetDirectoryNo()) & cCommon.SyubetuSymbolGet(intBknKind) & lngBknNo & "p" & GetDirectoryNo() & ".jpg")
    End Function

    ''' <summary>
    ''' 会員画像存在確認
    ''' </summary>
    ''' <param name="BukkenNo">物件番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChkKaiinImg(ByVal BukkenNo As Long) As Boolean

        ' Only lngBknNo is set; the check depends only on rows in the picture table and never on
        ' files on disk.
        lngBknNo = BukkenNo

        Dim lstPicData As New List(Of cDefine.PICTURE_DATA_CLASS)

        Dim lngDirNo As Long

        Dim cmnd As New StringBuilder
        cmnd.Append("物件番号=" & lngBknNo)

        cmnd.Append(" AND (種類=" & cDefine.PIC_KIND.Pict_Madori & " OR 種類=" & cDefine.PIC_KIND.Pict_Exterior & " OR 種類=" & cDefine.PIC_KIND.Pict_Pano & ") AND 画像公開=1")

        ' Uses the same per-hundred table naming as GetPhoto, e.g. 12345 selects
        ' "PictureTable12300".
        lngDirNo = BukkenNo - BukkenNo Mod 100
        Try
            Dim rows() As DataRow = cProperty.dsPicture.Tables("PictureTable" & lngDirNo).Select(cmnd.ToString)

            If rows.Length > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Call cLogger.LogWrite("画像取得時エラー", cLogger.MessageType.Err, ex)
            ' A missing table or a bad filter is logged and reported as "no member images".
            Return False
        End Try

    End Function

End Class
