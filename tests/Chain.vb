' The tests share the pipe names the programs use, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs VbAbs.exe as the chain starts it, and plays the stages on either side of it through
''' VbCustomPipeLib.
''' </summary>
Public Module Chain

    Sub New()
        VbCustomReportOpen("Tests")
    End Sub

    ''' <summary>Starts VbAbs.exe in a new folder of its own, where it writes its report.</summary>
    Public Function StartVbAbs(ByVal Args As String) As Process
        Dim Start As New ProcessStartInfo("mono", """" & GetType(UsbExchangeBin).Assembly.Location & """ " & Args)
        Start.UseShellExecute = False
        Start.WorkingDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Start.WorkingDirectory)
        Dim Stage As Process = Process.Start(Start)
        ' A stage that hangs is ended, which also frees the test waiting on its pipes.
        Task.Delay(20000).ContinueWith(Sub(Waited) If Not Stage.HasExited Then Stage.Kill())
        Return Stage
    End Function

    ''' <summary>Waits for VbAbs to end and returns its exit code and report.</summary>
    Public Function Finish(ByVal Stage As Process, ByRef Report As String) As Integer
        Stage.WaitForExit()
        Report = File.ReadAllText(Path.Combine(Stage.StartInfo.WorkingDirectory, "SrRpt-VbAbs.rpt"))
        Return Stage.ExitCode
    End Function

    ''' <summary>Writes the records to VbAbs's input pipe, then closes it as its upstream stage does.</summary>
    Public Sub Feed(ByVal hOutputPipe As Integer, ByVal ParamArray Records() As BinLayout)
        For Each Pt As BinLayout In Records
            Assert.Equal(1, VbCustomWriteOutputPipe(hOutputPipe, Pt))
        Next
        VbCustomCloseOutputPipe(hOutputPipe)
    End Sub

    Public Function Record(ByVal Sample As Long, ByVal ParamArray Analog() As Integer) As BinLayout
        Dim Pt As BinLayout
        Pt.Id = BIN_ID
        Pt.Rev = BIN_REV
        Pt.Sample = Sample
        Pt.Analog0 = Analog(0)
        Pt.Analog1 = Analog(1)
        Pt.Analog2 = Analog(2)
        Pt.Analog3 = Analog(3)
        Pt.Analog4 = Analog(4)
        Pt.Analog5 = Analog(5)
        Pt.Analog6 = Analog(6)
        Pt.Analog7 = Analog(7)
        Return Pt
    End Function

End Module
