' Runs one batch pass that turns the property database into static HTML pages and can then start
' an upload program. On Load the form reads five positional command-line arguments into cProperty.
' On Shown it prepares the work database and calls StartUp. StartUp runs SetUp: its GetIniData
' thread fills cProperty.gHp first, then GetData loads every table into cProperty while HtmlDel
' clears old pages. Three generator threads (list, detail and building pages) start only after
' that, and the UI thread pumps messages until all of them end. Workers report progress through
' Me.Invoke and three delegates, and p_blnCancel and p_Exception carry cancellation and failure
' back to StartUp, which closes the form.
Imports System.Threading
Imports System.IO
Imports System.Text
Imports System.Data.OleDb

Public Class fMain

#Region " private Declarations "

    ''' <summary>
    ''' Three delegate types share one signature (label text, progress value), so a worker thread
    ''' can update each label and progress-bar pair through Me.Invoke. Each instance below is bound
    ''' to the matching SetpProgress method.
    ''' </summary>
    Public Delegate Sub SetLabel1Delegate(ByVal Value As String, ByVal prog As Integer)
    Public Delegate Sub SetLabel2Delegate(ByVal Value As String, ByVal prog As Integer)
    Public Delegate Sub SetLabel3Delegate(ByVal Value As String, ByVal prog As Integer)
    ''' <summary>
    ''' Worker methods pass these instances to Me.Invoke. Label1Delegate is used by GetIniData and
    ''' the building steps of GetData, Label2Delegate by the rest of GetData, and Label3Delegate by
    ''' HtmlDel.
    ''' </summary>
    Public Label1Delegate As New SetLabel1Delegate(AddressOf SetpProgress1)
    Public Label2Delegate As New SetLabel2Delegate(AddressOf SetpProgress2)
    Public Label3Delegate As New SetLabel3Delegate(AddressOf SetpProgress3)

    ''' <summary>
    ''' The Cancel button sets this on the UI thread. StartUp reads it only after every generator
    ''' thread has ended, to choose between the cancel or error message and the upload step.
    ''' </summary>
    Public Property p_blnCancel As Boolean = False
    ''' <summary>
    ''' GetData stores the exception it caught here. StartUp checks it right after SetUp and closes
    ''' the form instead of generating pages; when a cancel is reported, StartUp also uses it to
    ''' pick the error message.
    ''' </summary>
    Public Property p_Exception As Exception = Nothing

#End Region
#Region " Form Events "

    ''' <summary>
    ''' Copies the positional arguments into cProperty, then creates the lock file from the
    ''' computer-name argument. fMain_FormClosing removes that lock file.
    ''' </summary>
    Private Sub fMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' パラメータ変換処理
        Dim strArg() As String = Environment.GetCommandLineArgs()
        ' GetCommandLineArgs puts the program path at index 0, so six entries means five real
        ' arguments. With fewer, the form closes before any setting is stored or any lock file is
        ' made.
        If strArg.Count < 6 Then
            MsgBox("パラメータが足りません。@dreamから起動してください！", MsgBoxStyle.Exclamation, "パラメータ不正")
            Me.Close()
            Exit Sub
        End If
        ' Index 0 falls through the Select. Indexes 2, 4 and 5 go through CInt, so a non-numeric
        ' value there throws. Any value other than 0 counts as True, for example '2' or '-1'.
        ' Arguments past index 5 are ignored.
        For ctr As Integer = 0 To strArg.Count - 1
            Select Case ctr
                Case 1
                    cProperty.ComputerName = strArg(ctr)
                Case 2
                    'サーバー調整
                    cProperty.blnFtpClient = IIf(CInt(strArg(ctr)) = 0, False, True)
                Case 3
                    ' UpDateDay is stored as the raw argument string, without conversion or
                    ' checking.
                    cProperty.UpDateDay = strArg(ctr)
                Case 4
                    'サーバー調整
                    cProperty.blnZipUpload = IIf(CInt(strArg(ctr)) = 0, False, True)
                Case 5
                    cProperty.PROGRE = IIf(CInt(strArg(ctr)) = 0, False, True)
            End Select
        Next ctr
        Call cCommon.MakeHpLockFile(cProperty.ComputerName)
    End Sub

    ''' <summary>
    ''' Every path through Shown and StartUp ends in Me.Close, so the lock-file removal runs at the
    ''' end of each normal run, cancel or failure.
    ''' </summary>
    Private Sub fMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call cCommon.DelHpLockFile()
    End Sub

    ''' <summary>
    ''' フォームが表示された
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub fMain_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Load で閉じたフォームには Shown が来ない（Mono では続けて来るため、ここで止める）
        If Me.IsDisposed Then Exit Sub
        ' DB接続用バックグラウンド
        If cDBAccess.CreateWorkDB(False) = True Then
            ' Between the two CreateWorkDB calls, rows with HP公開 = False are deleted from B_不要物件.
            ' The same statement, with 不要 replaced by 取扱, then deletes them from B_取扱物件. Both
            ' deletes use the connection from OpenDB(False).
            Dim con As OleDbConnection = Nothing
            Dim strSql As String = "DELETE FROM B_不要物件 WHERE HP公開 = False"
            Try
                con = cDBAccess.OpenDB(False)
                cDBAccess.UpdateData(con, strSql, Nothing, True)
                cDBAccess.UpdateData(con, Replace(strSql, "不要", "取扱"), Nothing, True)
            Catch ex As Exception
                cLogger.LogWrite("[cDBAccess][CreateWorkDB]", cLogger.MessageType.Err, ex)
                Throw ex
            Finally
                cDBAccess.CloseDB(con)
            End Try
            ' If the second CreateWorkDB returns False, the run stops before any folder, thread or
            ' upload work.
            If cDBAccess.CreateWorkDB(True) = False Then
                Me.Close()
                Exit Sub
            End If
            StartUp()

        Else
            Me.Close()
        End If
    End Sub

#End Region
#Region " Private Function "

    ''' <summary>
    ''' スタートアップ処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub StartUp()
        ' Creates the log folders and the B_Html\i and B_Html\i\syousai folders under AppPath
        ' before any worker starts. HtmlDel later lists the subfolders of B_Html\i\syousai, and
        ' that call needs the folder to exist.
        If Not Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & "B_log") Then
            Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & "B_log")
        End If
        If Not Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & "B_log\OutputHp") Then
            Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & "B_log\OutputHp")
        End If
        If Not Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "i") Then
            Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "i")
        End If
        If Not Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("i") & "syousai") Then
            Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("i") & "syousai")
        End If

        ' 初期取得処理
        Call Me.SetUp()
        ' p_Exception is set here when GetData failed. The cProperty tables may then be only
        ' partly loaded, so no page generation starts.
        If Not p_Exception Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        Dim clsList As New cLists(Me)
        Dim clsDetail As New cDetail(Me)
        Dim dtmStart As Date = Now

        '駅別処理の設定
        Me.ProgressBar1.Maximum = 8

        ' The list, detail and building generators each run on a background thread, so the process
        ' does not wait for them when it exits. ProgressBar1 has just been given a maximum of 8
        ' for the list work; SetpProgress1 clamps any larger value to 8.
        Dim t As New Thread(AddressOf clsList.MakeHtml)
        t.IsBackground = True
        t.Start()

        '詳細処理の設定
        Me.ProgressBar2.Maximum = cProperty.DtBukken.Rows.Count
        ' DtBukken cannot be Nothing here. If either GetDataFromSql call in GetData had returned
        ' Nothing, the Merge would have thrown and set p_Exception. ProgressBar2 therefore gets
        ' one step per property row.
        Dim t2 As New Thread(AddressOf clsDetail.StartProcess)
        t2.IsBackground = True
        t2.Start()

        '棟処理
        Dim t3 As New Thread(AddressOf MakeTouHtml)
        ' MakeTouHtml returns at once when intTouPage is 0, so t3 may end almost immediately.
        t3.IsBackground = True
        t3.Start()

        ' The UI thread polls the three threads and pumps messages with DoEvents instead of
        ' joining them. A worker's Me.Invoke waits until the UI thread runs the delegate, and the
        ' Cancel button has to stay clickable. The loop spins without pause until all three
        ' threads have ended.
        Try
            '処理が終わるまで待つ
            While True
                If t.IsAlive = False And t2.IsAlive = False And t3.IsAlive = False Then
                    Exit While
                End If
                Application.DoEvents()
            End While

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        clsList = Nothing
        ' clsDetail is disposed only after every thread has ended, because t2 runs its
        ' StartProcess until then.
        clsDetail.Dispose()
        clsDetail = Nothing
        ' Cancel takes priority: with p_blnCancel set, no upload starts. The message shows
        ' p_Exception when one has been recorded by then.
        If p_blnCancel = True Then
            If p_Exception Is Nothing Then
                MsgBox("キャンセルしました。", MsgBoxStyle.Information, "キャンセル")
                Me.Close()
            Else
                MsgBox("エラーが発生したため処理を終了します。" & vbNewLine & p_Exception.Message, MsgBoxStyle.Information, "エラー")
                Me.Close()
            End If
        Else
            ' An upload runs only when the second argument was nonzero. When the fourth argument
            ' was also nonzero, the zip upload program in AppPath runs instead of FtpClient: with
            ' -m when the fifth argument was nonzero, -a otherwise, and -r in both cases. Shell
            ' does not wait for it, so the form closes right away.
            If cProperty.blnFtpClient = True Then
                If cProperty.blnZipUpload = True Then
                    If cProperty.PROGRE = True Then
                        Call Shell(cCommon.VBAddBackslash(cProperty.AppPath) & "ZipUpload.exe" & " -m" & " -r")
                    Else
                        Call Shell(cCommon.VBAddBackslash(cProperty.AppPath) & "ZipUpload.exe" & " -a" & " -r")
                    End If
                Else
                    FtpClient()
                End If
            End If
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' FTPクライアント起動
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FtpClient()
        Try
            ' intUseFtpClient picks the launcher. 1 runs the configured command, 0 runs
            ' strUpFilePath with built arguments, and any other value starts nothing.
            Select Case cProperty.gHp.intUseFtpClient
                Case 1
                    If Not String.IsNullOrEmpty(cProperty.gHp.strFtpCmd) Then
                        ' A null or empty strFtpCmd starts nothing. Otherwise the whole string is
                        ' first tried as a file name. If that throws, the string is split after
                        ' '.exe' into a file name and an argument string. For 'C:\x\ftp.exe /s',
                        ' IndexOf('.exe') is 8, so the first 13 characters, up to and including
                        ' the space, become the file name and '/s' becomes the arguments.
                        Try
                            Process.Start(cProperty.gHp.strFtpCmd)
                        Catch ex As Exception
                            Process.Start(cProperty.gHp.strFtpCmd.Substring(0, cProperty.gHp.strFtpCmd.IndexOf(".exe") + 5), cProperty.gHp.strFtpCmd.Substring(cProperty.gHp.strFtpCmd.IndexOf(".exe") + 5, cProperty.gHp.strFtpCmd.Length - (cProperty.gHp.strFtpCmd.IndexOf(".exe") + 5)))
                        End Try
                    End If
                Case 0
                    ' The host passed after -S is gHp.strHostName when the fifth argument was
                    ' nonzero, and a fixed server name otherwise. A non-empty strCmdLine is
                    ' inserted after -z. -m -f -q are appended in both cases.
                    If String.IsNullOrEmpty(cProperty.gHp.strCmdLine) Then
                        Dim p As New Process()
                        p.StartInfo.FileName = cProperty.gHp.strUpFilePath ' "upload.exe"
                        If cProperty.PROGRE = True Then
                            p.StartInfo.Arguments = " -S " & cProperty.gHp.strHostName & " -m -f -q"
                        Else
                            p.StartInfo.Arguments = " -S b_dream2000 -m -f -q"
                        End If
                        p.Start()
                    Else
                        Dim p As New Process()
                        p.StartInfo.FileName = cProperty.gHp.strUpFilePath ' "upload.exe"
                        If cProperty.PROGRE = True Then
                            p.StartInfo.Arguments = " -S " & cProperty.gHp.strHostName & " -z " & cProperty.gHp.strCmdLine & " -m -f -q"
                        Else
                            p.StartInfo.Arguments = " -S b_dream2000 -z " & cProperty.gHp.strCmdLine & " -m -f -q"
                        End If
                        p.Start()
                    End If
            End Select
        Catch ex As Exception
            ' Any launch failure ends up here as a message, including one from the mode-1 split.
            ' StartUp still closes the form afterwards.
            MsgBox("FTPクライアント起動でエラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "FTPクライアント起動エラー")
        End Try
    End Sub

    ''' <summary>
    ''' 初期取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetUp()
        ' GetIniData runs alone and is waited on first, because GetData reads settings it loads,
        ' such as gHp.intTouPage, and GetData starts only after that wait.
        Dim t As New Thread(AddressOf GetIniData)
        t.IsBackground = True
        t.Start()
        While t.IsAlive
            Application.DoEvents()
        End While

        ' 物件データ取得処理
        Dim t2 As New Thread(AddressOf GetData)
        ' GetData and HtmlDel then run side by side. One fills the cProperty tables from the
        ' database, the other clears and creates the HTML output folders, and neither uses the
        ' other's data.
        t2.IsBackground = True
        t2.Start()

        ' Html削除処理追加
        Dim t3 As New Thread(AddressOf HtmlDel)
        t3.IsBackground = True
        t3.Start()

        Try
            '処理が終わるまで待つ
            While True
                ' t has already ended here. The loop really waits for t2 and t3 while the UI
                ' thread keeps pumping for their Me.Invoke calls.
                If t.IsAlive = False And t2.IsAlive = False And t3.IsAlive = False Then
                    Exit While
                End If
                Application.DoEvents()
            End While

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' プログレスバー１に値を設定する
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Friend Sub SetpProgress1(ByVal Value As String, ByVal prog As Integer)
        ' Runs on the UI thread through Label1Delegate. Only the upper bound is clamped, so a
        ' value above Maximum shows a full bar: with Maximum 8, a value of 250 becomes 8.
        Me.Label1.Text = Value
        Me.ProgressBar1.Value = IIf(prog > Me.ProgressBar1.Maximum, Me.ProgressBar1.Maximum, prog)
    End Sub

    ''' <summary>
    ''' プログレスバー２に値を設定する
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Friend Sub SetpProgress2(ByVal Value As String, ByVal prog As Integer)
        ' Runs through Label2Delegate. GetData steps this bar 100 at a time; during the page work
        ' its maximum is the property row count set in StartUp.
        Me.Label2.Text = Value
        Me.ProgressBar2.Value = IIf(prog > Me.ProgressBar2.Maximum, Me.ProgressBar2.Maximum, prog)
    End Sub

    ''' <summary>
    ''' プログレスバー3に値を設定する
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Friend Sub SetpProgress3(ByVal Value As String, ByVal prog As Integer)
        ' Runs through Label3Delegate. HtmlDel steps this bar by 125 up to 1125.
        Me.Label3.Text = Value
        Me.ProgressBar3.Value = IIf(prog > Me.ProgressBar3.Maximum, Me.ProgressBar3.Maximum, prog)
    End Sub

#End Region
#Region " Getデータ処理 "

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetData()
        ' con, from OpenDB(False), serves every table. con1, from OpenDB(True), is opened only for
        ' the two building tables. The Finally closes both.
        Dim con As OleDbConnection = Nothing            'データベースアクセス用Connection、SELECT用
        Dim sbSql As New StringBuilder                  'クエリ分保持用
        Dim cntProgress As Integer                      'プログレスバーカウント用
        Dim con1 As OleDbConnection = Nothing

        'データベースオープン
        con = cDBAccess.OpenDB(False)
        Try
            ' Each Label2 step reports a rising value (100, 200 and so on), so ProgressBar2
            ' advances as each group of tables loads.
            Me.Invoke(Me.Label2Delegate, "物件データ取得中...", 100)
            ' Each B_取扱物件 row is joined to its lat/long row, the four expense and four frontage
            ' queries, and both agent queries. Every join is a LEFT JOIN, so a property without
            ' those rows is still kept. Only rows with HP公開 true and 物件分類 other than 3 remain.
            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("B_取扱物件.*,")
            sbSql.AppendLine("接道方向1,幅員1,接道種別1,位置指定1,接面1,")
            sbSql.AppendLine("接道方向2,幅員2,接道種別2,位置指定2,接面2,")
            sbSql.AppendLine("接道方向3,幅員3,接道種別3,位置指定3,接面3,")
            sbSql.AppendLine("接道方向4,幅員4,接道種別4,位置指定4,接面4,")
            sbSql.AppendLine("諸費用名1,諸費用額1,諸費用名2,諸費用額2,諸費用名3,諸費用額3,諸費用名4,諸費用額4,緯度経度マスタ.*,")
            sbSql.AppendLine("Q_元付業者.*,Q_客付業者.*")
            sbSql.AppendLine(" FROM ((((((((((")
            sbSql.AppendLine("B_取扱物件 LEFT JOIN 緯度経度マスタ on 緯度経度マスタ.物件ID=B_取扱物件.物件番号)")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用1 ON B_取扱物件.物件番号=Q_取扱物件諸費用1.諸費用物件番号1)")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用2 ON B_取扱物件.物件番号=Q_取扱物件諸費用2.諸費用物件番号2 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用3 ON B_取扱物件.物件番号=Q_取扱物件諸費用3.諸費用物件番号3 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用4 ON B_取扱物件.物件番号=Q_取扱物件諸費用4.諸費用物件番号4 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件接道1 ON B_取扱物件.物件番号=Q_取扱物件接道1.接道物件番号1 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件接道2 ON B_取扱物件.物件番号=Q_取扱物件接道2.接道物件番号2 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件接道3 ON B_取扱物件.物件番号=Q_取扱物件接道3.接道物件番号3 )")
            sbSql.AppendLine(" LEFT JOIN Q_取扱物件接道4 ON B_取扱物件.物件番号=Q_取扱物件接道4.接道物件番号4 )")
            sbSql.AppendLine(" LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No )")
            sbSql.AppendLine(" LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No ")
            sbSql.AppendLine(" WHERE HP公開 = TRUE")
            sbSql.AppendLine(" AND 物件分類 <> 3")
            cProperty.DtBukken = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            ' Replace changes every 取扱 in the statement, including the joined query names, so the
            ' second run reads the matching 不要 tables. Its rows are merged into DtBukken, which
            ' then holds both sets in one table.
            sbSql.Replace("取扱", "不要")
            cProperty.DtBukken.Merge(cDBAccess.GetDataFromSql(con, sbSql.ToString))
            sbSql.Clear()

            If Not cProperty.DtBukken Is Nothing Then
                cLogger.LogWrite("物件データ：" & cProperty.DtBukken.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '画像データ取得処理(複合KEY)
            Me.Invoke(Me.Label2Delegate, "画像データ取得中...", 200)
            ' DataTable.Select with an aggregate expression finds the rows holding the smallest
            ' and largest 物件番号. With no rows, both bounds stay 0.
            Dim dr As DataRow() = cProperty.DtBukken.Select("物件番号 = MIN(物件番号)")
            Dim lngHtmlFileMin As Long = 0
            If dr.Length > 0 Then lngHtmlFileMin = CLng(dr(0).Item("物件番号"))
            dr = cProperty.DtBukken.Select("物件番号 = MAX(物件番号)")
            Dim lngHtmlFileMax As Long = 0
            If dr.Length > 0 Then lngHtmlFileMax = CLng(dr(0).Item("物件番号"))
            ' The minimum is rounded down to a multiple of 100, so picture chunks start on
            ' hundreds. For numbers 1234 to 1420 the loop fetches [1200,1300), [1300,1400) and
            ' [1400,1500) into PictureTable1200, PictureTable1300 and PictureTable1400 in
            ' dsPicture. With no properties, a single PictureTable0 covers 0 to 99.
            lngHtmlFileMin = lngHtmlFileMin - lngHtmlFileMin Mod 100

            '画像まとめて
            cProperty.dsPicture = New DataSet
            For ctr = lngHtmlFileMin To lngHtmlFileMax Step 100
                sbSql.Clear()
                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("物件番号,種類,表示順,画像公開,コメント,簡易コメント")
                sbSql.AppendLine(" FROM 画像マスタ WHERE 公開 = 1 AND (種類=" & CStr(1) & " OR 種類=" & CStr(2) & " OR 種類=" & CStr(5) & ") AND 物件番号 >= " & ctr & " AND 物件番号 < " & ctr + 100)
                cProperty.DtPicture = cDBAccess.GetDataFromSql(con, sbSql.ToString)
                cProperty.DtPicture.TableName = "PictureTable" & ctr
                cProperty.dsPicture.Tables.Add(cProperty.DtPicture)
            Next

            ' DtPicture is then replaced by every published picture row. The chunk tables stay in
            ' dsPicture; only the DtPicture reference changes.
            sbSql.Clear()
            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("物件番号,種類,表示順,画像公開,コメント,簡易コメント")
            sbSql.AppendLine(" FROM 画像マスタ WHERE 公開 = 1 AND (種類=" & CStr(1) & " OR 種類=" & CStr(2) & " OR 種類=" & CStr(5) & ")")
            cProperty.DtPicture = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtPicture Is Nothing Then
            Else
                cLogger.LogWrite("画像マスタ：" & cProperty.DtPicture.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '沿線/駅データ取得処理 
            Me.Invoke(Me.Label2Delegate, "沿線/駅データ取得中...", 300)
            ' Line and station rows are read in 表示順位 order. The uTrain list built at the end of
            ' this method keeps that line order.
            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("沿線番号,沿線名,レインズ沿線番号,表示名,表示順位")
            sbSql.AppendLine(" FROM 沿線マスタ ORDER BY 表示順位")
            cProperty.DtEnsen = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtEnsen Is Nothing Then
            Else
                cLogger.LogWrite("沿線マスタ：" & cProperty.DtEnsen.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("沿線番号,駅番号,駅名,レインズ駅番号,HP表示,HP表示J,表示順位,表示名")
            sbSql.AppendLine(" FROM 駅名マスタ ORDER BY 表示順位")
            cProperty.DtEki = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtEki Is Nothing Then
            Else
                cLogger.LogWrite("駅名マスタ：" & cProperty.DtEki.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '検索条件データ取得処理
            Me.Invoke(Me.Label2Delegate, "検索条件データ取得中...", 400)

            ' Only search conditions with both HP表示 and ページ公開 true are loaded.
            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("番号,タイトル,検索SQL,並び順,物件モード,物件種別,表示名,ファイル名,ページ公開,")
            sbSql.AppendLine("HP表示,グループ番号,title,description,keywords,分類")
            sbSql.AppendLine(" FROM 検索条件マスタ WHERE HP表示 = TRUE AND ページ公開 = True")

            cProperty.DtSrch = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtSrch Is Nothing Then
            Else
                cLogger.LogWrite("検索条件マスタ：" & cProperty.DtSrch.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("グループ番号,タイトル,説明,表示順,表示名,グループ名,種別")
            sbSql.AppendLine(" FROM 検索条件グループマスタ WHERE HP表示 = TRUE")
            cProperty.DtSrchGr = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtSrchGr Is Nothing Then
            Else
                cLogger.LogWrite("検索条件グループマスタ：" & cProperty.DtSrchGr.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '固定キーデータ取得処理
            Me.Invoke(Me.Label2Delegate, "固定キーデータ取得中...", 500)

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("固定キー名称,固定キー,固定キー定義,モード")
            sbSql.AppendLine(" FROM 固定キーマスタ")
            cProperty.DtFixedKey = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtFixedKey Is Nothing Then
            Else
                cLogger.LogWrite("固定キーマスタ：" & cProperty.DtFixedKey.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '特選/特色データ取得処理
            Me.Invoke(Me.Label2Delegate, "特選/特色データ取得中...", 600)

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("種別番号,特色No,特色名称,表示順番")
            sbSql.AppendLine(" FROM 特色マスタ")
            cProperty.DtTokushoku = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtTokushoku Is Nothing Then
            Else
                cLogger.LogWrite("特色マスタ：" & cProperty.DtTokushoku.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("特選No,特選名称,ファイル名,HP表示,表示順番,切替フラグ")
            sbSql.AppendLine(" FROM 特選マスタ")
            cProperty.DtTokusen = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtTokusen Is Nothing Then
            Else
                cLogger.LogWrite("特選マスタ：" & cProperty.DtTokusen.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            'エリアデータ取得処理
            Me.Invoke(Me.Label2Delegate, "エリアデータ取得中...", 700)

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("エリア番号,エリア名,HP表示,HP表示J,表示順")
            sbSql.AppendLine(" FROM エリアマスタ")
            cProperty.DtArea = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtArea Is Nothing Then
            Else
                cLogger.LogWrite("エリアマスタ：" & cProperty.DtArea.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("エリア番号,沿線番号,駅番号")
            sbSql.AppendLine(" FROM エリア駅")
            cProperty.DtAreaEki = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtAreaEki Is Nothing Then
            Else
                cLogger.LogWrite("エリア駅：" & cProperty.DtAreaEki.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            ' intTouPage comes from the settings GetIniData read, and SetUp has already waited for
            ' that. With 1, the building tables are read on a second connection and Label2's count
            ' resumes at 1000. Otherwise it resumes at 800. The three later steps each add 100, so
            ' the last report is 1200 or 1000.
            If cProperty.gHp.intTouPage = 1 Then
                cntProgress = 1000

                '棟データ取得処理
                con1 = cDBAccess.OpenDB(True)
                ' The 棟 messages go to Label1 and ProgressBar1, after GetIniData has finished
                ' with them.
                Me.Invoke(Me.Label1Delegate, "棟データ取得中...", 800)

                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("*")
                sbSql.AppendLine(" FROM 棟マスタ WHERE HP公開 = TRUE")
                ' Rows are ordered by three IIF keys and then by 棟物件名フリガナ itself. Each key gives
                ' '0' to an ordinary reading and a higher digit to a null, numeric-leading,
                ' pattern-matching or empty one, so flagged readings sort after the rest wherever
                ' the earlier keys tie.
                sbSql.AppendLine(" ORDER BY IIF(IsNull(棟物件名フリガナ) OR IsNumeric(Left(棟物件名フリガナ,1)),'2','0')")
                sbSql.AppendLine(" ,IIF(Left(棟物件名フリガナ,1) LIKE '[[a-zA-Z]','1','0')")
                sbSql.AppendLine(" ,IIF(棟マスタ.棟物件名フリガナ= '', '3','0')")
                sbSql.AppendLine(" ,棟物件名フリガナ")
                cProperty.DtTou = cDBAccess.GetDataFromSql(con1, sbSql.ToString)
                sbSql.Clear()

                If cProperty.DtTou Is Nothing Then
                Else
                    cLogger.LogWrite("棟データ：" & cProperty.DtTou.Rows.Count, cLogger.MessageType.Log, Nothing)
                End If

                Me.Invoke(Me.Label1Delegate, "棟物件データ取得中...", 900)

                ' This uses the same joins as the first property query plus an INNER JOIN on 棟物件.
                ' Only properties linked to a building are kept, each with its 棟番号. The 取扱 to 不要
                ' replacement and the merge work as they do for DtBukken.
                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("棟物件.棟番号,B_取扱物件.*,緯度経度マスタ.*,")
                sbSql.AppendLine("諸費用名1,諸費用額1,諸費用名2,諸費用額2,諸費用名3,諸費用額3,諸費用名4,諸費用額4,")
                sbSql.AppendLine("接道種別1,位置指定1,接道方向1,幅員1,接面1,")
                sbSql.AppendLine("接道種別2,位置指定2,接道方向2,幅員2,接面2,")
                sbSql.AppendLine("接道種別3,位置指定3,接道方向3,幅員3,接面3,")
                sbSql.AppendLine("接道種別4,位置指定4,接道方向4,幅員4,接面4,")
                sbSql.AppendLine("Q_元付業者.*,Q_客付業者.*")
                sbSql.AppendLine(" FROM (((((((((((")
                sbSql.AppendLine("B_取扱物件 LEFT JOIN 緯度経度マスタ on 緯度経度マスタ.物件ID=B_取扱物件.物件番号)")
                sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用1 ON B_取扱物件.物件番号=Q_取扱物件諸費用1.諸費用物件番号1)")
                sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用2 ON B_取扱物件.物件番号=Q_取扱物件諸費用2.諸費用物件番号2 )")
                sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用3 ON B_取扱物件.物件番号=Q_取扱物件諸費用3.諸費用物件番号3 )")
                sbSql.AppendLine(" LEFT JOIN Q_取扱物件諸費用4 ON B_取扱物件.物件番号=Q_取扱物件諸費用4.諸費用物件番号4 )")
                sbSql.AppendLine(" LEFT OUTER JOIN Q_取扱物件接道1 ON  B_取扱物件.物件番号 = Q_取扱物件接道1.接道物件番号1 )")
                sbSql.AppendLine(" LEFT OUTER JOIN Q_取扱物件接道2 ON  B_取扱物件.物件番号 = Q_取扱物件接道2.接道物件番号2 )")
                sbSql.AppendLine(" LEFT OUTER JOIN Q_取扱物件接道3 ON  B_取扱物件.物件番号 = Q_取扱物件接道3.接道物件番号3 )")
                sbSql.AppendLine(" LEFT OUTER JOIN Q_取扱物件接道4 ON  B_取扱物件.物件番号 = Q_取扱物件接道4.接道物件番号4 )")
                sbSql.AppendLine(" LEFT JOIN Q_元付業者 on Q_元付業者.元付業者番号 = B_取扱物件.元付業者No )")
                sbSql.AppendLine(" LEFT JOIN Q_客付業者 on Q_客付業者.客付業者番号 = B_取扱物件.客付業者No )")
                sbSql.AppendLine(" INNER JOIN 棟物件 on B_取扱物件.物件番号 = 棟物件.物件番号 ")
                sbSql.AppendLine(" WHERE HP公開 = TRUE")
                cProperty.DtTouBukken = cDBAccess.GetDataFromSql(con1, sbSql.ToString)
                sbSql.Replace("取扱", "不要")
                cProperty.DtTouBukken.Merge(cDBAccess.GetDataFromSql(con1, sbSql.ToString))
                sbSql.Clear()
                If cProperty.DtTouBukken Is Nothing Then
                Else
                    cLogger.LogWrite("棟物件データ：" & cProperty.DtTouBukken.Rows.Count, cLogger.MessageType.Debug, Nothing)
                End If


            Else
                cntProgress = 800

            End If


            Me.Invoke(Me.Label2Delegate, "表示設定データ取得中...", cntProgress)

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM B_間取マスタ")
            cProperty.DtMadori = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtMadori Is Nothing Then
            Else
                cLogger.LogWrite("間取データ：" & cProperty.DtMadori.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            cntProgress = cntProgress + 100
            Me.Invoke(Me.Label2Delegate, "間取データ取得中...", cntProgress)

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM 駅別一覧表示マスタ")
            cProperty.DtEkiPrev = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtEkiPrev Is Nothing Then
            Else
                cLogger.LogWrite("駅別一覧表示マスタ：" & cProperty.DtEkiPrev.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM 詳細画面表示マスタ")
            cProperty.DtDetailPrev = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtDetailPrev Is Nothing Then
            Else
                cLogger.LogWrite("詳細画面表示マスタ：" & cProperty.DtDetailPrev.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM B_種別マスタ ORDER BY 種別番号")
            cProperty.DtShubetu = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtShubetu Is Nothing Then
            Else
                cLogger.LogWrite("種別マスタ：" & cProperty.DtShubetu.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '価格履歴データ取得処理
            '   Page分けに備えて1000件ごとに履歴データを格納
            lngHtmlFileMin = lngHtmlFileMin - lngHtmlFileMin Mod 1000
            ' lngHtmlFileMin has just been rounded down to a multiple of 1000. For numbers 1234 to
            ' 1420, one table, PriceTable1000, holds history rows with 物件No from 1000 to 1999.
            ' Each table is named after its lower bound.
            cProperty.DsPriceChange = New Data.DataSet
            For ctr = lngHtmlFileMin To lngHtmlFileMax Step 1000
                sbSql.Clear()
                sbSql.AppendLine("SELECT ")
                sbSql.AppendLine("*")
                sbSql.AppendLine(" FROM 価格履歴マスタ WHERE HP掲載=TRUE AND 物件No >= " & CStr(ctr) & " AND 物件No < " & CStr(ctr + 1000))
                cProperty.DtPriceChange = cDBAccess.GetDataFromSql(con, sbSql.ToString)
                cProperty.DtPriceChange.TableName = "PriceTable" & CStr(ctr)
                cProperty.DsPriceChange.Tables.Add(cProperty.DtPriceChange)
            Next
            '   全価格履歴格納
            sbSql.Clear()
            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM 価格履歴マスタ WHERE HP掲載=TRUE")
            ' As with pictures, DtPriceChange ends up holding every published history row, and the
            ' chunk tables stay in DsPriceChange.
            cProperty.DtPriceChange = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()


            If cProperty.DtPriceChange Is Nothing Then
            Else
                cLogger.LogWrite("価格履歴マスタ：" & cProperty.DtPriceChange.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM ランクマスタ WHERE 切替フラグ=21 ORDER BY 表示順位 ASC")
            cProperty.DtRank = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtRank Is Nothing Then
            Else
                cLogger.LogWrite("ランクマスタ：" & cProperty.DtRank.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            ' Only lat/long rows with 物件ID = 0 and GoogleMap公開 set are kept. Each is joined to the
            ' rank row with 切替フラグ 21 whose 番号 equals its 分類ID. The join is a LEFT JOIN, so a point
            ' without a matching rank row is still kept, with empty rank columns.
            sbSql.AppendLine(" FROM 緯度経度マスタ LEFT JOIN (SELECT * FROM ランクマスタ WHERE 切替フラグ=21) ランクマスタ ON 緯度経度マスタ.分類ID=ランクマスタ.番号")
            sbSql.AppendLine(" WHERE 緯度経度マスタ.物件ID=0")
            sbSql.AppendLine(" AND 緯度経度マスタ.GoogleMap公開=TRUE")
            sbSql.AppendLine(" ORDER BY ランクマスタ.表示順位 ASC")
            cProperty.DtLocalInfo = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtLocalInfo Is Nothing Then
            Else
                cLogger.LogWrite("地域情報：" & cProperty.DtLocalInfo.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("*")
            sbSql.AppendLine(" FROM HP追加タグマスタ")
            cProperty.DtAddTag = cDBAccess.GetDataFromSql(con, sbSql.ToString)
            sbSql.Clear()

            If cProperty.DtAddTag Is Nothing Then
            Else
                cLogger.LogWrite("HP追加タグマスタ：" & cProperty.DtAddTag.Rows.Count, cLogger.MessageType.Log, Nothing)
            End If

            '後で棟関連処理 その為のコール下関数
            Call cCommon.GetShintikuNo()

            '種別選択肢用変数作成
            For ctr = 0 To cProperty.DtShubetu.Rows.Count - 1
                ' The array grows by one slot per row through ReDim Preserve, so strSyubetuM(i)
                ' holds the 種別 of the i-th row in 種別番号 order. A null DtShubetu throws here, and
                ' the Catch below handles it.
                ReDim Preserve cProperty.strSyubetuM(ctr)
                cProperty.strSyubetuM(ctr) = CStr(cProperty.DtShubetu.Rows(ctr).Item("種別"))
            Next

            'テーブルから抽出するフィールド名リスト
            ' 特選データ取得

            Dim TokusenM As cDefine.TOKUSEN_ITEM_CLASS                              '～特選マスタ
            Dim TokusenLst As List(Of cDefine.DBFIELD_ITEM_CLASS)
            Dim tmpTokusen As cDefine.DBFIELD_ITEM_CLASS
            Dim datRows() As DataRow

            If Not cProperty.DtTokusen Is Nothing Then
                ' Two passes, for 切替フラグ 0 and then 1, each append one TOKUSEN_ITEM_CLASS to
                ' uTokusen holding that flag's rows sorted by 特選No. A flag with no rows still
                ' appends an entry with an empty list. A null in any of the four read columns
                ' makes the conversion throw.
                For ctr2 As Integer = 0 To 1
                    TokusenM = New cDefine.TOKUSEN_ITEM_CLASS
                    TokusenLst = New List(Of cDefine.DBFIELD_ITEM_CLASS)
                    datRows = cProperty.DtTokusen.Select("切替フラグ=" & CStr(ctr2), "特選No ASC")

                    For Each drTokusen As DataRow In datRows
                        tmpTokusen = New cDefine.DBFIELD_ITEM_CLASS
                        tmpTokusen.lngNo = CLng(drTokusen.Item("特選No"))                      '特選No
                        tmpTokusen.strName = CStr(drTokusen.Item("特選名称"))                 '特選名称
                        tmpTokusen.strFileName = CStr(drTokusen.Item("ファイル名"))           'ファイル名
                        tmpTokusen.blnAppear = CBool(drTokusen.Item("HP表示"))                'HP表示
                        TokusenLst.Add(tmpTokusen)
                    Next
                    TokusenM.uTokusenM = TokusenLst
                    cProperty.uTokusen.Add(TokusenM)
                Next
            End If


            Dim TrainM As cDefine.TRAIN_CLASS
            Dim StationM As cDefine.STATION_INFO
            Dim StationLst As List(Of cDefine.STATION_INFO)

            If Not cProperty.DtEnsen Is Nothing Then
                For ctr2 As Integer = 0 To cProperty.DtEnsen.Rows.Count - 1
                    ' For each line in DtEnsen order, its stations are picked by 沿線番号 and sorted
                    ' by 表示順位. A line with no stations is skipped and never reaches uTrain.
                    Dim dtr() As DataRow = cProperty.DtEki.Select("沿線番号=" & CStr(cProperty.DtEnsen.Rows(ctr2).Item("沿線番号")), "表示順位")
                    TrainM = New cDefine.TRAIN_CLASS
                    If dtr.Count > 0 Then
                        StationLst = New List(Of cDefine.STATION_INFO)
                        For Each drEki As DataRow In dtr
                            StationM = New cDefine.STATION_INFO
                            StationM.strName = CStr(drEki.Item("駅名"))              '駅名称
                            StationM.strIndName = CStr(drEki.Item("表示名"))             '駅表示
                            StationM.lngNo = CLng(drEki.Item("駅番号"))               '駅番号
                            StationM.strReinsNo = CStr(drEki.Item("レインズ駅番号")) 'レインズ駅番号
                            StationM.blnHpUp = CBool(drEki.Item("HP表示"))           'HP表示
                            StationM.blnHpUpJ = CBool(drEki.Item("HP表示J"))         'HP表示J
                            StationLst.Add(StationM)
                        Next
                        TrainM.uStation = StationLst                                'Station
                        TrainM.strName = CStr(cProperty.DtEnsen.Rows(ctr2).Item("沿線名"))                    '沿線名称
                        TrainM.strIndName = CStr(cProperty.DtEnsen.Rows(ctr2).Item("表示名"))                  '沿線表示名
                        TrainM.lngNo = CLng(cProperty.DtEnsen.Rows(ctr2).Item("沿線番号"))                     '沿線番号
                        TrainM.strReinsNo = CStr(cProperty.DtEnsen.Rows(ctr2).Item("レインズ沿線番号"))
                        cProperty.uTrain.Add(TrainM)
                    End If
                Next
            End If

            cntProgress = cntProgress + 100
            Me.Invoke(Me.Label2Delegate, "データ取得完了しました。", cntProgress)

        Catch ex As Exception
            ' The error is shown and kept in p_Exception so StartUp stops before generating pages;
            ' SetUp goes on waiting for the other threads.
            p_Exception = ex
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "エラー")
        Finally
            ' con is closed in every case. con1 is closed only when the building branch opened it.
            cDBAccess.CloseDB(con)
            If Not con1 Is Nothing Then
                cDBAccess.CloseDB(con1)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' INI取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetIniData()
        Dim clsSysFile As cSysFile
        clsSysFile = New cSysFile

        ' Fills cProperty.gHp from the settings files in a fixed order (GetSysDat, GetSysCfg, then
        ' GetSysHpBasic) and then appends four colour sets to HpColor.
        Try
            Dim TmpColor As cDefine.HP_CATEGORY_COLOR_CLASS
            Me.Invoke(Me.Label1Delegate, "syscfg.iniファイル読込中...", 250)
            clsSysFile.GetSysDat(cProperty.gHp)
            clsSysFile.GetSysCfg(cProperty.gHp)
            Me.Invoke(Me.Label1Delegate, "syshp.ini(基本設定)ファイル読込中...", 500)
            clsSysFile.GetSysHpBasic(cProperty.gHp)

            ' HpColor gets its entries in the order 居住/通常, 事業/通常, 居住/会員, 事業/会員, so the set for a
            ' pair sits at index ctr * 2 + ctr2. For example, 事業/会員 is at 1 * 2 + 1 = 3.
            ' GetSysHpCustom takes the 居住/事業 index before the 通常/会員 index.
            For ctr = 0 To 1
                Dim strAppType As String = IIf(ctr = 0, "通常", "会員")
                For ctr2 = 0 To 1
                    Dim strApp As String = IIf(ctr2 = 0, "居住", "事業")
                    Me.Invoke(Me.Label1Delegate, "syshp.ini(" & strApp & "/" & strAppType & ")ファイル読込中...", 750)
                    TmpColor = New cDefine.HP_CATEGORY_COLOR_CLASS
                    clsSysFile.GetSysHpCustom(TmpColor, ctr2, ctr)
                    cProperty.HpColor.Add(TmpColor)
                Next
            Next
            ' The version file is written only after every setting was read. An exception earlier
            ' in the Try skips it.
            Me.Invoke(Me.Label1Delegate, "iniファイル情報取得完了しました。", 1000)

            'バージョン情報をバージョンファイルに書き込む
            Call MakeVersionHP(cCommon.VBAddBackslash(cProperty.AppPath) & "B_Html\Version")

        Catch ex As Exception
            ' Errors here are shown but not stored in p_Exception, so SetUp and StartUp carry on
            ' with whatever settings were loaded.
            MsgBox(ex.Message)
        Finally
            If Not clsSysFile Is Nothing Then
                clsSysFile = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Html削除処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HtmlDel()
        ' Deletes generated pages under B_Html and creates any output folder that is missing.
        ' Top-level *.html files are deleted from B_Html, kaiin, g\syousai, g\syousaiph and i. For
        ' syousai, kaiin\syousai, mail\syousai and i\syousai, only the *.html files inside each
        ' subfolder are deleted; the folders and any files directly inside them stay.
        Try

            Me.Invoke(Me.Label3Delegate, "物件一覧/駅別一覧Htmlファイル削除中...", 125)

            For Each strDelFileName As String In System.IO.Directory.GetFiles(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\"), "*.html")
                System.IO.File.Delete(strDelFileName)
            Next
            Me.Invoke(Me.Label3Delegate, "詳細Htmlファイル削除中...", 250)

            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "syousai") Then
                For Each strSyoPath As String In System.IO.Directory.GetDirectories(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "syousai", "*")
                    For Each strDelFileName As String In System.IO.Directory.GetFiles(strSyoPath, "*.html")
                        System.IO.File.Delete(strDelFileName)
                    Next
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "syousai")
            End If

            Me.Invoke(Me.Label3Delegate, "物件一覧/駅別一覧(会員)Htmlファイル削除中...", 375)

            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "kaiin") Then
                For Each strDelFileName As String In System.IO.Directory.GetFiles(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "kaiin", "*.html")
                    System.IO.File.Delete(strDelFileName)
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "kaiin")
            End If

            Me.Invoke(Me.Label3Delegate, "詳細(会員)Htmlファイル削除中...", 500)
            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("kaiin") & "syousai") Then
                For Each strSyoPath As String In System.IO.Directory.GetDirectories(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("kaiin") & "syousai", "*")
                    For Each strDelFileName As String In System.IO.Directory.GetFiles(strSyoPath, "*.html")
                        System.IO.File.Delete(strDelFileName)
                    Next
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("kaiin") & "syousai")
            End If

            If Not System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "mail") Then
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "mail")
            End If

            Me.Invoke(Me.Label3Delegate, "詳細(メール)Htmlファイル削除中...", 625)
            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("mail") & "syousai") Then
                For Each strSyoPath As String In System.IO.Directory.GetDirectories(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("mail") & "syousai", "*")
                    For Each strDelFileName As String In System.IO.Directory.GetFiles(strSyoPath, "*.html")
                        System.IO.File.Delete(strDelFileName)
                    Next
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("mail") & "syousai")
            End If

            '棟フォルダ削除
            Me.Invoke(Me.Label3Delegate, "棟Htmlファイル削除中...", 750)
            ' The g folder is only created when missing. No files directly inside it are deleted.
            If Not System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "g\") Then
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "g\")
            End If

            Me.Invoke(Me.Label3Delegate, "棟詳細Htmlファイル削除中...", 875)
            Dim strTouPath As String
            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousai") Then
                strTouPath = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousai"
                For Each strDelFileName As String In System.IO.Directory.GetFiles(strTouPath, "*.html")
                    System.IO.File.Delete(strDelFileName)
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousai")
            End If

            Me.Invoke(Me.Label3Delegate, "棟スマフォファイル削除中...", 1000)
            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousaiph") Then
                strTouPath = cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousaiph"
                For Each strDelFileName As String In System.IO.Directory.GetFiles(strTouPath, "*.html")
                    System.IO.File.Delete(strDelFileName)
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("g\") & "syousaiph")
            End If

            For Each strDelFileName As String In System.IO.Directory.GetFiles(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "i", "*.html")
                System.IO.File.Delete(strDelFileName)
            Next

            '新築
            If System.IO.Directory.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "syousai") Then
                For Each strSyoPath As String In System.IO.Directory.GetDirectories(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & cCommon.VBAddBackslash("i") & "syousai", "*")
                    For Each strDelFileName As String In System.IO.Directory.GetFiles(strSyoPath, "*.html")
                        System.IO.File.Delete(strDelFileName)
                    Next
                Next
            Else
                System.IO.Directory.CreateDirectory(cCommon.VBAddBackslash(cProperty.AppPath) & cCommon.VBAddBackslash("B_Html\") & "syousai")
            End If
            Me.Invoke(Me.Label3Delegate, "Htmlファイル削除完了しました。", 1125)


        Catch ex As Exception
            ' The first failing delete stops the rest of the cleanup. The error is shown but not
            ' stored in p_Exception, so page generation still runs afterwards.
            MsgBox("エラーは発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub

#End Region

#Region " btn event "

    ''' <summary>
    ''' Runs the list generator on the UI thread without a worker thread and then shows the start
    ''' and end times. It uses whatever cProperty tables are loaded at that moment.
    ''' </summary>
    Private Sub btnListStart_Click(sender As System.Object, e As System.EventArgs) Handles btnListStart.Click
        Dim dt As Date = Now
        Dim cl As New cLists(Me)
        cl.MakeHtml()
        cl = Nothing
        MsgBox("開始:" & dt & vbNewLine & "終了:" & Now)

    End Sub

    ''' <summary>
    ''' Runs the detail generator on the UI thread and disposes it once it returns.
    ''' </summary>
    Private Sub btnDetailStart_Click(sender As System.Object, e As System.EventArgs) Handles btnDetailStart.Click
        Dim dt As Date = Now
        Dim cl As New cDetail(Me)
        cl.StartProcess()
        cl.Dispose()
        cl = Nothing
        MsgBox("開始:" & dt & vbNewLine & "終了:" & Now)
    End Sub

    ''' <summary>
    ''' Runs the building list generator on the UI thread, without the intTouPage check that
    ''' MakeTouHtml makes.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim dt As Date = Now
        Dim cl As New cTouList(Me)
        cl.StartProcess()
        cl = Nothing
        MsgBox("開始:" & dt & vbNewLine & "終了:" & Now)
    End Sub
    ''' <summary>
    ''' Runs the building detail generator on the UI thread, also without the intTouPage check.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim dt As Date = Now
        Dim cl As New cTouDetail(Me)
        cl.StartProcess()
        cl = Nothing
        MsgBox("開始:" & dt & vbNewLine & "終了:" & Now)
    End Sub

    ''' <summary>
    ''' Runs on t3 for any intTouPage other than 0. It writes the building CSS, then the building
    ''' list pages, then the building detail pages, one after another on the same thread.
    ''' </summary>
    Private Sub MakeTouHtml()
        If cProperty.gHp.intTouPage = 0 Then Exit Sub
        Call cCommon.MakeTouCssPh()

        Dim cl As New cTouList(Me)
        cl.StartProcess()
        cl = Nothing

        Dim cld As New cTouDetail(Me)
        cld.StartProcess()
        cld = Nothing
    End Sub

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <param name="sender">btnCancel</param>
    ''' <param name="e">Click</param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' Only sets the flag and the label texts; no thread is stopped here. StartUp reads the
        ' flag after all three generator threads have ended and then skips the upload.
        p_blnCancel = True
        Me.Label1.Text = "キャンセル中です..."
        Me.Label2.Text = "キャンセル中です..."
        Me.Label3.Text = "キャンセル中です..."
    End Sub

