' テストはXvfbの同じ画面でウィンドウを名前で探すため、一つずつ実行する
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
