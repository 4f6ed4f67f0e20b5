' Opens a named pipe when the form is built, then polls it from a timer and shows each record's
' sample number and eight analog values in labels. Each tick stops the timer first and restarts it
' only after a successful peek and, if data was waiting, a successful read, so any pipe error
' leaves polling stopped. The stop button stops the timer, closes the pipe handle, logs and exits.
' The report log is opened before the pipe and written to at start and end.
Imports System.IO.Pipes

Public Class VbDisplayForm

    Const ProgramName As String = "VbDisplay"

    ''' <summary>
    ''' Handle from VbCustomOpenInputPipe; it is checked against INVALID_HANDLE_VALUE and then
    ''' passed to every peek, read and close call.
    ''' </summary>
    Dim hPipeInput As Integer
    '=======================================================================
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        StartDisplay()
    End Sub
    '=======================================================================
    Private Sub StartDisplay()
        VbCustomPipeLib.VbCustomReportOpen(ProgramName)
        VbCustomPipeLib.VbCustomReportPrint("VbDisplay starting" & vbCrLf)

        Dim PipeNamePath As String
        PipeNamePath = "\\.\pipe\SrPipeVbDisplay"
        hPipeInput = VbCustomPipeLib.VbCustomOpenInputPipe(PipeNamePath)
        ' On open failure the timer is never started, so no tick ever peeks the invalid handle.
        If hPipeInput = INVALID_HANDLE_VALUE Then
            VbCustomPipeLib.VbCustomReportPrint("Pipe Open Error number " & Err.LastDllError & vbCrLf)
            MessageBox.Show("Pipe Open Error number " & Err.LastDllError)
            Return
        End If
        Timer1.Enabled = True
        Timer1.Start()
    End Sub
    '=======================================================================
    Private Sub StopBtn_Click(sender As Object, e As EventArgs) Handles StopBtn.Click
        ' Stopping the timer before closing keeps later ticks from using the closed handle.
        Timer1.Stop()
        VbCustomPipeLib.VbCustomCloseInputPipe(hPipeInput)
        VbCustomPipeLib.VbCustomReportPrint("VbDisplay ending" & vbCrLf)
        Application.Exit()

    End Sub
    '=======================================================================
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Dim Xch As UsbExchangeBin.BinLayout
        Dim Ready As Integer
        Dim Ok As Integer

        Ok = VbCustomPipeLib.VbCustomPeekInputPipe(hPipeInput, Ready)
        If Ok = 0 Then          ' something's wrong
            ' 233 is the Win32 code for a pipe whose other end is not connected.
            If Err.LastDllError = 233 Then
                MessageBox.Show("Pipe peek failed, other end closed, err= " & Err.LastDllError)
            Else
                MessageBox.Show("Pipe peek unknown error, err= " & Err.LastDllError)
            End If
            Return
        End If

        ' Reads only when the peek finds a whole record waiting; otherwise the read is skipped until
        ' the next tick.
        If Ready = 1 Then
            Ok = VbCustomPipeLib.VbCustomReadInputPipe(hPipeInput, Xch)
            If Ok = 0 Then
                If Err.LastDllError = 233 Then
                    MessageBox.Show("Pipe read failed, other end closed, err= " & Err.LastDllError)
                Else
                    MessageBox.Show("Pipe read error, err= " & Err.LastDllError)
                End If
                Return
            End If
            SampleLab.Text = "Sample #" & Format(Xch.Sample)
            ' Zero-padded to nine digits, so 1234 shows as 000001234.
            Data0Lab.Text = Format(Xch.Analog0, "000000000")
            Data1Lab.Text = Format(Xch.Analog1, "000000000")
            Data2Lab.Text = Format(Xch.Analog2, "000000000")
            Data3Lab.Text = Format(Xch.Analog3, "000000000")
            Data4Lab.Text = Format(Xch.Analog4, "000000000")
            Data5Lab.Text = Format(Xch.Analog5, "000000000")
            Data6Lab.Text = Format(Xch.Analog6, "000000000")
            Data7Lab.Text = Format(Xch.Analog7, "000000000")
        End If
        ' Only reached after a successful peek, whether or not a record was read.
        Timer1.Start()
    End Sub
End Class
