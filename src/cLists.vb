' Builds the property-listing HTML pages. MakeHtml first runs StartUp, which sets flags from the
' price-change and picture tables and loads the design templates. It then goes through each member
' level and each of the two modes. In each pass it starts worker threads that fill the list
' fragment fields, polls them with DoEvents while watching the form's cancel flag, and writes the
' pages with the plain or CT writer. An optional second round does the same for area lists. A
' separate mobile thread runs alongside both rounds and is waited on at the end; the loop fields
' stay fixed while workers run, because a pass ends only after every worker has stopped.
Imports OutputHP.cCommon
Imports OutputHP.cEnum
Imports OutputHP.cConst
Imports OutputHP.cFileCopy
Imports OutputHP.cProperty
Imports OutputHP.cDatabase
Imports OutputHP.cDataTable
Imports OutputHP.cFileWrite
Imports OutputHP.cCreateList

Partial Public Class cLists

    '表示するフィールド
    Private Const NECESSARY_FIELDS As String _
        = "登録日,公開オプション,特選コード,物件分類,沿線,沿線2,沿線3,駅名,バス,徒歩,車,駅名2,バス2,徒歩2,車2,駅名3,バス3,徒歩3,車3,部屋数," & _
          "地上階,地下階,階建,バス停種別,バス停名,バス停時間,バス停手段,建物構造,借地期間年,借地期間月,借地期限年,借地期限月,HP公開,価格," & _
          "物件番号,物件コード,間取番号,引渡年月,種別,種目,土地面積,建物面積,私道面積,バルコニ面積,Webコメント,接道方向1,幅員1,接道種別1,位置指定1,接面1," & _
          "接道方向2,幅員2,接道種別2,位置指定2,接面2,接道方向3,幅員3,接道種別3,位置指定3,接面3,接道方向4,幅員4,接道種別4,位置指定4,接面4,諸費用名1," & _
          "諸費用額1,諸費用名2,諸費用額2,諸費用名3,諸費用額3,諸費用名4,諸費用額4,小学校区,中学校区,現状・予想,物件名,小学校距離,中学校距離,最寄施設距離," & _
          "確認予定日,和暦築年月,西暦築年月,間取予備,セットバック区分,セットバック距離,セットバック面積"

    ''' <summary>
    ''' A shorter comma-separated field list than NECESSARY_FIELDS: it drops the car-time, area,
    ''' road and cost fields, and has 携帯Webコメント where the longer list has Webコメント.
    ''' </summary>
    Private Const PH_NECESSARY_FIELDS As String _
        = "登録日,公開オプション,特選コード,物件分類,沿線,沿線2,沿線3,駅名,バス,徒歩,駅名2,バス2,徒歩2,駅名3,バス3,徒歩3,部屋数,地上階,地下階,階建," & _
          "バス停種別,バス停名,バス停時間,バス停手段,建物構造,携帯Webコメント,価格,物件番号,物件コード,引渡年月,種別,種目,HP公開"

    ''' <summary>
    ''' Name of the listing page file.
    ''' </summary>
    Private Const FILE_ICHIRAN As String = "bukken.html"

    ''' <summary>
    ''' Colour codes kept as HTML hex strings, so they can be placed straight into markup.
    ''' </summary>
    Const HRColor As String = "#00ff00"
    Const NewColor1 As String = "#ff0000"
    Const NewColor2 As String = "#0000ff"
    Const REACH_COLOR As String = "#ff00ff"

    ''' <summary>
    ''' p_intMode and p_intKaiin are the loop counters of MakeHtml, kept as fields rather than
    ''' locals. p_intMakeMode starts at 1 and is switched to the area mode before the area round.
    ''' </summary>
    Private p_intMode As Integer = 0
    Private p_intKaiin As Integer = 0
    Private p_intMakeMode As Integer = 1
    ''' <summary>
    ''' Set to True only: p_PayChangeBukken when the price-change table has rows, and p_MovieFile
    ''' when any picture row is of the movie kind.
    ''' </summary>
    Private p_PayChangeBukken As Boolean = False
    Private p_MovieFile As Boolean = False

    Private p_SortOrderK As String = String.Empty
    Private p_SortOrderJ As String = String.Empty
    Private p_SortOrderK2 As String = String.Empty
    Private p_SortOrderJ2 As String = String.Empty
    Private p_SortOrderK3 As String = String.Empty
    Private p_SortOrderJ3 As String = String.Empty
    ''' <summary>
    ''' Upper bound 4, so each array holds five entries, indexes 0 to 4.
    ''' </summary>
    Private strStationA(4) As String
    Private strStationB(4) As String

    ''' <summary>
    ''' Design templates filled by TemplateRead. Each suffix matches its file name under B_Temp.
    ''' They stay empty when gHp.intDesign is 0.
    ''' </summary>
    Private strTmpCategoryH_KN As String = String.Empty
    Private strTmpCategoryH_KS As String = String.Empty
    Private strTmpCategoryH_JN As String = String.Empty
    Private strTmpCategoryH_JS As String = String.Empty
    Private strTmpCategoryF_N As String = String.Empty
    Private strTmpCategoryF_S As String = String.Empty
    Private strTmpEstateH_KN As String = String.Empty
    Private strTmpEstateH_KS As String = String.Empty
    Private strTmpEstateH_JN As String = String.Empty
    Private strTmpEstateH_JS As String = String.Empty
    Private strTmpEstateF_N As String = String.Empty
    Private strTmpEstateF_S As String = String.Empty

    ''' <summary>
    ''' Prefix for links in generated pages: empty for general pages, "../" for member pages, which
    ''' are written one folder deeper in B_Html\kaiin\.
    ''' </summary>
    Private p_strLinkTarget As String = String.Empty

    ''' <summary>
    ''' HTML fragments cleared at the start of each pass, so a list whose flag is off contributes an
    ''' empty string, and then filled by the worker threads.
    ''' </summary>
    Private strNewList As String = String.Empty
    Private strPriceChange As String = String.Empty
    Private strTokuList As String = String.Empty
    Private strSrchList As String = String.Empty
    Private strEnsenEki As String = String.Empty
    Private m_GoogleLocalInformation As String = String.Empty

    Private strPhNewList As String = String.Empty
    Private strPhPriceChange As String = String.Empty
    Private strPhTokuList As String = String.Empty
    Private strPhSrchList As String = String.Empty
    Private strPhEnsenEki As String = String.Empty

    'フォーム
    Private _Form1 As fMain

    ''' <summary>
    ''' True when at least one picture row has 画像公開 = 1.
    ''' </summary>
    Private p_blnMemberPicture As Boolean

    Private Const picPageColumn As Integer = 4

    ''' <summary>
    ''' Reads the twelve template files in a fixed order. All reads share one Try, so an exception
    ''' logs and stops the remaining reads. For example, if the third file fails, the first two
    ''' templates are updated and the other ten keep their earlier contents.
    ''' </summary>
    Private Sub TemplateRead()
        If gHp.intDesign = 0 Then Exit Sub
        Dim FilePath As String
        Try

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_h_KN.txt"
            strTmpEstateH_KN = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_h_KS.txt"
            strTmpEstateH_KS = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_h_JN.txt"
            strTmpEstateH_JN = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_h_JS.txt"
            strTmpEstateH_JS = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_f_N.txt"
            strTmpEstateF_N = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_e_f_S.txt"
            strTmpEstateF_S = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_h_KN.txt"
            strTmpCategoryH_KN = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_h_KS.txt"
            strTmpCategoryH_KS = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_h_JN.txt"
            strTmpCategoryH_JN = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_h_JS.txt"
            strTmpCategoryH_JS = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_f_N.txt"
            strTmpCategoryF_N = FileRead(FilePath)

            FilePath = VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_c_f_S.txt"
            strTmpCategoryF_S = FileRead(FilePath)

        Catch ex As Exception
            cLogger.LogWrite("システムエラー - TemplateRead", cLogger.MessageType.Err, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The flags are computed before TemplateRead inside the same Try, so an exception while
    ''' reading the tables logs and skips template loading as well.
    ''' </summary>
    Private Sub StartUp()
        Try

            Call SetAppearInitialString()

            ' A missing or empty price-change table leaves p_PayChangeBukken at its current value.
            If Not DtPriceChange Is Nothing Then
                If DtPriceChange.Rows.Count > 0 Then
                    p_PayChangeBukken = True
                End If
            End If

            If DtPicture.Select("画像公開 = 1").Length >= 1 Then
                p_blnMemberPicture = True
            End If

            Dim row() As DataRow
            ' The enum value is joined into the filter text, so the kind column is compared as a
            ' number.
            row = DtPicture.Select("種類=" & ENUM_PICTURE_KIND.動画)
            If row.Count > 0 Then
                p_MovieFile = True
            End If

            TemplateRead()

        Catch ex As Exception
            cLogger.LogWrite("システムエラー - StartUp", cLogger.MessageType.Err, ex)
        End Try

    End Sub

    ''' <summary>
    ''' 物件一覧の出力先フォルダの確認（無ければ作成）
    ''' </summary>
    ''' <remarks>一般用はB_Html\、会員用はB_Html\kaiin\</remarks>
    Private Sub MakeChkBukkenIchiran()
        Dim strFolder As String = VBAddBackslash(AppPath) & "B_Html\" & IIf(p_intKaiin = ENUM_KAIIN.一般, "", "kaiin\")
        Try
            ' CreateDirectory also creates any missing parent folders, so B_Html need not exist
            ' beforehand.
            If Not System.IO.Directory.Exists(strFolder) Then
                System.IO.Directory.CreateDirectory(strFolder)
            End If
        Catch ex As Exception
            cLogger.LogWrite("システムエラー - MakeChkBukkenIchiran", cLogger.MessageType.Err, ex)
        End Try
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal frm As Form)
        ' The form must be an fMain; any other form makes DirectCast throw. The form supplies the
        ' cancel flag and the status label delegate used throughout MakeHtml.
        _Form1 = DirectCast(frm, fMain)
    End Sub

    Public Sub MakeHtml()

        StartUp()

        Dim intMaxKaiin As Integer
        Dim intUpdateCnt As Integer = 0

        Dim thrNewList As System.Threading.Thread = Nothing
        Dim thrSrchList As System.Threading.Thread = Nothing
        Dim thrTokuList As System.Threading.Thread = Nothing
        Dim thrEnsenEki As System.Threading.Thread = Nothing
        Dim thrPriceChange As System.Threading.Thread = Nothing

        Dim thrPhCt As System.Threading.Thread = Nothing

        ' The mobile thread starts once, before both rounds, and runs alongside them. As a
        ' background thread it does not keep the process alive on exit.
        If gHp.intCellular = ENUM_ONOFF.オン Then
            thrPhCt = New System.Threading.Thread(AddressOf phMakeHtml)
            thrPhCt.IsBackground = True
            thrPhCt.Start()
        End If

        ' Test mode gives two member passes (0 and 1); otherwise only pass 0 runs.
        If gHp.intATTestMode = 1 Then
            intMaxKaiin = 1
        Else
            intMaxKaiin = 0
        End If

        '会員/非会員用
        For p_intKaiin = 0 To intMaxKaiin
            'ソート条件の設定
            SrchSetSortOrder()

            '居住用/事業用
            For p_intMode = 0 To 1
                'フォルダ作成
                MakeChkBukkenIchiran()

                'p_intKaiinの値によってHTMLのリンク先を切り替える。
                If p_intKaiin = ENUM_KAIIN.一般 Then
                    ' Link prefix for this pass; it must be set before the workers start so their
                    ' fragments use the right relative paths.
                    p_strLinkTarget = ""
                Else
                    p_strLinkTarget = "../"
                End If

                m_GoogleLocalInformation = GetIconDescript()

                'フラグがtrueの場合->作成中止
                If _Form1.p_blnCancel Then Exit Sub

                ' Invoke runs the label update on the UI thread. The counter goes up once per
                ' pass, so with test mode on the first round posts counts 0 to 3.
                _Form1.Invoke(_Form1.Label1Delegate, (IIf(p_intMode = ENUM_KYOJIGYO.居住用, "居住用", "事業用") & "(" & IIf(p_intKaiin = ENUM_KAIIN.一般, "通常)", "会員)") & "物件一覧作成中..."), intUpdateCnt)
                intUpdateCnt = intUpdateCnt + 1

                strNewList = String.Empty
                strPriceChange = String.Empty
                strTokuList = String.Empty
                strSrchList = String.Empty
                strEnsenEki = String.Empty

                'HTML用物件検索一覧取得
                If gHp.intSearchList = ENUM_ONOFF.オン Then
                    ' Each optional list gets its own background thread only when its setting is
                    ' on. Otherwise the variable keeps its earlier value and the completion test
                    ' below treats it as finished.
                    thrSrchList = New System.Threading.Thread(AddressOf MakeSrchList)
                    thrSrchList.IsBackground = True
                    thrSrchList.Start()
                End If

                '新着物件一覧作成
                If gHp.intNewUpFlg = ENUM_ONOFF.オン Then
                    thrNewList = New System.Threading.Thread(AddressOf MakeNewList)
                    thrNewList.IsBackground = True
                    thrNewList.Start()
                End If

                If gHp.intPayChangeFlg = ENUM_ONOFF.オン Then
                    '値下物件一覧作成
                    thrPriceChange = New System.Threading.Thread(AddressOf MakePriceChangeList)
                    thrPriceChange.IsBackground = True
                    thrPriceChange.Start()
                End If

                '特選物件一覧作成
                thrTokuList = New System.Threading.Thread(AddressOf MakeTokuList)
                thrTokuList.IsBackground = True
                thrTokuList.Start()

                '沿線駅一覧作成
                thrEnsenEki = New System.Threading.Thread(AddressOf MakeEkiList)
                thrEnsenEki.IsBackground = True
                thrEnsenEki.Start()

                ' Busy-polls with no sleep. DoEvents lets the form process a cancel click, which
                ' sets p_blnCancel.
                Do

                    'フラグがtrueの場合->作成中止
                    If _Form1.p_blnCancel Then

                        ' On cancel, each live thread, the mobile one included, is aborted and
                        ' then joined. The method returns only after those threads have stopped.
                        If Not thrPhCt Is Nothing AndAlso thrPhCt.IsAlive Then
                            thrPhCt.Abort()
                            thrPhCt.Join()
                        End If
                        If Not thrSrchList Is Nothing AndAlso thrSrchList.IsAlive Then
                            thrSrchList.Abort()
                            thrSrchList.Join()
                        End If
                        If Not thrTokuList Is Nothing AndAlso thrTokuList.IsAlive Then
                            thrTokuList.Abort()
                            thrTokuList.Join()
                        End If
                        If Not thrEnsenEki Is Nothing AndAlso thrEnsenEki.IsAlive Then
                            thrEnsenEki.Abort()
                            thrEnsenEki.Join()
                        End If
                        If Not thrNewList Is Nothing AndAlso thrNewList.IsAlive Then
                            thrNewList.Abort()
                            thrNewList.Join()
                        End If
                        If Not thrPriceChange Is Nothing Then
                            If thrPriceChange.IsAlive Then
                                thrPriceChange.Abort()
                                thrPriceChange.Join()
                            End If
                        End If

                        Exit Sub

                    End If

                    ' Uses And rather than AndAlso, so every clause is evaluated. Each clause is
                    ' still safe on its own because OrElse skips IsAlive for a thread variable
                    ' that is Nothing.
                    If (thrSrchList Is Nothing OrElse Not thrSrchList.IsAlive) _
                        And (thrTokuList Is Nothing OrElse Not thrTokuList.IsAlive) _
                         And (thrEnsenEki Is Nothing OrElse Not thrEnsenEki.IsAlive) _
                          And (thrNewList Is Nothing OrElse Not thrNewList.IsAlive) _
                           And (thrPriceChange Is Nothing OrElse Not thrPriceChange.IsAlive) Then
                        Exit Do
                    End If

                    System.Windows.Forms.Application.DoEvents()

                Loop

                'フラグがtrueの場合->作成中止
                If _Form1.p_blnCancel Then Exit Sub

                'ファイルの作成
                If gHp.intDesign = 1 Then
                    ' A design value of 1 selects the template-based writer. Any other value uses
                    ' the plain writer.
                    MakeBukkenIchiranCT()
                Else
                    MakeBukkenIchiran()
                End If

            Next

        Next

        ' The area round repeats the pass structure, with MakeAreaList in place of the station
        ' list and the area writers at the end.
        If gHp.intAreaList = ENUM_ONOFF.オン Then

            'エリア一覧作成
            p_intMakeMode = ENUM_MAKEMODE.エリア別物件一覧

            For p_intKaiin = 0 To intMaxKaiin

                'ソート条件の設定
                SrchSetSortOrder()

                '居住用/事業用
                For p_intMode = 0 To 1

                    'p_intKaiinの値によってHTMLのリンク先を切り替える。
                    If p_intKaiin = ENUM_KAIIN.一般 Then
                        p_strLinkTarget = ""
                    Else
                        p_strLinkTarget = "../"
                    End If

                    'google local用
                    m_GoogleLocalInformation = GetIconDescript()

                    'フラグがtrueの場合->作成中止
                    If _Form1.p_blnCancel Then Exit Sub

                    _Form1.Invoke(_Form1.Label1Delegate, IIf(p_intMode = ENUM_KYOJIGYO.居住用, "居住用", "事業用") & "/" & IIf(p_intKaiin = ENUM_KAIIN.一般, "通常", "会員") & "エリア一覧作成中...", intUpdateCnt)
                    intUpdateCnt = intUpdateCnt + 1

                    strNewList = String.Empty
                    strPriceChange = String.Empty
                    strTokuList = String.Empty
                    strSrchList = String.Empty
                    strEnsenEki = String.Empty

                    'HTML用物件検索一覧取得
                    If gHp.intSearchList = ENUM_ONOFF.オン Then
                        thrSrchList = New System.Threading.Thread(AddressOf MakeSrchList)
                        thrSrchList.IsBackground = True
                        thrSrchList.Start()
                    End If

                    '新着物件一覧作成
                    If gHp.intNewUpFlg = ENUM_ONOFF.オン Then
                        thrNewList = New System.Threading.Thread(AddressOf MakeNewList)
                        thrNewList.IsBackground = True
                        thrNewList.Start()
                    End If

                    '値下物件一覧作成
                    If gHp.intPayChangeFlg = ENUM_ONOFF.オン Then
                        thrPriceChange = New System.Threading.Thread(AddressOf MakePriceChangeList)
                        thrPriceChange.IsBackground = True
                        thrPriceChange.Start()
                    End If

                    '特選物件一覧作成
                    thrTokuList = New System.Threading.Thread(AddressOf MakeTokuList)
                    thrTokuList.IsBackground = True
                    thrTokuList.Start()

                    'エリア一覧作成
                    thrEnsenEki = New System.Threading.Thread(AddressOf MakeAreaList)
                    thrEnsenEki.IsBackground = True
                    thrEnsenEki.Start()

                    Do

                        'フラグがtrueの場合->作成中止
                        If _Form1.p_blnCancel Then

                            If Not thrPhCt Is Nothing AndAlso thrPhCt.IsAlive Then
                                thrPhCt.Abort()
                                thrPhCt.Join()
                            End If
                            If Not thrSrchList Is Nothing AndAlso thrSrchList.IsAlive Then
                                thrSrchList.Abort()
                                thrSrchList.Join()
                            End If
                            If Not thrTokuList Is Nothing AndAlso thrTokuList.IsAlive Then
                                thrTokuList.Abort()
                                thrTokuList.Join()
                            End If
                            If Not thrEnsenEki Is Nothing AndAlso thrEnsenEki.IsAlive Then
                                thrEnsenEki.Abort()
                                thrEnsenEki.Join()
                            End If
                            If Not thrNewList Is Nothing AndAlso thrNewList.IsAlive Then
                                thrNewList.Abort()
                                thrNewList.Join()
                            End If
                            If Not thrPriceChange Is Nothing Then
                                If thrPriceChange.IsAlive Then
                                    thrPriceChange.Abort()
                                    thrPriceChange.Join()
                                End If
                            End If

                            Exit Sub

                        End If

                        If (thrSrchList Is Nothing OrElse Not thrSrchList.IsAlive) _
                            And (thrTokuList Is Nothing OrElse Not thrTokuList.IsAlive) _
                             And (thrEnsenEki Is Nothing OrElse Not thrEnsenEki.IsAlive) _
                              And (thrNewList Is Nothing OrElse Not thrNewList.IsAlive) _
                               And (thrPriceChange Is Nothing OrElse Not thrPriceChange.IsAlive) Then
                            Exit Do
                        End If

                        System.Windows.Forms.Application.DoEvents()

                    Loop

                    'フラグがtrueの場合->作成中止
                    If _Form1.p_blnCancel Then Exit Sub

                    'ファイルの作成
                    If gHp.intDesign = 1 Then
                        ' Same rule as the first round: design 1 uses the CT writer for the area
                        ' pages.
                        MakeAreaIchiranCT()
                    Else
                        MakeAreaIchiran()
                    End If

                Next

            Next

        End If

        ' Polls until the mobile thread ends, and a cancel aborts it and returns without a
        ' completion message.
        If Not thrPhCt Is Nothing Then

            Do

                ' While the thread runs, the progress text is posted again on every poll. Once it
                ' ends, the completion text is shown and the wait stops.
                If thrPhCt.IsAlive = False Then
                    _Form1.Invoke(_Form1.Label1Delegate, "完了しました", intUpdateCnt)
                    Exit Do
                Else
                    _Form1.Invoke(_Form1.Label1Delegate, "携帯HP作成中...", intUpdateCnt)
                End If

                System.Windows.Forms.Application.DoEvents()

                'フラグがtrueの場合->作成中止
                If _Form1.p_blnCancel Then
                    ' Unlike the earlier loops, cancel is tested after DoEvents here. Returning at
                    ' this point skips the final completion message.
                    If thrPhCt.IsAlive Then
                        thrPhCt.Abort()
                        thrPhCt.Join()
                    End If
                    Exit Sub
                End If

            Loop

        End If

        ' Reached when there is no mobile thread, or after it has finished. In the second case the
        ' completion text is posted a second time.
        _Form1.Invoke(_Form1.Label1Delegate, "完了しました", intUpdateCnt)

    End Sub

End Class
