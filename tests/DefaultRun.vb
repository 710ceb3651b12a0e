''' <summary>
''' 出荷時の設定とデータで一度だけ実行した結果（同じコレクションのテストで共有する）
''' </summary>
Public Class DefaultRun
    Public ReadOnly App As String
    Public ReadOnly Finished As Boolean

    Public Sub New()
        App = AppRun.NewAppFolder()
        ' These arguments start no upload (see UploadTests); the run's result is kept in Finished
        ' so each test can assert it.
        Finished = AppRun.Run(App, "PC01 0 """" 0 0")
    End Sub

    Public Function Page(ByVal relPath As String) As String
        Return AppRun.ReadPage(App, relPath)
    End Function
End Class

<CollectionDefinition("既定の実行")>
Public Class DefaultRunCollection
    Implements ICollectionFixture(Of DefaultRun)
End Class
