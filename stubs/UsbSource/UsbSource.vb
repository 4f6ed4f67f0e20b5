' Stand-in for the acquisition program that reads the USB device and feeds the chain; neither the
' device nor that program is here. `UsbSource NextProgram` writes one record to SrPipe<NextProgram>
' for each line of standard input holding eight integers, the values of Analog0 to Analog7.
Public Module UsbSource

Const ProgramName As String = "UsbSource"

Public Function Main(ByVal cmdArgs() As String) As Integer
    Dim hOutputPipe As Integer
    Dim Line As String
    Dim Values() As String
    Dim Pt As UsbExchangeBin.BinLayout

    VbCustomReportOpen(ProgramName)
    VbCustomReportPrint(ProgramName & " starting" & vbCrLf)
    If cmdArgs.Length <> 1 Then
        VbCustomReportPrint("Bad command line, must be UsbSource NextProgram" & vbCrLf)
        Return 1
    End If

    hOutputPipe = VbCustomOpenOutputPipe("\\.\pipe\SrPipe" & cmdArgs(0))
    Pt.Id = BIN_ID
    Pt.Rev = BIN_REV
    Line = Console.ReadLine()
    While Line IsNot Nothing
        Values = Line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        If Values.Length = MAXCHANNELS Then
            Pt.Sample += 1
            Pt.Analog0 = CInt(Values(0))
            Pt.Analog1 = CInt(Values(1))
            Pt.Analog2 = CInt(Values(2))
            Pt.Analog3 = CInt(Values(3))
            Pt.Analog4 = CInt(Values(4))
            Pt.Analog5 = CInt(Values(5))
            Pt.Analog6 = CInt(Values(6))
            Pt.Analog7 = CInt(Values(7))
            If VbCustomWriteOutputPipe(hOutputPipe, Pt) = 0 Then Exit While
        End If
        Line = Console.ReadLine()
    End While

    VbCustomCloseOutputPipe(hOutputPipe)
    VbCustomReportPrint(ProgramName & " ending" & vbCrLf)
    Return 0
End Function
End Module
