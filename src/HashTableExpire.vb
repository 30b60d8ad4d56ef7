Imports System.Threading

''' <summary>有効期限を有する単純なキーと値のペア</summary>
''' <remarks></remarks>
Public Class HashTableExpire
	Inherits Hashtable
	Implements IDisposable

	''' <summary>既定の有効期間</summary>
	''' <remarks></remarks>
	Protected Const DEFAULT_SurvivalTime As Integer = 60 * 60 * 1000

	''' <summary>既定のスレッドの待機時間</summary>
	''' <remarks></remarks>
	Protected Const DEFAULT_WaitTime As Integer = 1000

	''' <summary>既定の更新間隔</summary>
	''' <remarks></remarks>
	Protected Const DEFAULT_SkipTime As Integer = 0

	''' <summary>有効期間</summary>
	''' <remarks></remarks>
	Protected ReadOnly SurvivalTime As Integer

	''' <summary>スレッドの待機時間</summary>
	''' <remarks></remarks>
	Protected ReadOnly WaitTime As Integer

	''' <summary>更新間隔</summary>
	''' <remarks></remarks>
	Protected ReadOnly SkipTime As Integer

	''' <summary>有効期間を管理するためのリスト</summary>
	''' <remarks></remarks>
	Protected ListExpire As New ArrayList

	''' <summary>有効期限切れのスレッド</summary>
	''' <remarks></remarks>
	Private ThreadExpire As Thread

	''' <summary>既定のコンストラクタ</summary>
	''' <param name="survivalTime">有効期間 (ミリ秒)</param>
	''' <param name="waitTime">スレッドの待機時間 (ミリ秒)</param>
	''' <param name="skipTime">更新間隔 (ミリ秒)</param>
	''' <remarks></remarks>
	Public Sub New(Optional ByVal survivalTime As Integer = _
	  DEFAULT_SurvivalTime, Optional ByVal waitTime As Integer = _
	  DEFAULT_WaitTime, Optional ByVal skipTime As Integer = _
	  DEFAULT_SkipTime)
		' All three times are in milliseconds and are compared with Environment.TickCount.
		Me.SurvivalTime = survivalTime
		Me.WaitTime = waitTime
		Me.SkipTime = skipTime

		'スレッドを作成
		ThreadExpire = New Thread( _
		  New ThreadStart(AddressOf ThreadExpire_Run))

		'バックグラウンドにするとウィンドウ・サービスが終わった時点で
		'自動的に終了するため、以下の Dispose は不要になるが念のため
		ThreadExpire.IsBackground = True

		'スレッドを開始
		ThreadExpire.Start()
	End Sub

	''' <summary>重複する呼び出しを検出するための変数</summary>
	''' <remarks></remarks>
	Private disposedValue As Boolean = False

	''' <summary>Disposable パターンの実装に従う</summary>
	''' <param name="disposing">適切なスレッドから、アンマネージ リソー
	''' スを解放するために呼び出されている場合にのみ、マネージ オブジェ
	''' クトにアクセスする必要があります。
	''' ファイナライザ スレッドから呼び出されている場合、オブジェクトは
	''' マネージ リソースへのアクセスを止めてファイナライズ シーケンス
	''' に参加させる必要があります。</param>
	''' <remarks></remarks>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The thread is aborted only on the first Dispose; later calls do nothing.
		If Not Me.disposedValue Then
			If disposing Then
				'スレッドを停止
				ThreadExpire.Abort()
			End If
		End If
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	''' <summary>
	''' このコードはコードのパターンを正しく実装できるように Visual Basic で追加されています。
	''' このコード定義を変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) 内に記述します。
	''' </summary>
	''' <remarks></remarks>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

	Private Sub ThreadExpire_Run()
		Do While (True)
			Dim itemInfoImp As ItemInfoInner

			' Every read and write of the table and of ListExpire happens under this lock, so
			' both collections change together.
			SyncLock ListExpire
				'最初の項目から有効期限の古い順に並んでいる
				Do While ListExpire.Count > 0
					itemInfoImp = DirectCast(ListExpire(0), ItemInfoInner)

					' ListExpire is ordered oldest expiry first, so the sweep stops at the
					' first entry that has not expired. This holds because every entry uses
					' the same SurvivalTime and renewals move an entry to the end. The ticks
					' are compared by their difference, which stays right when TickCount wraps.
					If WrapTick(CLng(Environment.TickCount) - itemInfoImp.ExpiryTime) <= 0 Then Exit Do

					' An entry that the table no longer holds, as after the inherited Clear,
					' is only dropped from the list, which shrinks so the loop ends.
					If MyBase.Item(itemInfoImp.Key) IsNot itemInfoImp Then ListExpire.RemoveAt(0) : Continue Do

					' Calls this class's Remove, which also drops the entry from ListExpire.
					' The lock is re-entrant, so taking it again here does not block.
					Remove(itemInfoImp.Key)
				Loop
			End SyncLock

			' Sleeps outside the lock so other callers are not blocked. An expired entry can
			' therefore survive up to WaitTime longer.
			Thread.Sleep(WaitTime)
		Loop
	End Sub

	''' <summary>
	''' 有効期間を更新します
	''' </summary>
	''' <param name="key"></param>
	''' <remarks></remarks>
	Public Function UpdateExpire(ByVal key As Object) As Boolean
		SyncLock ListExpire
			Dim itemInfoImp As ItemInfoInner = _
			  DirectCast(MyBase.Item(key), ItemInfoInner)

			' Hashtable returns Nothing for a missing key, so an absent key gives False.
			If itemInfoImp Is Nothing Then
				Return False
			End If

			Me.UpdateExpireCore(itemInfoImp)
		End SyncLock
		Return True
	End Function

	''' <summary>
	''' 有効期間を更新します
	''' </summary>
	''' <param name="itemEx"></param>
	''' <remarks></remarks>
	Public Function UpdateExpire(ByVal itemEx As ItemInfo) As Boolean
		SyncLock ListExpire
			' itemEx must be the wrapper that the table holds now, as GetItemInfo returned it;
			' one whose key has since expired or been added again is refused.
			If MyBase.Item(itemEx.Key) IsNot itemEx Then
				Return False
			End If

			Me.UpdateExpireCore(DirectCast(itemEx, ItemInfoInner))
		End SyncLock
		Return True
	End Function

	''' <summary>
	''' 有効期間を更新します
	''' </summary>
	''' <param name="itemEx"></param>
	''' <remarks></remarks>
	Protected Sub UpdateExpireCore(ByVal itemEx As ItemInfoInner)
		' SkipTime throttles renewals. With 0, every call renews. With 5000, calls within 5
		' seconds of the last update are ignored.
		If WrapTick(CLng(Environment.TickCount) - itemEx.LastUpdateTime) >= _
		  Me.SkipTime Then
			itemEx.Update()

			'優先度を下げる
			ListExpire.Remove(itemEx)
			ListExpire.Add(itemEx)
		End If
	End Sub

	''' <summary>情報の追加</summary>
	''' <param name="key">キー</param>
	''' <param name="value">値</param>
	''' <returns>情報を追加できたかどうかを表す値</returns>
	''' <remarks></remarks>
	Public Shadows Function Add(ByVal key As Object, _
	  ByVal value As Object) As Boolean
		SyncLock ListExpire
			Dim itemInfoImp As ItemInfoInner

			Try
				itemInfoImp = New ItemInfoInner(key, value, Me.SurvivalTime)

				' The table is filled first. A duplicate or Nothing key throws here, before
				' ListExpire is touched, so both collections stay in step and False is
				' returned.
				MyBase.Add(key, itemInfoImp)
				ListExpire.Add(itemInfoImp)
			Catch ex As Exception
				'例外が発生している場合、キーが重複している
				Return False
			End Try
		End SyncLock
		Return True
	End Function

	''' <summary>情報の削除</summary>
	''' <param name="key">キー</param>
	''' <returns>情報を削除できたかどうかを表す値</returns>
	''' <remarks></remarks>
	Public Shadows Function Remove(ByVal key As Object) As Boolean
		SyncLock ListExpire
			Dim itemInfoImp As Object

			Try
				If Not Me.ContainsKey(key) Then
					Return False
				End If

				' The entry is removed from ListExpire before the table so the list never
				' holds an entry whose key is gone.
				itemInfoImp = MyBase.Item(key)
				ListExpire.Remove(itemInfoImp)
				MyBase.Remove(key)
			Catch ex As Exception
				Return False
			End Try
		End SyncLock
		Return True
	End Function

	''' <summary>値の取得</summary>
	''' <param name="key">キー</param>
	''' <param name="doUpdate">有効期限を更新するかどうかを表す値</param>
	''' <value>設定する値</value>
	''' <returns>取得した値</returns>
	''' <remarks></remarks>
	Default Public Shadows Property Item(ByVal key As Object, _
	  Optional ByVal doUpdate As Boolean = False) As Object
		Get
			SyncLock ListExpire
				Dim itemInfoImp As ItemInfoInner = _
				  DirectCast(MyBase.Item(key), ItemInfoInner)

				' A missing key and a stored Nothing value both return Nothing.
				If itemInfoImp Is Nothing Then
					Return Nothing
				End If

				If doUpdate Then
					Me.UpdateExpireCore(itemInfoImp)
				End If
				Return itemInfoImp.Value
			End SyncLock
		End Get
		Set(ByVal value As Object)
			'有効期限の追加・更新
			SyncLock ListExpire
				Dim itemInfoImp As ItemInfoInner = _
				  DirectCast(MyBase.Item(key), ItemInfoInner)

				'はじめての場合は追加
				If itemInfoImp Is Nothing Then
					Me.Add(key, value)
					Return
				End If

				'2度目以降の場合は値の更新
				itemInfoImp.Value = value
				If doUpdate Then
					Me.UpdateExpireCore(itemInfoImp)
				End If
			End SyncLock
		End Set
	End Property

	''' <summary>保存されている情報の取得</summary>
	''' <param name="key">キー</param>
	''' <param name="doUpdate">有効期限を更新するかどうかを表す値</param>
	''' <returns>取得した情報</returns>
	''' <remarks></remarks>
	Public Function GetItemInfo(ByVal key As Object, _
	  Optional ByVal doUpdate As Boolean = False) As ItemInfo
		SyncLock ListExpire
			Dim itemInfoImp As ItemInfoInner = _
			  DirectCast(MyBase.Item(key), ItemInfoInner)

			If itemInfoImp Is Nothing Then
				Return Nothing
			End If

			If doUpdate Then
				Me.UpdateExpireCore(itemInfoImp)
			End If
			' Returns the live wrapper rather than a copy, so it reflects later updates and
			' can be passed to UpdateExpire(ItemInfo).
			Return itemInfoImp
		End SyncLock
	End Function

	''' <summary>
	''' Folds the sum or difference of two tick counts back into Integer the way
	''' Environment.TickCount wraps after about 24.9 days.
	''' </summary>
	Protected Shared Function WrapTick(ByVal ticks As Long) As Integer
		If ticks > Integer.MaxValue Then Return CInt(ticks - &H100000000L)
		If ticks < Integer.MinValue Then Return CInt(ticks + &H100000000L)
		Return CInt(ticks)
	End Function

	''' <summary>ItemInfo の内部使用を実装するためのクラス</summary>
	''' <remarks></remarks>
	Protected Class ItemInfoInner
		Inherits HashTableExpire.ItemInfo

		''' <summary>値</summary>
		''' <remarks></remarks>
		Public Shadows Property Value() As Object
			Get
				Return Me.pValue
			End Get
			Set(ByVal value As Object)
				Me.pValue = value
			End Set
		End Property

		''' <summary>更新日時を更新して、有効期限を再計算します</summary>
		''' <remarks></remarks>
		Public Sub Update()
			Me.pLastUpdateTime = Environment.TickCount
			' Example: an update at tick 10000 with a survival time of 3600000 gives an expiry
			' of 3610000. Past Integer.MaxValue it goes on from Integer.MinValue, as TickCount
			' does.
			Me.pExpiryTime = WrapTick(CLng(Me.pLastUpdateTime) + Me.pSurvivalTime)
		End Sub

		''' <summary>既定のコンストラクタ</summary>
		''' <param name="key">キー</param>
		''' <param name="value">値</param>
		''' <param name="survivalTime">有効期間</param>
		''' <remarks></remarks>
		Sub New(ByVal key As Object, ByVal value As Object, _
		  ByVal survivalTime As Integer)
			Me.pKey = key
			Me.Value = value
			Me.pSurvivalTime = survivalTime
			' Update runs last because it needs pSurvivalTime already set.
			Me.Update()
		End Sub
	End Class

	''' <summary>保存されている情報</summary>
	''' <remarks></remarks>
	Public Class ItemInfo
		'キー
		Protected pKey As Object

		'値
		Protected pValue As Object

		'有効期間
		Protected pSurvivalTime As Integer

		'最終更新
		Protected pLastUpdateTime As Integer

		'有効期限
		Protected pExpiryTime As Integer

		''' <summary>キー</summary>
		''' <remarks></remarks>
		Public ReadOnly Property Key() As Object
			Get
				Return Me.pKey
			End Get
		End Property

		''' <summary>値</summary>
		''' <remarks></remarks>
		Public ReadOnly Property Value() As Object
			Get
				Return Me.pValue
			End Get
		End Property

		''' <summary>有効期間</summary>
		''' <remarks></remarks>
		Public ReadOnly Property SurvivalTime() As Integer
			Get
				Return Me.pSurvivalTime
			End Get
		End Property

		''' <summary>最終更新</summary>
		''' <remarks></remarks>
		Public ReadOnly Property LastUpdateTime() As Integer
			Get
				Return Me.pLastUpdateTime
			End Get
		End Property

		''' <summary>有効期限</summary>
		''' <remarks></remarks>
		Public ReadOnly Property ExpiryTime() As Integer
			Get
				Return Me.pExpiryTime
			End Get
		End Property

		''' <summary>
		''' Protected so that only derived classes such as ItemInfoInner can create instances.
		''' </summary>
		Protected Sub New()
		End Sub
	End Class
End Class
