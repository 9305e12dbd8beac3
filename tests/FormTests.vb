Imports System.IO
Imports System.Reflection

' Drives the shown form, with the board's stand-in behind it, through its own controls.
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test and disposes it afterwards, so every
    ''' test gets its own form and its own captured console.
    ''' </summary>
    Private ReadOnly Form As New eTest_GeneratingFromDataFile.eTest_GeneratingFromDataFile()
    ''' <summary>
    ''' Captures the console so that tests can read the line the stub's AioStartAo writes, "AO
    ''' range=… clock=… repeat=… data=…".
    ''' </summary>
    Private ReadOnly Out As New StringWriter()
    Private ReadOnly StdOut As TextWriter = Console.Out

    Public Sub New()
        Console.SetOut(Out)
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form's own Stop button ends any output a test left running, such as the endless run
        ' in RepeatRunsUntilStop, before the window is disposed.
        Form.ButtonStop.PerformClick()
        Form.Dispose()
        Console.SetOut(StdOut)
    End Sub

    Private Sub Load(ByVal ParamArray Lines() As String)
        ' Each argument becomes one line of a new temporary file, which is loaded and then
        ' deleted.
        Dim FileName As String = Path.GetTempFileName()
        File.WriteAllLines(FileName, Lines)
        LoadFile(FileName)
        File.Delete(FileName)
    End Sub

    Private Sub LoadFile(ByVal FileName As String)
        ' LoadDataFromCSV is not public, so it is reached by reflection; the failing-load test
        ' expects the form to handle bad files and show a message itself.
        GetType(eTest_GeneratingFromDataFile.eTest_GeneratingFromDataFile).GetMethod("LoadDataFromCSV", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, New Object() {FileName})
    End Sub

    ' Lets the form handle the board's messages until Done holds, for at most ten seconds.
    Private Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Limit As DateTime = DateTime.Now.AddSeconds(10)
        While Not Done() AndAlso DateTime.Now < Limit
            ' The stub posts its events with BeginInvoke onto the window's thread, so the messages
            ' must be pumped here or WndProc never runs; when the time runs out the loop just ends
            ' and the next assert reports the failure.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub InitOpensTheBoard()
        Form.ButtonInit.PerformClick()
        Assert.Equal("初期化処理が完了しました", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub InitWithAnUnknownNameShowsTheError()
        ' The stub's AioInit accepts only "AIO000" and returns ERR_DEVICE_NAME for any other name;
        ' the test checks only the shape of the message, not the code.
        Form.TextDevice.Text = "AIO999"
        Form.ButtonInit.PerformClick()
        Assert.StartsWith("関数AioInitでエラーが発生しました。" + vbCrLf + "エラーコード：", Form.TextInf.Text)
        Assert.Matches("エラー内容：.+", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub RangeSendsTheCodeOfItsPosition()
        Form.ButtonInit.PerformClick()
        ' Setting the index applies the range at once, but the value sent is not the index: index
        ' 15 must appear as "range=50" in the stub's output, and the trailing space keeps a value
        ' such as 500 from matching.
        Form.ComboRange.SelectedIndex = 15
        Assert.Equal("出力レンジ設定が完了しました", Form.TextInf.Text)
        ' One value is loaded only so that Start has data, since AioStartAo refuses to run while
        ' nothing has been stored.
        Load("1")
        Form.ButtonStart.PerformClick()
        Assert.Contains("range=50 ", Out.ToString())
    End Sub

    <Fact>
    Public Sub RangeBeforeInitShowsTheError()
        Form.ComboRange.SelectedIndex = 0
        Assert.StartsWith("関数AioSetAoRangeAllでエラーが発生しました。", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub LoadReadsTheNumbers()
        Load("1", "2.5", "-3")
        Assert.Equal("データの読み込みが完了しました", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub LoadThatFailsShowsTheMessageAndKeepsTheLastData()
        Form.ButtonInit.PerformClick()
        Load("1", "2")
        ' "x" is not a number and the next file does not exist, so both loads fail; starting
        ' afterwards must still print the two values loaded first.
        Load("1", "x")
        Assert.Matches("^データの読み込みを完了できません" + vbCrLf + ".+", Form.TextInf.Text)
        LoadFile(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".csv"))
        Assert.Matches("^データの読み込みを完了できません" + vbCrLf + ".+", Form.TextInf.Text)
        Form.ButtonStart.PerformClick()
        ' The data list ends the stub's line, so the newline after "1 2" rules out any further
        ' values.
        Assert.Contains("data=1 2" + Environment.NewLine, Out.ToString())
    End Sub

    <Fact>
    Public Sub StartWithoutDataSaysSo()
        Form.ButtonInit.PerformClick()
        Form.ButtonStart.PerformClick()
        ' This is the form's own message, not the "関数…でエラー" form it uses for an error code from
        ' the board.
        Assert.Equal("出力データが読み込まれていません", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub StartSendsTheDataOnce()
        Form.ButtonInit.PerformClick()
        Load("1", "2.5", "-3")
        Form.ButtonStart.PerformClick()
        Assert.Contains("repeat=1 data=1 2.5 -3", Out.ToString())
        ' The completion text appears only after the stub's thread posts its end message, after
        ' one pass of data count × clock period.
        WaitFor(Function() Form.TextInf.Text = "データ出力が完了しました")
        Assert.Equal("データ出力が完了しました", Form.TextInf.Text)
        Assert.Equal("1", Form.LabelRepeat.Text)
    End Sub

    <Fact>
    Public Sub StartWithABadClockShowsTheError()
        Form.ButtonInit.PerformClick()
        Load("1")
        ' An empty clock is refused by the form; "0" gets past the form but is refused by the
        ' stub's AioSetAoSamplingClock, which takes only values above zero.
        Form.TextClock.Text = ""
        Form.ButtonStart.PerformClick()
        Assert.Equal("クロック周期が数値ではありません", Form.TextInf.Text)
        Form.TextClock.Text = "0"
        Form.ButtonStart.PerformClick()
        Assert.Contains("関数AioSetAoSamplingClockでエラーが発生しました。", Form.TextInf.Text)
    End Sub

    <Fact>
    Public Sub RepeatRunsUntilStop()
        Form.ButtonInit.PerformClick()
        Load("1", "2")
        Form.CheckRepeat.Checked = True
        Form.ButtonStart.PerformClick()
        ' A count above 1 shows that at least two passes were reported while the run was still
        ' going.
        WaitFor(Function() CInt(Form.LabelRepeat.Text) > 1)
        Assert.True(CInt(Form.LabelRepeat.Text) > 1)
        Form.ButtonStop.PerformClick()
        Assert.Equal("データ出力を停止しました", Form.TextInf.Text)
    End Sub
End Class
