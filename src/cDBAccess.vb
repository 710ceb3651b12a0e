' Opens a password-protected Jet 4.0 database file under the application's B_db folder through OLE
' DB. It runs queries into DataTables and runs update statements, and it re-creates that file by
' copying the base database. The blnCopyMode flag picks between a work file and a copy file;
' CreateWorkDB and OpenDB must get the same value so the copied file is the one opened. Errors are
' logged through cLogger and come back as Nothing or False instead of being thrown, so callers
' must check the result. The caller owns each opened connection and releases it with CloseDB.
Imports System.Data.OleDb

Public Class cDBAccess
    'DBアクセスクラス

    ''' <summary>
    ''' DBオープン処理
    ''' </summary>
    ''' <param name="blnCopyMode"></param>
    ''' <returns>
    ''' 成功…コネクション
    ''' 失敗…null
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function OpenDB(Optional blnCopyMode As Boolean = False) As OleDbConnection

        ' The connection is created outside the Try block so the Catch can dispose it when Open
        ' fails.
        Dim cn As New OleDbConnection
        Dim strDataSource As String
        Dim strUser As String
        Dim strPassword As String
        Dim connectionString As String

        strUser = "Admin"
        strPassword = "<DB_PASSWORD>"

        ' Either way, only a copy is opened, never the base B8ProDB.mdb that CreateWorkDB copies
        ' from.
        If blnCopyMode = False Then 'データの更新時、基データに対して更新はしない
            'この位置がアプリケーションのDBファイルの位置
            strDataSource = cCommon.VBAddBackslash(cProperty.AppPath) + "B_db\B8ProDBWorkHp.mdb"
        Else
            strDataSource = cCommon.VBAddBackslash(cProperty.AppPath) + "B_db\B8ProDBCopyHp.mdb"
        End If

        '****** 接続文字列作成 ******
        Try
            'プロバイダはJET4.0
            connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;"
            'データソース=<データベースファイル名>(.mdb)
            connectionString += "Data Source=" + strDataSource + ";"
            connectionString += "Jet OLEDB:Database Password=" + strPassword

            cn.ConnectionString = connectionString
            '****** 接続 *****
            cn.Open()

            ' The connection is returned already open; the caller must close it, for example
            ' through CloseDB.
            Return cn
        Catch ex As Exception  ' 例外が発生した時の処理
            cLogger.LogWrite("OpenDBエラー", cLogger.MessageType.Err, ex)
            cn.Dispose()

            ' Callers must test for Nothing; the cause is only in the log.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' クローズ処理
    ''' </summary>
    ''' <param name="Cn">
    ''' DB接続オブジェクト
    ''' </param>
    ''' <returns>
    ''' 成功…true
    ''' 失敗…false
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function CloseDB(ByVal Cn As OleDb.OleDbConnection) As Boolean
        ' There is no Try here, so an exception from Close goes to the caller; whenever the method
        ' returns, it returns True.
        Cn.Close()
        Cn.Dispose()
        Return (True)
    End Function

    ''' <summary>
    ''' データ取得処理1
    ''' </summary>
    ''' <param name="Cn">
    ''' DB接続オブジェクト
    ''' </param>
    ''' <param name="strSql">
    ''' SQL文字列
    ''' </param>
    ''' <returns>
    ''' 成功…取得したデータテーブル
    ''' 失敗…null
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataFromSql(ByVal Cn As OleDb.OleDbConnection, _
                                         ByVal strSql As String) As DataTable

        Dim dt As New DataTable

        Try

            Using myCmd As New OleDbCommand(strSql, Cn)
                Using da As New OleDbDataAdapter(myCmd)

                    ' Fill opens the connection if it is closed and then restores its earlier
                    ' state.
                    da.Fill(dt)

                End Using
            End Using

            Return (dt)

        Catch ex As Exception  ' 例外が発生した時の処理
            cLogger.LogWrite("GetDataFromSqlエラー", cLogger.MessageType.Err, ex)

            dt.Dispose()
            dt = Nothing

            ' A query with no rows gives an empty table rather than Nothing, so Nothing always
            ' means an error.
            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' データ更新処理メソッド
    ''' </summary>
    ''' <param name="Cn">
    ''' DB接続オブジェクト
    ''' </param>
    ''' <param name="strSql">
    ''' SQL文字列
    ''' </param>
    ''' <param name="Trans">
    ''' トランザクションオブジェクト
    ''' </param>
    ''' <returns>
    ''' 成功…True
    ''' 失敗…False
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateData( _
                            ByVal Cn As OleDb.OleDbConnection, _
                            ByVal strSql As String, _
                            Optional ByVal Trans As OleDb.OleDbTransaction = Nothing, _
                            Optional ByVal AllDel As Boolean = False) As Boolean

        Dim flg As Integer

        Try
            ' When Trans is Nothing, the statement runs outside any transaction.
            Using cmd As New OleDbCommand(strSql, Cn, Trans)

                flg = cmd.ExecuteNonQuery()

                ' With AllDel, success no longer depends on the affected row count, so a statement
                ' that touches zero rows still returns True.
                If AllDel = True Then
                    Return True
                End If

                ' Example: an UPDATE that matches no rows returns 0 and reports False. Statements
                ' other than INSERT, UPDATE or DELETE return -1 from ExecuteNonQuery, so they also
                ' report False unless AllDel is set.
                If flg <= 0 Then
                    Return False
                Else
                    Return True
                End If

            End Using

        Catch ex As Exception
            cLogger.LogWrite("UpdateDataエラー", cLogger.MessageType.Err, ex)
            Return False
        End Try

    End Function

    Public Shared Function CreateWorkDB(Optional ByVal blnCopyMode As Boolean = False) As Boolean

        Try

            Dim strSrcDBPath As String
            Dim strDestDBPath As String

            'コピー元
            strSrcDBPath = cCommon.VBAddBackslash(cProperty.AppPath) + "B_db\B8ProDB.mdb"

            If blnCopyMode = False Then 'データの更新時、基データに対して更新はしない
                'コピー先
                strDestDBPath = cCommon.VBAddBackslash(cProperty.AppPath) + "B_db\B8ProDBWorkHp.mdb"
            Else
                strDestDBPath = cCommon.VBAddBackslash(cProperty.AppPath) + "B_db\B8ProDBCopyHp.mdb"
            End If

            ' Overwrite is True, so each call replaces the destination and drops any changes made
            ' to the earlier copy; an IO failure is logged and gives False.
            System.IO.File.Copy(strSrcDBPath, strDestDBPath, True)

            Return True

        Catch ex As Exception
            cLogger.LogWrite("[cDBAccess][CreateWorkDB]", cLogger.MessageType.Err, ex)
            Return False

        End Try


    End Function

End Class
