Public Module VbAbs

Const ProgramName As String = "VbAbs"

Public Function Main(ByVal cmdArgs() As String) As Integer
    Dim hInputPipe, hOutputPipe As Integer
    Dim FullInputPipeName, FullOutputPipeName, UtilityName As String
    Dim Pt As UsbExchangeBin.BinLayout

    ' Don't need Cli class for this...process argument 0 to get next program
    ' so output pipe can be properly formed.  Used in invoking next SR utility.

    VbCustomReportOpen(ProgramName)
    VbCustomReportPrint(ProgramName & " starting" & vbCrLf)

    ' Make sure we have the IO argument information in args(0)

    If cmdArgs.Length = 0 Or cmdArgs.Length > 1 Then
        VbCustomReportPrint("Bad command line, must be VbAbs NextProgram" & vbCrLf)
        Return 1
    End If

    ' Put the good values of the names and resources in variables

    UtilityName = cmdArgs(0)
    FullInputPipeName = "\\.\pipe\SrPipeVbAbs"
    FullOutputPipeName = "\\.\pipe\SrPipe" & UtilityName

    ' Open the input and output pipe (making output pipe instance 0) and wait for output
    ' pipe to be assigned by first connect and then make 1 pipes this utility controls
    ' both static instances of

    hInputPipe = VbCustomOpenInputPipe(FullInputPipeName)
    ' Opening the output pipe blocks until the next utility connects. The exception is a next
    ' program of NULL: that gives handle -1, and the writes then drop each record.
    hOutputPipe = VbCustomOpenOutputPipe(FullOutputPipeName)

    ' Read input pipe, process block, write to output pipe, until input pipe is empty
    While VbCustomReadInputPipe(hInputPipe, Pt) <> 0
        ' Only the eight analog fields change; every other field is passed on as read.
        Pt.Analog0 = Math.Abs(Pt.Analog0)
        Pt.Analog1 = Math.Abs(Pt.Analog1)
        Pt.Analog2 = Math.Abs(Pt.Analog2)
        Pt.Analog3 = Math.Abs(Pt.Analog3)
        Pt.Analog4 = Math.Abs(Pt.Analog4)
        Pt.Analog5 = Math.Abs(Pt.Analog5)
        Pt.Analog6 = Math.Abs(Pt.Analog6)
        Pt.Analog7 = Math.Abs(Pt.Analog7)
        ' A failed write stops processing, but the pipes are still closed and Main returns 0.
        If VbCustomWriteOutputPipe(hOutputPipe, Pt) = 0 Then Exit While
    End While

    ' Close the pipes
    VbCustomCloseInputPipe(hInputPipe)
    VbCustomCloseOutputPipe(hOutputPipe)

    VbCustomReportPrint(ProgramName & " ending" & vbCrLf)

    Return 0
End Function
End Module
