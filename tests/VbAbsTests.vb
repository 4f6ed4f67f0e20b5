''' <summary>
''' Each test starts VbAbs.exe through Chain and plays both of its neighbours: it writes records
''' into SrPipeVbAbs as the upstream stage, and reads SrPipeNext as the next program. Feed closes
''' the upstream pipe after the last record. Each test then checks the exit code and the report that
''' VbAbs left in its own folder.
''' </summary>
Public Class VbAbsTests

    <Fact>
    Public Sub PassesEachRecordOnWithAbsoluteAnalogValues()
        Dim Stage As Process = StartVbAbs("Next")
        ' -2147483647 is the lowest value whose absolute value still fits in an Integer, so
        ' Expected can hold 2147483647.
        Dim Sent As BinLayout = Record(41, -1, -2, -3, -4, -5, -6, -7, -2147483647)
        ' These two fields get nonzero values so the test shows they come through unchanged, since
        ' Expected sets the same values.
        Sent.PpsToggleCount = 9
        Sent.TimeStamp = 1234567890123
        Dim Expected As BinLayout = Record(41, 1, 2, 3, 4, 5, 6, 7, 2147483647)
        Expected.PpsToggleCount = 9
        Expected.TimeStamp = 1234567890123
        Dim Received As BinLayout
        Dim Report As String = Nothing

        Dim hOutputPipe As Integer = VbCustomOpenOutputPipe("\\.\pipe\SrPipeVbAbs")
        Dim hInputPipe As Integer = VbCustomOpenInputPipe("\\.\pipe\SrPipeNext")
        Feed(hOutputPipe, Sent, Record(42, 8, 0, 9, 10, 11, 12, 13, 2147483647))
        Assert.Equal(1, VbCustomReadInputPipe(hInputPipe, Received))
        Assert.Equal(Expected, Received)
        Assert.Equal(1, VbCustomReadInputPipe(hInputPipe, Received))
        Assert.Equal(Record(42, 8, 0, 9, 10, 11, 12, 13, 2147483647), Received)
        ' Both records have come through and upstream is closed, so a third read returns 0.
        Assert.Equal(0, VbCustomReadInputPipe(hInputPipe, Received))
        VbCustomCloseInputPipe(hInputPipe)

        Assert.Equal(0, Finish(Stage, Report))
        Assert.EndsWith("VbAbs ending" & vbCrLf, Report)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("VbDisplay Extra")>
    Public Sub RefusesAnythingButOneNextProgram(ByVal Args As String)
        Dim Report As String = Nothing
        ' An empty command line and one with two words both end with exit code 1.
        Assert.Equal(1, Finish(StartVbAbs(Args), Report))
        Assert.Contains("Bad command line", Report)
    End Sub

    <Fact>
    Public Sub DropsTheRecordsWhenTheNextProgramIsNull()
        Dim Stage As Process = StartVbAbs("NULL")
        Dim Report As String = Nothing
        ' With NULL, no test reads a downstream pipe, yet both records are still accepted and
        ' VbAbs exits with 0.
        Feed(VbCustomOpenOutputPipe("\\.\pipe\SrPipeVbAbs"), Record(1, -1, -2, -3, -4, -5, -6, -7, -8), Record(2, 1, 2, 3, 4, 5, 6, 7, 8))
        Assert.Equal(0, Finish(Stage, Report))
        Assert.Contains("Null output pipe requested, so no open needed", Report)
    End Sub

    <Fact>
    Public Sub StopsAtARecordWithAnotherId()
        Dim Stage As Process = StartVbAbs("Next")
        Dim Stray As BinLayout = Record(2, 0, 0, 0, 0, 0, 0, 0, 0)
        Stray.Id = 0
        Dim Received As BinLayout
        Dim Report As String = Nothing

        Dim hOutputPipe As Integer = VbCustomOpenOutputPipe("\\.\pipe\SrPipeVbAbs")
        Dim hInputPipe As Integer = VbCustomOpenInputPipe("\\.\pipe\SrPipeNext")
        ' Only record 1 reaches downstream. The stray record with Id 0 ends the stream, so record
        ' 3 after it is never passed on, and the exit code is still 0.
        Feed(hOutputPipe, Record(1, -5, 0, 0, 0, 0, 0, 0, 0), Stray, Record(3, -6, 0, 0, 0, 0, 0, 0, 0))
        Assert.Equal(1, VbCustomReadInputPipe(hInputPipe, Received))
        Assert.Equal(1L, Received.Sample)
        Assert.Equal(0, VbCustomReadInputPipe(hInputPipe, Received))
        VbCustomCloseInputPipe(hInputPipe)

        Assert.Equal(0, Finish(Stage, Report))
        Assert.Contains("Invalid BIN structure read", Report)
    End Sub

    <Fact>
    Public Sub RecordIsTheSizeEveryPipeCallMoves()
        ' Every pipe read and write moves NSIZE_BINDATA bytes, so the marshalled record must be
        ' exactly that size.
        Assert.Equal(NSIZE_BINDATA, Marshal.SizeOf(GetType(BinLayout)))
    End Sub

End Class
