' Builds the detail pages for sale property rows. StartProcess calls MakeDat, which opens the
' connection held in _conn. SetAppearString then loads five pairs of field lists and labels
' through that connection, so it must run after the open. When the design setting is 1, MakeDat
' also reads ten Shift_JIS templates. It then walks DtBukken, checking the form's cancel flag and
' reporting progress per row, and hands each sale row to MakeShosai or MakeShosaiCT (plus
' MakePhShosai for mobile) with a colour entry and field set; the connection is closed in a
' Finally block.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Partial Public Class cDetail
	Implements IDisposable

	'IDisposableを実装するクラスで、他のクラスを保持している場合は
	'Disposeメソッド内で対象クラスもDisposeをコールする
	Private disposedValue As Boolean

	'TBLの辞書変数
	Private pDescriptionTbl() As STRUCT_APPEAR

	'詳細ページ表示項目初期値(View)
	Private p_strInitialDescriptionA(4) As String
	'詳細ページ表示項目初期値(View)
	Private p_strInitialDescriptionB(4) As String

	'Googlemapタイプ(フラグ管理(Bit0:会員　Bit1:会員外))
	Private m_GoogleMapType As MAKE_GOOGLEMAP_TYPE

	'カスタム版関連
	Private m_Custom As Integer

	' ■■ 20190123 建物画像一覧出力対応
	' 物件詳細テンプレート
	Private m_TemplateSyousai_KN As String
	''' <summary>
	''' Each of these holds one smartphone template read in MakeDat, or an empty string when that
	''' file is missing or unreadable; they stay Nothing when the design setting is not 1.
	''' </summary>
	Private m_TemplateSyousai_KS As String
	Private m_TemplateSyousai_MN As String
	Private m_TemplateSyousai_MS As String
	Private m_TemplateSyousai_TN As String
	Private m_TemplateSyousai_TS As String
	Private m_TemplateSyousai_ZN As String
	Private m_TemplateSyousai_ZS As String
	Private m_TemplateSyousai_IN As String
	Private m_TemplateSyousai_IS As String

	' 詳細ページ用 建物画像クラス
	Private _cImageObject As cImageObject

	' 詳細ページ用 定型コメントボックスクラス
	Private _cFixedKey As cFixedKey

	' フォーム
	Private _Form1 As fMain

	' DB接続用
	Private _conn As OleDbConnection
	' ■■end

	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		'2重に呼ばれない
		If Me.disposedValue = False Then
		End If
		' No resource is released here; the connection in _conn is closed by MakeDat's own Finally
		' block instead.
		Me.disposedValue = True
	End Sub
	'Dispose処理を直接呼ばれた時（classを使う側でDisposeで破棄）
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	''' <summary>
	''' The settings are copied from gHp once, so later changes to gHp.intUseGoogleMap or
	''' gHp.intDeleteEditionName are not seen by this instance.
	''' </summary>
	Public Sub New(ByVal frm As Form)
		MyBase.New()

		'ユーザー設定発信タイプの設定フラグ取得
		Me.m_GoogleMapType = CType(gHp.intUseGoogleMap, MAKE_GOOGLEMAP_TYPE)
		'カスタム版かどうかを設定画面にて取得
		Me.m_Custom = gHp.intDeleteEditionName

		' The cast throws if frm is not an fMain; MakeDat depends on its p_blnCancel flag and
		' Label2Delegate.
		Me._Form1 = CType(frm, fMain)
	End Sub
	''' <summary>
	''' 詳細ファイル作成処理（売買）
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function StartProcess() As Boolean

		Dim blnRtn As Boolean = False

		LogWrite("詳細ページ作成開始", MessageType.Debug, Nothing)

		' False comes back both when the user cancels and when MakeDat catches an exception.
		blnRtn = MakeDat()

		LogWrite("詳細ページ作成終了", MessageType.Debug, Nothing)

		Return blnRtn

	End Function

	Private Function ReadFile(ByVal fileName As String) As String

		' An empty string is returned for a missing file and for a failed read alike, so callers
		' cannot tell those cases from an empty template.
		Dim entireText As String = ""

		Try
			'ファイルが存在する時のみ読み込む
			If File.Exists(fileName) Then
				' Code page 932 is Shift_JIS, and templates must be saved in that encoding.
				' Callers pass the path under the app folder (VBAddBackslash(AppPath)), as the loan template does.
				Using sr As StreamReader = New StreamReader(fileName, Encoding.GetEncoding(932)) '取得元のマスターファイル（テンプレート）
					'テキストファイルを全て読み込む
					entireText = sr.ReadToEnd()
					sr.Close()
				End Using
			End If
		Catch ex As Exception
			LogWrite(ex.Message, MessageType.Err, ex)
		End Try

		Return entireText

	End Function

	''' <summary>
	''' The False argument to StreamWriter means any existing file is overwritten, never appended
	''' to.
	''' </summary>
	Private Sub WriteFile(ByVal fileName As String, ByVal valueText As String)
		'書き込むファイルが既に存在している場合は、上書きする
		'書き込むファイルが存在しない場合は、新しくファイルを作成する
		Try
			Using sw As StreamWriter = New StreamWriter(fileName, False, Encoding.GetEncoding(932))
				sw.Write(valueText)
				sw.Close()
			End Using
		Catch ex As Exception
			' Write errors are only logged; the caller gets no signal that the file was not
			' written.
			LogWrite(ex.Message, MessageType.Err, ex)
		End Try
	End Sub

	''' <summary>
	''' 詳細ファイルデータ作成
	''' </summary>
	Private Function MakeDat() As Boolean

		Dim rowBukken As DataRow

		' オープン済みフラグは False
		_conn = cDBAccess.OpenDB(False)

		'詳細ページ項目表示文字設定
		Call SetAppearString()

		'スマートフォン版の場合、テンプレート読込
		If gHp.intDesign = 1 Then '"KN", "KS", "MN", "MS", "TN", "TS", "ZN", "ZS", "IN", "IS"
			' Templates are re-read on every MakeDat run, from the B_Temp folder under the
			' application path.
			m_TemplateSyousai_KN = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_KN.txt")
			m_TemplateSyousai_KS = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_KS.txt")
			m_TemplateSyousai_MN = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_MN.txt")
			m_TemplateSyousai_MS = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_MS.txt")
			m_TemplateSyousai_TN = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_TN.txt")
			m_TemplateSyousai_TS = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_TS.txt")
			m_TemplateSyousai_ZN = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_ZN.txt")
			m_TemplateSyousai_ZS = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_ZS.txt")
			m_TemplateSyousai_IN = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_IN.txt")
			m_TemplateSyousai_IS = ReadFile(VBAddBackslash(AppPath) & "B_Temp\DesignTemplate_s_IS.txt")
		End If

		' Counts every row visited, including rows that are not sales, and feeds the progress
		' label.
		Dim intCnt As Integer = 0

		Try

			'詳細ページData作成処理
			Dim cImageObject As New cImageObject
			For Each rowBukken In DtBukken.Rows

				'キャンセルチェック
				If _Form1.p_blnCancel Then
					' Returning here still runs the Finally block below, so the connection is
					' closed on cancel too.
					Return False
				End If

				' Invoke runs the label update on the form's UI thread; the count is passed before
				' incrementing, so the first row reports 0.
				Me._Form1.Invoke(Me._Form1.Label2Delegate, "物件番号:" & CStr(rowBukken("物件番号")) & " 物件詳細作成中...", intCnt)

				intCnt += 1

				'Open(売買)
				If CLng(rowBukken("物件分類")) = BUKKEN_CLASS.BUY_CONTRACT Or CLng(rowBukken("物件分類")) = BUKKEN_CLASS.BUY_ORDER Then

					'=====出力文字列の作成=====
					If CLng(rowBukken("種別")) <= SYUBETSU.SYUBETSU_TOCHI Then

						'土地

						'公開中、確定
						If CLng(rowBukken("公開オプション")) <= PRIVATE_NO.PNO_PRIVATE_PROC Then
							' ノーマル版のとき
							If gHp.intDesign = 0 Then
								Call MakeShosai(HpColor.Item(0), rowBukken, USE_FLD.FLD_ALL)

								'Webレインズ用会員専用
								If cImageObject.ChkKaiinImg(rowBukken("物件番号")) And (CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_KAIIN Or CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_EXCEPT_VIEW_AREA_IMP) Then
									' TEST版ではない(公開物件)か会員限定公開の時
									If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
										Call MakeShosai(HpColor.Item(0), rowBukken, USE_FLD.FLD_SHOSAI)
									Else
										Call MakeShosai(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
									End If
								Else
									' Without a member image, a second page is made only when
									' GoogleMap公開 is non-null and 会員公開 is true; CBool throws if
									' 会員公開 is DBNull.
									If Not rowBukken.IsNull("GoogleMap公開") Then
										If CBool(rowBukken("会員公開")) Then
											If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
												Call MakeShosai(HpColor.Item(0), rowBukken, USE_FLD.FLD_SHOSAI)
											Else
												Call MakeShosai(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
											End If
										End If
									End If
								End If

							Else

								' Any design value other than 0 takes the MakeShosaiCT path with
								' the same choices.
								Call MakeShosaiCT(HpColor.Item(0), rowBukken, USE_FLD.FLD_ALL)

								'Webレインズ用会員専用
								If cImageObject.ChkKaiinImg(rowBukken("物件番号")) And (CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_KAIIN Or CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_EXCEPT_VIEW_AREA_IMP) Then
									If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
										Call MakeShosaiCT(HpColor.Item(0), rowBukken, USE_FLD.FLD_SHOSAI)
									Else
										Call MakeShosaiCT(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
									End If
								ElseIf Not rowBukken.IsNull("GoogleMap公開") Then
									If CBool(rowBukken("会員公開")) Then
										If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
											Call MakeShosaiCT(HpColor.Item(0), rowBukken, USE_FLD.FLD_SHOSAI)
										Else
											Call MakeShosaiCT(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
										End If
									End If
								End If

							End If

						'公開予約
						ElseIf gHp.intATTestMode = TEST_MODE.TEST And Not CLng(rowBukken("公開オプション")) = PRIVATE_NO.PNO_PRIVATE Then
							If gHp.intDesign = 0 Then
								Call MakeShosai(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
							Else
								Call MakeShosaiCT(HpColor.Item(2), rowBukken, USE_FLD.FLD_SHOSAI)
							End If
						End If

					Else

						'その他

						'公開中、確定
						If CLng(rowBukken("公開オプション")) <= PRIVATE_NO.PNO_PRIVATE_PROC Then
							' ノーマル版のとき
							If gHp.intDesign = 0 Then
								' Mirrors the land branch, with entry 1 replacing 0 and entry 3
								' replacing 2.
								Call MakeShosai(HpColor.Item(1), rowBukken, USE_FLD.FLD_ALL)

								'Webレインズ用会員専用
								If cImageObject.ChkKaiinImg(rowBukken("物件番号")) And (CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_KAIIN Or CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_EXCEPT_VIEW_AREA_IMP) Then
									' TEST版ではない(公開物件)か会員限定公開の時
									If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
										Call MakeShosai(HpColor.Item(1), rowBukken, USE_FLD.FLD_SHOSAI)
									Else
										Call MakeShosai(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
									End If
								Else
									If Not rowBukken.IsNull("GoogleMap公開") Then
										If CBool(rowBukken("会員公開")) Then
											If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
												Call MakeShosai(HpColor.Item(1), rowBukken, USE_FLD.FLD_SHOSAI)
											Else
												Call MakeShosai(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
											End If
										End If
									End If
								End If

							Else

								Call MakeShosaiCT(HpColor.Item(1), rowBukken, USE_FLD.FLD_ALL)

								'Webレインズ用会員専用
								If cImageObject.ChkKaiinImg(rowBukken("物件番号")) And (CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_KAIIN Or CInt(rowBukken("画像公開方式")) = gc_IMG_TYPE_EXCEPT_VIEW_AREA_IMP) Then
									If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
										Call MakeShosaiCT(HpColor.Item(1), rowBukken, USE_FLD.FLD_SHOSAI)
									Else
										Call MakeShosaiCT(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
									End If
								ElseIf Not rowBukken.IsNull("GoogleMap公開") Then
									If CBool(rowBukken("会員公開")) Then
										If gHp.intKaiinOnly = 1 Or gHp.intATTestMode = 0 Then
											Call MakeShosaiCT(HpColor.Item(1), rowBukken, USE_FLD.FLD_SHOSAI)
										Else
											Call MakeShosaiCT(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
										End If
									End If
								End If
							End If

						'公開予約
						ElseIf gHp.intATTestMode = TEST_MODE.TEST And Not CLng(rowBukken("公開オプション")) = PRIVATE_NO.PNO_PRIVATE Then
							If gHp.intDesign = 0 Then
								Call MakeShosai(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
							Else
								Call MakeShosaiCT(HpColor.Item(3), rowBukken, USE_FLD.FLD_SHOSAI)
							End If
						End If

					End If

					'携帯対応する場合
					If gHp.intCellular = PhoneType.Pho_YES Then
						' The mobile page is made for every sale row when enabled, whatever its
						' publication option.
						Call MakePhShosai(rowBukken)
					End If
				End If
			Next

			' The final count equals the number of rows in DtBukken, since the loop completed.
			Me._Form1.Invoke(Me._Form1.Label2Delegate, "完了しました。", intCnt)
			Return True

		Catch ex As Exception
			LogWrite("【MakeDat】" & ex.Message, MessageType.Err, ex)
			Return False
		Finally
			' _conn is reset to Nothing only when it is closed here; an already-closed connection
			' keeps its reference.
			If _conn IsNot Nothing Then
				If _conn.State <> ConnectionState.Closed Then
					cDBAccess.CloseDB(_conn)
					_conn = Nothing
				End If
			End If
		End Try

	End Function

	''' <summary>
	''' 詳細ページ項目表示文字設定
	''' </summary>
	Private Sub SetAppearString()

		Dim pDescDtReader As OleDbDataReader = Nothing
		Dim strSelSql As String

		'初期値設定
		Call SetAppearInitialString(p_strInitialDescriptionA, p_strInitialDescriptionB)

		Try
			Dim intCnt As Integer = 0
			'変数セット
			Do
				' Grows the table one entry per pass, ending with five entries (0 to 4) matching
				' the initial-string arrays.
				ReDim Preserve pDescriptionTbl(intCnt)
				strSelSql = "SELECT * FROM 詳細画面表示マスタ WHERE 種別No=" & intCnt
				'詳細表示マスタから持ってくる
				Using pDescSQLCmd As New OleDbCommand(strSelSql, _conn)
					pDescDtReader = pDescSQLCmd.ExecuteReader()
					' Only the first matching row is used; with no row, the defaults from
					' SetAppearInitialString fill the entry.
					If pDescDtReader.Read() Then
						pDescriptionTbl(intCnt).strField = pDescDtReader("項目").ToString()
						pDescriptionTbl(intCnt).strAppear = pDescDtReader("表示項目名").ToString()
					Else
						' The defaults cross over: strField takes the B list (field names) and
						' strAppear the A list (display labels).
						pDescriptionTbl(intCnt).strField = p_strInitialDescriptionB(intCnt)
						pDescriptionTbl(intCnt).strAppear = p_strInitialDescriptionA(intCnt)
					End If
					pDescDtReader.Close()
				End Using

				intCnt += 1
			Loop While intCnt <= 4
		Catch ex As Exception
			' A failure stops the loop, so entries from the failing index on keep Nothing fields
			' or are never allocated.
			LogWrite(ex.Message, MessageType.Err, ex)
		Finally
			If pDescDtReader IsNot Nothing Then pDescDtReader.Close()
		End Try

	End Sub

	''' <summary>
	''' 詳細ページ項目表示文字設定（初期文字列設定処理）
	''' </summary>
	''' <param name="strDescriptionA">   表示項目</param>
	''' <param name="strDescriptionB">   項目</param>
	Private Sub SetAppearInitialString(ByRef strDescriptionA() As String, ByRef strDescriptionB() As String)

		Dim strBukkenNoCode As String = ""
		Dim strStationNm As String = "" ' 最寄り駅（フォーム設定）
		Dim strEkiName As String = ""
		Dim strEkiField As String = ""
		Dim strKoutuu As String = ""

		' IIf returns Object, which is converted to String on assignment.
		strBukkenNoCode = IIf(gHp.intBCodeMode = 0, "物件番号,", "物件コード,")
		strKoutuu = IIf(gHp.intWalkMode = NASI, "バス/徒歩,", "")
		' Commas in the user's station name become full-width commas so the name stays one item in
		' the comma-separated list, with its own separator appended.
		strStationNm = Replace(gHp.strStationNm, ",", "，") & ","
		' When walk mode is NASI the label is 交通 and the field is 交通; otherwise the user's station
		' label pairs with the 駅名 field.
		strEkiName = IIf(gHp.intWalkMode = NASI, "交通,", strStationNm)
		strEkiField = IIf(gHp.intWalkMode = NASI, "交通,", "駅名,")
		' Each A/B pair lists items in matching positions, e.g. 所在地 with 住所1 and 築年月 with 和暦築年月.
		strDescriptionA(CDET_HEAD.CDET_HEAD) = strBukkenNoCode & "種目,価格," & strEkiName & "所在地,土地面積,建物面積,間取,間取詳細,建ぺい率,容積率,構造,地目,土地権利,用途地域,取引態様,築年月,引渡時期,私道面積,セットバック,借地料,接道,学区,特色"
		strDescriptionB(CDET_HEAD.CDET_HEAD) = strBukkenNoCode & "種目,価格," & strEkiField & "住所1,土地面積㎡(坪),建物面積㎡(坪),間取,間取詳細,建ぺい率1,容積率1,建物構造,地目,土地権利,用途地域1,取引態様,和暦築年月,引渡時期,私道面積,セットバック,借地料,接道(全て),学区,特色"
		strDescriptionA(CDET_HEAD.CDET_MANSION) = strBukkenNoCode & "種目,価格," & strEkiName & "所在地,専有面積,間取,総戸数,階／階建,管理費,修繕費,駐車場,駐車場月額,構造,用途地域,バルコニ方向,バルコニ面積,築年月,取引態様,引渡時期,管理形態,特色,"
		strDescriptionB(CDET_HEAD.CDET_MANSION) = strBukkenNoCode & "種目,価格," & strEkiField & "住所1,建物面積㎡(坪),間取,棟総戸数,階／階建,管理費,修繕積立費,駐車場,駐車場月額,建物構造,用途地域1,方向,バルコニ面積,和暦築年月,取引態様,引渡時期,管理形態,特色,"
		' The empty items appear at the same positions in both A and B, keeping the two lists
		' aligned item for item.
		strDescriptionA(CDET_HEAD.CDET_TOCHI) = strBukkenNoCode & "種目,価格,坪単価," & strEkiName & "所在地,土地面積,私道面積,地目,用途地域,土地権利,建ぺい率,容積率,現況,建築条件,引渡時期,取引態様,都市計画,借地料,接道,,セットバック,,特色"
		strDescriptionB(CDET_HEAD.CDET_TOCHI) = strBukkenNoCode & "種目,価格,坪単価," & strEkiField & "住所1,土地面積㎡(坪),私道面積,地目,用途地域1,土地権利,建ぺい率1,容積率1,現況,建築条件,引渡時期,取引態様,都市計画,借地料,接道(全て),,セットバック,,特色"
		strDescriptionA(CDET_HEAD.CDET_ZAITAKU) = strBukkenNoCode & "種目,価格,坪単価,年間収入,利回り," & strEkiName & "所在地,建物面積,土地面積,地目,用途地域,土地権利,建ぺい率,容積率,現況,築年月,建物構造,階／階建,総戸数,引渡時期,取引態様,都市計画,セットバック,接道,特色"
		strDescriptionB(CDET_HEAD.CDET_ZAITAKU) = strBukkenNoCode & "種目,価格,坪単価,年間収入,利回り," & strEkiField & "住所1,建物面積㎡(坪),土地面積㎡(坪),地目,用途地域1,土地権利,建ぺい率1,容積率1,現況,和暦築年月,建物構造,階／階建,棟総戸数,引渡時期,取引態様,都市計画,セットバック,接道(全て),特色"
		strDescriptionA(CDET_HEAD.CDET_ITAKU) = strBukkenNoCode & "種目,価格,坪単価,年間収入,利回り," & strEkiName & "所在地,建物面積,土地面積,地目,用途地域,土地権利,建ぺい率,容積率,現況,間取,築年月,建物構造,建築条件,階／階建,総戸数,引渡時期,取引態様,都市計画,借地料,接道,特色"
		strDescriptionB(CDET_HEAD.CDET_ITAKU) = strBukkenNoCode & "種目,価格,坪単価,年間収入,利回り," & strEkiField & "住所1,建物面積㎡(坪),土地面積㎡(坪),地目,用途地域1,土地権利,建ぺい率1,容積率1,現況,間取,和暦築年月,建物構造,建築条件,階／階建,棟総戸数,引渡時期,取引態様,都市計画,借地料,接道(全て),特色"

	End Sub

End Class