#End Region

    ''' <summary>
    ''' Uses the first of the two executables found in AppPath. The second one adds ' MS' to the
    ''' version text. When neither exists, no version file is written.
    ''' </summary>
    Private Sub MakeVersionHP(strFileName As String)
        Dim strAppPath As String = ""
        Dim strAddVer As String = ""
        Dim sbHtml As StringBuilder

        If File.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & "B8Pro.exe") Then
            strAppPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B8Pro.exe"
        ElseIf File.Exists(cCommon.VBAddBackslash(cProperty.AppPath) & "B8ProMulti.exe") Then
            strAppPath = cCommon.VBAddBackslash(cProperty.AppPath) & "B8ProMulti.exe"
            strAddVer = " MS"
        Else
            Exit Sub

        End If

        sbHtml = New StringBuilder
        ' Any old file at strFileName is deleted first. Then one line is written in Shift_JIS: a
        ' fixed label, the executable's FileVersion and the suffix.
        Dim FvInfo As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(strAppPath)

        '古いファイルが存在した場合、削除する
        If Dir(strFileName) <> "" Then Kill(strFileName)

        sbHtml.AppendLine("＠dream-Progre 売買版 " & FvInfo.FileVersion & strAddVer)

        'ファイル書き込み処理
        Call cCommon.FileWrite(strFileName, sbHtml.ToString, System.Text.Encoding.GetEncoding("Shift_JIS"))
    End Sub


End Class
