' Drives an analog-output device from a form. The user initializes the device with the name in
' TextDevice, picks an output range, loads a CSV file into m_AoData, then starts output with a
' clock period and repeat mode; WndProc reports the device's notifications. m_Id is shared by
' every device call and is not assigned anywhere else in the form, so it keeps its default of zero
' until ButtonInit_Click has passed it to AioInit. m_AoData and m_SamplingTimes are filled
' together by LoadDataFromCSV and read together by ButtonStart_Click.
Imports System.IO

Public Class eTest_GeneratingFromDataFile
    '変数の定義
    Dim m_Id As Short                                       ' デバイスID
    ''' <summary>
    ''' Set to 1 when the form loads and never changed afterwards; it is used both for
    ''' AioSetAoChannels and for the loop that enables channels in ButtonStart_Click.
    ''' </summary>
    Dim m_Channels As Short                                 ' 出力チャネル数
    ''' <summary>
    ''' Number of lines counted in the loaded CSV file, with one sample per line; it is passed with
    ''' m_AoData, so the two must always change together.
    ''' </summary>
    Dim m_SamplingTimes As Integer                          ' 出力データ数
    ''' <summary>
    ''' Holds Nothing until a CSV load succeeds; ButtonStart_Click refuses to start while it is
    ''' Nothing.
    ''' </summary>
    Dim m_AoData() As Single                                ' 出力データ
    ''' <summary>
    ''' Recomputed from CheckRepeat on every start, so the checkbox state at the moment Start is
    ''' pressed is the one that applies.
    ''' </summary>
    Dim m_Repeat As Short                                   ' 出力繰り返し回数


    '==================================================================
    '   フォームロード処理
    '==================================================================
    Private Sub eTest_GeneratingFromDataFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '// フォーム初期化処理 //
        With ComboRange
            ' Item order matters: ComboRange_SelectedIndexChanged turns the selected position into
            ' a range code, so inserting or reordering items here needs the same change to its
            ' Select Case; for example, position 15, "0 - +10V", maps to 50.
            .Items.Add("-10 - +10V")            '入力レンジ=0
            .Items.Add("-5 - +5V")              '入力レンジ=1
            .Items.Add("-2.5 - +2.5V")          '入力レンジ=2
            .Items.Add("-1.25 - +1.25V")        '入力レンジ=3
            .Items.Add("-1 - +1V")              '入力レンジ=4
            .Items.Add("-0.625 - +0.625V")      '入力レンジ=5
            .Items.Add("-0.5 - +0.5V")          '入力レンジ=6
            .Items.Add("-0.3125 - +0.3125V")    '入力レンジ=7
            .Items.Add("-0.25 - +0.25V")        '入力レンジ=8
            .Items.Add("-0.125 - +0.125V")      '入力レンジ=9
            .Items.Add("-0.1 - +0.1V")          '入力レンジ=10
            .Items.Add("-0.05 - +0.05V")        '入力レンジ=11
            .Items.Add("-0.025 - +0.025V")      '入力レンジ=12
            .Items.Add("-0.0125 - +0.0125V")    '入力レンジ=13
            .Items.Add("-0.01 - +0.01V")        '入力レンジ=14
            .Items.Add("0 - +10V")              '入力レンジ=50
            .Items.Add("0 - +5V")               '入力レンジ=51
            .Items.Add("0 - +4.095V")           '入力レンジ=52
            .Items.Add("0 - +2.5V")             '入力レンジ=53
            .Items.Add("0 - +1.25V")            '入力レンジ=54
            .Items.Add("0 - +1V")               '入力レンジ=55
            .Items.Add("0 - +0.5V")             '入力レンジ=56
            .Items.Add("0 - +0.25V")            '入力レンジ=57
            .Items.Add("0 - +0.1V")             '入力レンジ=58
            .Items.Add("0 - +0.05V")            '入力レンジ=59
            .Items.Add("0 - +0.025V")           '入力レンジ=60
            .Items.Add("0 - +0.0125V")          '入力レンジ=61
            .Items.Add("0 - +0.01V")            '入力レンジ=62
            .Items.Add("0 - +20mA")             '入力レンジ=100
            .Items.Add("4 - +20mA")             '入力レンジ=101
            .Items.Add("1 - +5V")               '入力レンジ=150
        End With
        m_Channels = 1
        m_Repeat = 0
    End Sub

    '==================================================================
    '   出力レンジの選択
    '==================================================================
    Private Sub ComboRange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboRange.SelectedIndexChanged
        Dim RetCode As Integer                  ' リターンコード
        Dim DaRange As Short                    ' 出力レンジ

        ' Positions 0–14 map to the same number, 15–27 to 50–62, 28–29 to 100–101 and 30 to 150.
        ' If SelectedIndex is -1, no case matches and DaRange keeps its default of 0, so the first
        ' range's code is sent.
        Select Case ComboRange.SelectedIndex
            Case 0
                DaRange = 0
            Case 1
                DaRange = 1
            Case 2
                DaRange = 2
            Case 3
                DaRange = 3
            Case 4
                DaRange = 4
            Case 5
                DaRange = 5
            Case 6
                DaRange = 6
            Case 7
                DaRange = 7
            Case 8
                DaRange = 8
            Case 9
                DaRange = 9
            Case 10
                DaRange = 10
            Case 11
                DaRange = 11
            Case 12
                DaRange = 12
            Case 13
                DaRange = 13
            Case 14
                DaRange = 14
            Case 15
                DaRange = 50
            Case 16
                DaRange = 51
            Case 17
                DaRange = 52
            Case 18
                DaRange = 53
            Case 19
                DaRange = 54
            Case 20
                DaRange = 55
            Case 21
                DaRange = 56
            Case 22
                DaRange = 57
            Case 23
                DaRange = 58
            Case 24
                DaRange = 59
            Case 25
                DaRange = 60
            Case 26
                DaRange = 61
            Case 27
                DaRange = 62
            Case 28
                DaRange = 100
            Case 29
                DaRange = 101
            Case 30
                DaRange = 150
        End Select
        ' Uses m_Id as it stands, so choosing a range before initialization sends the default ID
        ' of zero.
        RetCode = AioSetAoRangeAll(m_Id, DaRange)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoRangeAll", RetCode)
            Exit Sub
        End If
        TextInf.Text = "出力レンジ設定が完了しました"
    End Sub

    '==================================================================
    '   初期化処理
    '==================================================================
    Private Sub ButtonInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInit.Click
        Dim RetCode As Integer                  ' リターンコード

        ' デバイスを初期化する
        RetCode = AioInit(TextDevice.Text, m_Id)
        ' Each setup step stops the sequence at the first nonzero return code and leaves the later
        ' settings unapplied; the user has to press Init again to redo the whole chain.
        If RetCode <> 0 Then
            ErrorHandler("AioInit", RetCode)
            Exit Sub
        End If

        ' 出力処理を初期化する
        RetCode = AioResetProcess(m_Id)
        If RetCode <> 0 Then
            ErrorHandler("AioResetProcess", RetCode)
            Exit Sub
        End If

        ' 出力動作を初期化する
        RetCode = AioResetDevice(m_Id)
        If RetCode <> 0 Then
            ErrorHandler("AioResetDevice", RetCode)
            Exit Sub
        End If

        ' 出力チャネル数を設定する
        RetCode = AioSetAoChannels(m_Id, m_Channels)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoChannels", RetCode)
            Exit Sub
        End If

        ' 出力メモリ方式を設定する
        RetCode = AioSetAoMemoryType(m_Id, 1)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoMemoryType", RetCode)
            Exit Sub
        End If

        ' データ出力回数を設定する
        RetCode = AioSetAoEventSamplingTimes(m_Id, 1)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoEventSamplingTimes", RetCode)
            Exit Sub
        End If

        ' 出力イベントを設定する
        RetCode = AioSetAoEvent(m_Id, Me.Handle.ToInt32, 393376)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoEvent", RetCode)
            Exit Sub
        End If

        TextInf.Text = "初期化処理が完了しました"
    End Sub

    '==================================================================
    '   データファイルの読み込み
    '==================================================================
    Private Sub ButtonInputData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInputData.Click
        ' ボタンを無効にする
        ButtonInit.Enabled = False
        ' The buttons stay disabled while the modal dialog and the load run. They are re-enabled
        ' afterwards whether the user cancelled or the load failed, because LoadDataFromCSV
        ' catches its own exceptions.
        ButtonInputData.Enabled = False
        ButtonStart.Enabled = False
        ButtonStop.Enabled = False

        Dim odlg As New OpenFileDialog()            ' ファイルダイアログボックス

        ' ファイルダイアログボックスを設定する
        odlg.Filter = "CSVファイル(*.csv)| *.csv"       ' CSVファイルのみ表示する
        ' Cancelling the dialog leaves the previously loaded data and sample count untouched.
        If odlg.ShowDialog = DialogResult.OK Then
            LoadDataFromCSV(odlg.FileName)               ' CSVファイルをロード
        End If

        ' ボタンを有効にする
        ButtonInit.Enabled = True
        ButtonInputData.Enabled = True
        ButtonStart.Enabled = True
        ButtonStop.Enabled = True
    End Sub

    '==================================================================
    '   出力開始処理
    '==================================================================
    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Dim RetCode As Integer                  ' リターンコード
        Dim i As Integer                        ' カウンタ

        ' 出力データが読み込まれていない場合
        If m_AoData Is Nothing Then
            ' m_AoData stays Nothing until a CSV load completes.
            TextInf.Text = "出力データが読み込まれていません"
            Exit Sub
        End If

        ' メモリをクリアにする
        RetCode = AioResetAoMemory(m_Id)
        If RetCode <> 0 Then
            ErrorHandler("AioResetAoMemory", RetCode)
            Exit Sub
        End If

        ' 波形出力の繰り返しを設定する
        If CheckRepeat.Checked = True Then
            m_Repeat = 0                    '繰り返しする設定
        Else
            m_Repeat = 1                    '一度のみ出力を設定
        End If
        RetCode = AioSetAoRepeatTimes(m_Id, m_Repeat)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoRepeatTimes", RetCode)
            Exit Sub
        End If

        ' クロック周期を設定する(入力値[usec])
        If Not IsNumeric(TextClock.Text) Then
            TextInf.Text = "クロック周期が数値ではありません"
            Exit Sub
        End If
        ' CSng parses using the current culture; for example, "1000" becomes 1000.0 and is sent as
        ' the period.
        RetCode = AioSetAoSamplingClock(m_Id, CSng(TextClock.Text))
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoSamplingClock", RetCode)
            Exit Sub
        End If

        ' 出力データをロードする
        RetCode = AioSetAoSamplingDataEx(m_Id, m_SamplingTimes, m_AoData)
        If RetCode <> 0 Then
            ErrorHandler("AioSetAoSamplingDataEx", RetCode)
            Exit Sub
        End If

        ' チャネルを有効にする
        For i = 0 To m_Channels - 1
            RetCode = AioEnableAo(m_Id, CShort(i))
            If RetCode <> 0 Then
                ErrorHandler("AioEnableAo", RetCode)
                Exit Sub
            End If
        Next i

        ' データ出力を開始する
        RetCode = AioStartAo(m_Id)
        If RetCode <> 0 Then
            ErrorHandler("AioStartAo", RetCode)
            Exit Sub
        End If

        TextInf.Text = "波形データ出力中です"
    End Sub

    '==================================================================
    '   データ出力停止
    '==================================================================
    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        Dim RetCode As Integer                  ' リターンコード

        ' データ出力を停止する
        RetCode = AioStopAo(m_Id)
        If RetCode <> 0 Then
            ErrorHandler("AioStopAo", RetCode)
            Exit Sub
        End If

        TextInf.Text = "データ出力を停止しました"
    End Sub

    '==================================================================
    '   終了処理
    '==================================================================
    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        ' The return code is ignored, and End then terminates the application at once.
        AioExit(m_Id)
        End
    End Sub

    '==================================================================
    '   エラーが発生した時の処理
    '==================================================================
    Private Sub ErrorHandler(ByVal FuncName As String, ByVal RetCode As Integer)
        ' Buffer with room for 256 characters, which AioGetErrorString fills with the text for
        ' RetCode.
        Dim Message As New System.Text.StringBuilder("", 256)
        AioGetErrorString(RetCode, Message)
        ' Appends rather than replaces, so any status text already shown stays above the error
        ' lines.
        TextInf.Text &= "関数" + FuncName + "でエラーが発生しました。" + vbCrLf
        TextInf.Text &= "エラーコード：" + CStr(RetCode) + vbCrLf
        TextInf.Text &= "エラー内容：" + Message.ToString + vbCrLf
    End Sub

    '==================================================================
    '   CSVからデータを読み込む関数
    '==================================================================
    Private Sub LoadDataFromCSV(ByVal FileName As String)
        ' Read from file.
        Dim reader As StreamReader = Nothing
        ' The data of the last good load, put back when this one fails.
        Dim LastData() As Single = m_AoData
        Dim LastTimes As Integer = m_SamplingTimes
        Try
            Dim i As Integer
            reader = New StreamReader(FileName, System.Text.Encoding.Default)
            TextInf.Text = "データを読み込んでいます"
            ' ファイルの行数を取得する
            m_SamplingTimes = 0
            While Not reader.EndOfStream
                reader.ReadLine()
                m_SamplingTimes += 1
            End While

            ' 読み込みストリームを先頭に戻す
            reader.BaseStream.Seek(0, SeekOrigin.Begin)
            ' StreamReader reads ahead into its own buffer, so without discarding it the second
            ' pass would continue from leftover buffered text instead of the file's start.
            reader.DiscardBufferedData()

            ' An empty file gives a count of 0 and a zero-length array, the loop does not run, and
            ' the success message is shown, so Start then finds a non-Nothing array with no
            ' samples.
            ReDim m_AoData(0 To m_SamplingTimes - 1)                ' 読み込み用の配列を行数分取得する
            For i = 0 To m_SamplingTimes - 1
                ' Each line must hold exactly one number in the current culture's format; a blank
                ' line or "1,2" throws here, and the Catch puts back the last good data.
                m_AoData(i) = CSng(reader.ReadLine)
            Next i

        Catch ex As Exception
            ' The whole previous array reference and count are restored together, so a partly
            ' filled new array is dropped and the two fields stay consistent.
            m_AoData = LastData
            m_SamplingTimes = LastTimes
            ' エラーメッセージを表示する
            TextInf.Text = "データの読み込みを完了できません" + vbCrLf
            TextInf.Text &= ex.Message
            ' Finally still runs, so an opened reader is closed, and the success message is skipped.
            Exit Sub
        Finally
            If reader IsNot Nothing Then reader.Close()
        End Try
        TextInf.Text = "データの読み込みが完了しました"
    End Sub

    '==================================================================
    '   イベント処理
    '==================================================================
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim RetCode As Integer                  ' リターンコード
        Dim GetRepeatTimes As Integer           ' 出力済み繰り返し回数
        ' Message numbers are matched as given; unlisted messages go straight to the base handler.
        ' Every message except one whose repeat-count read fails reaches MyBase.WndProc at the
        ' end.
        Select Case m.Msg
            Case 4130
                TextInf.Text = "データ出力が完了しました"
            Case 4133
                TextInf.Text = "サンプリングクロックエラーが発生しました"
            Case 4134
                TextInf.Text = "DA変換エラーが発生しました"
            Case 4131
                '出力済み繰り返し回数を読み込む
                RetCode = AioGetAoRepeatCount(m_Id, GetRepeatTimes)
                If RetCode <> 0 Then
                    ErrorHandler("AioGetAoRepeatCount", RetCode)
                    Exit Sub
                End If
                LabelRepeat.Text = CStr(GetRepeatTimes)
        End Select
        MyBase.WndProc(m)
    End Sub
End Class
