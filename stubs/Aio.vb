'==================================================================
'   Stand-in for the analog output board and its driver.
'   This is not the real driver: it stands for one board named AIO000, written from the
'   form's calls so that the program runs where the board is missing. It keeps what it is
'   given, refuses what a board cannot take with its own error codes, writes what goes out
'   to standard output and sends the output events to the form's window.
'==================================================================
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Keeps the settings in module fields for the single ID 1 that AioInit hands out, and each call
''' checks that ID before it stores or reads them. AioSetAoSamplingDataEx copies samples times the
''' current channel count, so the channel count must be set before the data. AioStartAo runs a
''' background thread that waits one pass per repetition, counts it, and passes the masked events to
''' the window's WndProc on the window's own thread. A pass lasts samples times the clock in
''' microseconds, so 100 samples at 10 usec take 1 ms. A repeat count of 0 never matches the
''' counter, so output runs until stopped. StopOutput signals that thread and joins it before any
''' reset, exit or restart.
''' </summary>
Module Aio
    ' エラーコード
    Private Const ERR_DEVICE_NAME As Integer = 10001        ' デバイス名が違う
    Private Const ERR_ID As Integer = 10002                 ' 初期化されていないID
    Private Const ERR_CLOCK As Integer = 10003              ' クロック周期が範囲外
    Private Const ERR_NO_DATA As Integer = 10004            ' 出力データがない
    Private Const ERR_CHANNEL As Integer = 10005            ' チャネル番号が範囲外

    ' イベント(AioSetAoEventのマスク)とウィンドウメッセージ
    Private Const EVENT_END As Integer = &H20               ' 出力終了
    Private Const EVENT_REPEAT As Integer = &H80            ' 1回分の出力終了
    Private Const MSG_END As Integer = 4130
    Private Const MSG_REPEAT As Integer = 4131

    Private Const DEVICE_NAME As String = "AIO000"          ' このボードの名前

    Dim m_Id As Short                                       ' 開いているボードのID(0=開いていない)
    Dim m_Channels As Short                                 ' 出力チャネル数
    Dim m_hWnd As Integer                                   ' イベントを受け取るウィンドウ
    Dim m_Event As Integer                                  ' 送るイベント
    Dim m_Range As Short                                    ' 出力レンジ
    Dim m_RepeatTimes As Integer                            ' 繰り返し回数(0=停止まで)
    Dim m_Clock As Single                                   ' クロック周期[usec]
    Dim m_SamplingTimes As Integer                          ' 出力データ数
    Dim m_Data() As Single                                  ' 出力データ
    Dim m_RepeatCount As Integer                            ' 出力済み繰り返し回数
    Dim m_Stop As ManualResetEvent                          ' 出力停止の合図
    Dim m_Output As Thread                                  ' 出力中のスレッド

    Private ReadOnly WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)

    Private Function IsOpen(ByVal Id As Short) As Boolean
        Return m_Id <> 0 AndAlso Id = m_Id
    End Function

    Public Function AioInit(ByVal DeviceName As String, ByRef Id As Short) As Integer
        If DeviceName <> DEVICE_NAME Then Return ERR_DEVICE_NAME
        m_Id = 1
        Id = m_Id
        Return 0
    End Function

    Public Function AioExit(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        StopOutput()
        m_Id = 0
        Return 0
    End Function

    Public Function AioResetProcess(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        StopOutput()
        Return 0
    End Function

    Public Function AioResetDevice(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        StopOutput()
        m_Channels = 1
        m_hWnd = 0
        m_Event = 0
        m_Range = 0
        m_RepeatTimes = 1
        m_Clock = 10
        Return AioResetAoMemory(Id)
    End Function

    Public Function AioSetAoChannels(ByVal Id As Short, ByVal AoChannels As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        m_Channels = AoChannels
        Return 0
    End Function

    Public Function AioSetAoMemoryType(ByVal Id As Short, ByVal MemoryType As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        Return 0
    End Function

    Public Function AioSetAoEventSamplingTimes(ByVal Id As Short, ByVal SamplingTimes As Integer) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        Return 0
    End Function

    Public Function AioSetAoEvent(ByVal Id As Short, ByVal hWnd As Integer, ByVal AoEvent As Integer) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        m_hWnd = hWnd
        m_Event = AoEvent
        Return 0
    End Function

    Public Function AioSetAoRangeAll(ByVal Id As Short, ByVal AoRange As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        m_Range = AoRange
        Return 0
    End Function

    Public Function AioResetAoMemory(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        m_SamplingTimes = 0
        m_Data = Nothing
        Return 0
    End Function

    Public Function AioSetAoRepeatTimes(ByVal Id As Short, ByVal RepeatTimes As Integer) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        m_RepeatTimes = RepeatTimes
        Return 0
    End Function

    Public Function AioSetAoSamplingClock(ByVal Id As Short, ByVal AoSamplingClock As Single) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        If AoSamplingClock <= 0 Then Return ERR_CLOCK
        m_Clock = AoSamplingClock
        Return 0
    End Function

    Public Function AioSetAoSamplingDataEx(ByVal Id As Short, ByVal AoSamplingTimes As Integer, ByVal AoData() As Single) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        If AoSamplingTimes <= 0 Then Return ERR_NO_DATA
        ' 1サンプルにつき全チャネル分のデータを受け取る
        ReDim m_Data(0 To AoSamplingTimes * m_Channels - 1)
        Array.Copy(AoData, m_Data, m_Data.Length)
        m_SamplingTimes = AoSamplingTimes
        Return 0
    End Function

    Public Function AioEnableAo(ByVal Id As Short, ByVal AoChannel As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        If AoChannel < 0 OrElse AoChannel >= m_Channels Then Return ERR_CHANNEL
        Return 0
    End Function

    '==================================================================
    '   出力開始: 1回分(データ数×クロック周期)ごとに繰り返し回数を数え、
    '   イベントをウィンドウに送る
    '==================================================================
    Public Function AioStartAo(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        If m_Data Is Nothing Then Return ERR_NO_DATA
        StopOutput()
        Console.WriteLine("AO range={0} clock={1} repeat={2} data={3}", m_Range, m_Clock, m_RepeatTimes, String.Join(" ", m_Data))

        Dim PassTime As TimeSpan = TimeSpan.FromTicks(CLng(m_SamplingTimes * m_Clock * 10))   ' 1usec = 10ticks
        Dim Passes As Integer = m_RepeatTimes
        Dim hWnd As Integer = m_hWnd
        Dim AoEvent As Integer = m_Event
        Dim StopSignal As New ManualResetEvent(False)
        m_RepeatCount = 0
        m_Stop = StopSignal
        m_Output = New Thread(
            Sub()
                Do Until StopSignal.WaitOne(PassTime)
                    m_RepeatCount += 1
                    If (AoEvent And EVENT_REPEAT) <> 0 Then SendEvent(hWnd, MSG_REPEAT)
                    If m_RepeatCount = Passes Then
                        If (AoEvent And EVENT_END) <> 0 Then SendEvent(hWnd, MSG_END)
                        Exit Do
                    End If
                Loop
            End Sub)
        m_Output.IsBackground = True
        m_Output.Start()
        Return 0
    End Function

    Public Function AioStopAo(ByVal Id As Short) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        StopOutput()
        Return 0
    End Function

    Public Function AioGetAoRepeatCount(ByVal Id As Short, ByRef AoRepeatCount As Integer) As Integer
        If Not IsOpen(Id) Then Return ERR_ID
        AoRepeatCount = m_RepeatCount
        Return 0
    End Function

    Public Function AioGetErrorString(ByVal ErrorCode As Integer, ByVal ErrorString As System.Text.StringBuilder) As Integer
        Select Case ErrorCode
            Case ERR_DEVICE_NAME
                ErrorString.Append("指定された名前のデバイスが見つかりません")
            Case ERR_ID
                ErrorString.Append("初期化されていないデバイスIDです")
            Case ERR_CLOCK
                ErrorString.Append("クロック周期が設定範囲外です")
            Case ERR_NO_DATA
                ErrorString.Append("出力データがありません")
            Case ERR_CHANNEL
                ErrorString.Append("チャネル番号が設定範囲外です")
            Case Else
                ErrorString.Append("不明なエラーコードです")
        End Select
        Return 0
    End Function

    ' 出力中のスレッドを止めて終わるまで待つ
    Private Sub StopOutput()
        If m_Output Is Nothing Then Exit Sub
        m_Stop.Set()
        m_Output.Join()
        m_Output = Nothing
    End Sub

    ' user32がないので、ウィンドウのスレッドでWndProcにメッセージを渡す
    Private Sub SendEvent(ByVal hWnd As Integer, ByVal Msg As Integer)
        Dim Window As Control = Control.FromHandle(New IntPtr(hWnd))
        If Window Is Nothing Then Exit Sub
        Dim m As Message = Message.Create(New IntPtr(hWnd), Msg, IntPtr.Zero, IntPtr.Zero)
        Window.BeginInvoke(Sub() WndProc.Invoke(Window, New Object() {m}))
    End Sub
End Module
