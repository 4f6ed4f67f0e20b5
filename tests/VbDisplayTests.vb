''' <summary>
''' Drives a real VbDisplayForm, with the test writing one record into its input pipe and reading
''' the form's report.
''' </summary>
Public Class VbDisplayTests

    <Fact>
    Public Sub ShowsTheRecordAndStopClosesThePipe()
        ' Record comes first: it opens the tests' own report, so the form's report, opened next, takes
        ' the lines that Stop writes.
        Dim Sent As BinLayout = Record(7, 1234, 0, 5, 99999, 1, 2, 3, 2147483647)
        ' The upstream open runs on its own task while the form's constructor opens the reading
        ' end. Result is taken only after both have run.
        Dim Upstream As Task(Of Integer) = Task.Run(Function() VbCustomOpenOutputPipe("\\.\pipe\SrPipeVbDisplay"))
        Dim Display As New VbDisplay.VbDisplayForm()
        Dim hOutputPipe As Integer = Upstream.Result
        Dim Deadline As Date = Now.AddSeconds(20)

        VbCustomWriteOutputPipe(hOutputPipe, Sent)
        Display.Show()
        ' DoEvents lets timer ticks run, with a 20-second deadline.
        While Display.Controls("SampleLab").Text <> "Sample #7" And Now < Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.Equal("Sample #7", Display.Controls("SampleLab").Text)
        Assert.Equal("000001234", Display.Controls("Data0Lab").Text)
        Assert.Equal("000099999", Display.Controls("Data3Lab").Text)
        ' 2147483647 has ten digits, so it is shown unpadded.
        Assert.Equal("2147483647", Display.Controls("Data7Lab").Text)

        CType(Display.Controls("StopBtn"), Button).PerformClick()
        ' ReadWrite sharing lets the report be read while it is still open.
        Using Report As New StreamReader(New FileStream("SrRpt-VbDisplay.rpt", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Assert.EndsWith("Closed input pipe" & vbCrLf & "VbDisplay ending" & vbCrLf, Report.ReadToEnd())
        End Using
        VbCustomCloseOutputPipe(hOutputPipe)
    End Sub

End Class
