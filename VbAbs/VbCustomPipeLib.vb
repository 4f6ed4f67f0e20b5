Option Strict On

Imports System

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' The only module-level state is the report writer. Pipe handles are passed as Integer values, and
''' -1 marks an output pipe that was not opened.
''' </summary>
Public Module VbCustomPipeLib

'--------------------------------------------------------------------------------------------
' VbCustomPipeLib - pipe utilities and basic reporting utilities for Visual Basic utility
' processes.  The file contains a DLL and PInvokes for native operating system calls
'
' Rules for these procedures (all procedures and functions are Public Shared (static))
' 1) Procedure names must start with VbCustom
' 2) Procedures shall all be Static, whether needed or not
' 3) No procedures except VbCustomReportOpen() may create a Stream for the report
' 4) VbCustomErrorExit() may only be called once
'--------------------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------------------
    ' Win32 Native Structure and Type Declarations from C Program
    '--------------------------------------------------------------------------------------------

    ' non-def constants for pipe calls
    Public Const REQUIRED_PIPE_PREFIX As String = "\\.\pipe\SrPipe"
    ' open modes
    Const PIPE_ACCESS_OUTBOUND As Integer = 2
    ''' <summary>
    ''' With this flag CreateNamedPipe fails if a pipe of the same name already exists. A second
    ''' stage naming the same next program then exits instead of sharing the pipe.
    ''' </summary>
    Const FILE_FLAG_FIRST_PIPE_INSTANCE As Integer = 524288
    ' pipe modes
    Const PIPE_TYPE_BYTE As Integer = 0
    Const PIPE_READMODE_BYTE As Integer = 0
    Const PIPE_WAIT As Integer = 0 ' 0 = blocking I/O, 1 = nonblocking operation
    ' CreateFile access modes
    Const GENERIC_READ As Integer = CInt(&H80000000)
    Const FILE_WRITE_ATTRIBUTES As Integer = 256
    ' CreateFile share modes
    Const FILE_SHARE_READ As Integer = 1
    Const FILE_SHARE_WRITE As Integer = 2
    ' CreateFile flags
    Const FILE_ATTRIBUTE_NORMAL As Short = 128s
    ' CreateFile disposition
    Const OPEN_EXISTING As Short = 3s
    ' Pipe error values
    Const ERROR_SUCCESS As Integer = 0
    Const ERROR_BAD_PIPE As Integer = 230
    Const ERROR_PIPE_BUSY As Integer = 231
    Const ERROR_NO_DATA As Integer = 232
    Const ERROR_PIPE_NOT_CONNECTED As Integer = 233
    Const ERROR_PIPE_CONNECTED As Integer = 535

    ' Timing values for pipe
    Const SR_PIPE_TOTAL_WAIT As Integer = 4000    ' If pipe blocked, wait this long
    ''' <summary>
    ''' 176 bytes is the record size in every peek, read and write, and must match the marshaled
    ''' size of BinLayout; 20,000 x 176 = 3,520,000.
    ''' </summary>
    Const SR_PIPE_SIZE As Integer = 3520000       ' 20,000 blocks of 176 bytes long

    '---------------------------------------------------------------------------------------------
    ' Win32 Module Declarations from Win32API.txt translated into Visual Basic with PInvoke.NET
    ' (In the declations below, the Visual Basic alias names match the C function names here
    ' to make it easier to compare these PInvoke declarations to the C code.)
    '---------------------------------------------------------------------------------------------

    ' original declaration: 
    ' "HANDLE CreateNamedPipe(LPCTSTR lpFileName, DWORD dwOpenMode, DWORD dwPipeMode, 
    '    DWORD nMaxInstances, DWORD nOutBufferSize, DWORD nInBufferSize, 
    '    DWORD nDefaultTimeOut, LPSECURITY_ATTRIBUTES lpSecurityAttributes)"
    Private Declare Function CreateNamedPipe Lib "kernel32" Alias "CreateNamedPipeA" _
        (ByVal lpFileName As String, _
         ByVal dwOpenMode As Integer, _
         ByVal dwPipeMode As Integer, _
         ByVal dwMaxInstances As Integer, _
         ByVal dwOutBufferSize As Integer, _
         ByVal dwInBufferSize As Integer, _
         ByVal dwDefaultTimeOut As Integer, _
         ByVal lpSecurityAttributes As IntPtr) As Integer
    ' original declaration:
    ' "BOOL PeekNamedPipe(HANDLE hNamedPipe, LPVOID lpBuffer, WORD cbBuffer, 
    '    LPDWORD lpcbRead, LPDWORD lpcbAvail, LPDWORD lpcbMessage)"
    ' no ANSI/Unicode forms
    Private Declare Function PeekNamedPipe Lib "kernel32" _
        (ByVal hPipeHandle As Integer, _
         ByRef lpBuffer As UsbExchangeBin.BinLayout, _
         ByVal nBufferSize As Integer, _
         ByRef lpBytesRead As Integer, _
         ByRef lpTotalBytesAvail As Integer, _
         ByRef lpBytesLeftThisMessage As Integer) As Integer
    ' original declaration:
    ' "BOOL ConnectNamedPipe(HANDLE hNamedPipe, LPOVERLAPPED lpOverlapped)"
    Private Declare Function ConnectNamedPipe Lib "kernel32" _
        (ByVal hPipeHandle As Integer, _
        ByVal lpOverlapped As IntPtr) As Integer
    ' original declaration:
    ' "BOOL DisconnectNamedPipe(HANDLE hNamedPipe);"
    Private Declare Function DisconnectNamedPipe Lib "kernel32" _
        (ByVal hPipeHandle As Integer) As Integer
    ' original declaration:
    ' "BOOL FlushFileBuffers(HANDLE hFile);"
    ' Note: no code inserted in translated Visual Basic function so name is mapped to API name
    Private Declare Function FlushPipeBuffers Lib "kernel32" Alias "FlushFileBuffers" _
        (ByVal hPipeHandle As Integer) As Integer
    ' original declaration:
    ' "HANDLE CreateFile(LPCTSTR lpFileName, DWORD dwDesiredAccess, DWORD dwShareMode,
    '    LPSECURITY_ATTRIBUTES lpSecurityAttributes, DWORD dwCreationDisposition,
    '    DWORD dwFlagsAndAttributes, HANDLE hTemplateFile)"
    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" _
         (ByVal lpFileName As String, _
          ByVal dwDesiredAccess As Integer, _
          ByVal dwShareMode As Integer, _
          ByVal lpSecurityAttributes As IntPtr, _
          ByVal dwCreationDisposition As Integer, _
          ByVal dwFlagsAndAttributes As Integer, _
          ByVal hTemplateFile As IntPtr) As Integer
    ' original declaration (BOOL, LPOVERLAPPED structures are elsewhere):
    ' "BOOL ReadFile(HANDLE hFile, LPVOID lpBuffer, DWORD nNumberOfBytesToRead,
    '    LPDWORD lpNumberOfBytesRead, LPOVERLAPPED lpOverlapped);"
    ' lpOverlapped is always IntPr.Zero in VbCustom usage, so it is set there rather than
    ' passed as a calling argument
    Private Declare Function ReadFile Lib "kernel32" _
        (ByVal hFile As Integer, _
         ByRef Buffer As UsbExchangeBin.BinLayout, _
         ByVal nNumberOfBytesToRead As Integer, _
         ByRef nNumberOfBytesRead As Integer, _
         ByVal lpOverlapped As IntPtr) As Integer
    ' original declaration:
    ' "BOOL WriteFile(HANDLE hFile, LPCVOID lpBuffer, DWORD nNumberOfBytesToWrite,
    '  LPDWORD lpNumberOfBytesWritten, LPOVERLAPPED lpOverlapped);"
    ' lpOverlapped is always IntPr.Zero in VbCustom usage, so it is set there rather than
    ' passed as a calling argument
    Private Declare Function WriteFile Lib "kernel32" _
        (ByVal hFile As Integer, _
         ByRef Buffer As UsbExchangeBin.BinLayout, _
         ByVal nNumberOfBytesToWrite As Integer, _
         ByRef nNumberOfBytesWritten As Integer, _
         ByVal lpOverlapped As IntPtr) As Integer
    ' original declaration:
    ' "BOOL CloseHandle(HANDLE hObject)"
    Private Declare Function CloseHandle Lib "kernel32" _
        (ByVal hObject As Integer) As Integer

    ' RptFp is handle to Stream object used to write reports
    ' If null, reporting is not enabled/enabled
    ' Once the file is opened, it remains open until the utility process is terminated
    Dim RptFp As StreamWriter

    ''' <summary>
    ''' The relative path puts the report in the current directory, and True appends, so runs
    ''' accumulate in one file.
    ''' </summary>
    Public Sub VbCustomReportOpen(ByVal UtilityName As String)
        ' reports use the form SrRpt-ProgramName.rpt
        Dim ReportPath As String = "SrRpt-" & UtilityName & ".rpt"
        ' The StreamWriter appends to the current file, creating it first if it does not exist
        RptFp = New StreamWriter(ReportPath, True)
    End Sub

    ''' <summary>
    ''' Each message is flushed at once so the report is complete even when VbCustomErrorExit ends
    ''' the process. VbCustomReportOpen must run first; RptFp is Nothing until then.
    ''' </summary>
    Public Sub VbCustomReportPrint(ByVal Msg As String)
        RptFp.Write(Msg)
        RptFp.Flush()
    End Sub

    ''' <summary>
    ''' The report is closed before Environment.Exit, so a later print would fail; hence the
    ''' once-only rule. Pipe handles are not flushed or disconnected here.
    ''' </summary>
    Public Sub VbCustomErrorExit(ByVal Msg As String)
        RptFp.Write(Msg)
        RptFp.Close()
        Environment.Exit(1)
    End Sub

    ''' <summary>
    ''' This only writes to the report; the caller decides what to return. Codes not listed, such as
    ''' a broken pipe, get the unknown-error text.
    ''' </summary>
    Public Sub VbCustomPipeError(ByVal errCode As Integer, ByVal Caller As String)
        Dim ErrMsg As String
        ' Translate some error codes to readable strings
        If errCode = ERROR_BAD_PIPE Then
            ErrMsg = " failed on pipe because state is invalid, err= "
        ElseIf errCode = ERROR_PIPE_BUSY Then
            ErrMsg = " failed on pipe because pipe is busy, err= "
        ElseIf errCode = ERROR_NO_DATA Then
            ErrMsg = " failed on pipe because pipe is closed, err= "
        ElseIf errCode = ERROR_PIPE_NOT_CONNECTED Then
            ErrMsg = " failed on pipe because other end is closed, err= "
        Else
            ErrMsg = " failed on pipe because of unknown error, err= "
        End If
        VbCustomReportPrint(Caller & ErrMsg & CStr(errCode) & Microsoft.VisualBasic.vbCrLf)
    End Sub

    ''' <summary>
    ''' Polls every 500 ms with no time limit. The loop exits only with a handle other than -1, so
    ''' this call waits until the upstream stage has created its pipe.
    ''' </summary>
    Public Function VbCustomOpenInputPipe(ByVal InputPipeName As String) As Integer
        ' Returns the pipe handle or -1 if error.

        Dim Result As Integer
        Dim AccessModes As Integer = GENERIC_READ Or FILE_WRITE_ATTRIBUTES
        Dim ShareModes As Integer = FILE_SHARE_READ Or FILE_SHARE_WRITE
        Dim Report As String

        ' Wait until pipe opens
        While True
            Result = CreateFile(InputPipeName, AccessModes, ShareModes, _
                                System.IntPtr.Zero, OPEN_EXISTING, _
                                FILE_ATTRIBUTE_NORMAL, System.IntPtr.Zero)
            If Result <> INVALID_HANDLE_VALUE Then Exit While
            VbCustomSleep(500)
        End While
        ' Input pipe is open
        Report = "Opened input pipe " & InputPipeName & vbCrLf
        VbCustomReportPrint(Report)
        Return Result
    End Function

    Public Function VbCustomPeekInputPipe(ByVal hInputPipe As Integer, ByRef Ready As Integer) As Integer
        ' Returns 0 if error, 1 otherwise.  Sets Ready to 1 if data is waiting, 0 if not

        Dim BytesAvailable As Integer = 0
        Dim lastDllError As Integer

        Ready = 0
        ' Only the byte count is used; the peeked bytes land in a throwaway record. Ready becomes
        ' 1 only when a whole record is waiting.
        PeekNamedPipe(hInputPipe, New UsbExchangeBin.BinLayout, NSIZE_BINDATA, CInt(System.IntPtr.Zero), _
                      BytesAvailable, CInt(System.IntPtr.Zero))
        ' Success is read from LastDllError rather than the return value; a Declare function
        ' records the last Win32 error of each call.
        lastDllError = Microsoft.VisualBasic.Err.LastDllError
        If lastDllError <> ERROR_SUCCESS Then
            VbCustomPipeError(lastDllError, "Peek")
            Return 0
        End If
        If BytesAvailable < NSIZE_BINDATA Then
            Ready = 0
        Else
            Ready = 1
        End If
        VbCustomPeekInputPipe = 1
    End Function

    Public Function VbCustomReadInputPipe(ByVal hInputPipe As Integer, ByRef Pt As UsbExchangeBin.BinLayout) As Integer
        ' Returns 1 if read is OK, 0 if not (probably EOF on input pipe)

        Dim BytesAvailable As Integer = 0
        Dim PayloadLength As Integer
        Dim lastDllError As Integer

        ' Loop until Peek returns a data available condition
        While BytesAvailable < NSIZE_BINDATA
            PeekNamedPipe(hInputPipe, Pt, NSIZE_BINDATA, CInt(System.IntPtr.Zero), BytesAvailable, CInt(System.IntPtr.Zero))
            lastDllError = Microsoft.VisualBasic.Err.LastDllError
            If lastDllError <> ERROR_SUCCESS Then
                VbCustomPipeError(lastDllError, "Peek to read")
                Return 0
            End If
        End While
        ' Read data from pipe
        VbCustomReadInputPipe = ReadFile(hInputPipe, Pt, NSIZE_BINDATA, PayloadLength, System.IntPtr.Zero)
        lastDllError = Microsoft.VisualBasic.Err.LastDllError
        If lastDllError <> ERROR_SUCCESS Then
            VbCustomPipeError(lastDllError, "Read")
            VbCustomReadInputPipe = 0
            Exit Function
        End If
        ' A record with any other Id ends processing the same way as end of input; there is no
        ' skip to the next record.
        If Pt.Id = BIN_ID Then
            Return 1
        Else
            VbCustomReportPrint("Invalid BIN structure read" & Microsoft.VisualBasic.vbCrLf)
            Return 0
        End If
    End Function

    Public Function VbCustomCloseInputPipe(ByVal hInputPipe As Integer) As Integer

        VbCustomCloseInputPipe = CloseHandle(hInputPipe)
        VbCustomReportPrint("Closed input pipe" & Microsoft.VisualBasic.vbCrLf)
    End Function

    Public Function VbCustomOpenOutputPipe(ByVal OutputPipeName As String) As Integer
        ' Returns the pipe handle or -1 if error

        Dim NpHandle, Result As Integer
        Dim Report As String

        ' Naming NULL as the next program yields handle -1; the write and close routines treat -1
        ' as a sink that drops records.
        If OutputPipeName = "\\.\pipe\SrPipeNULL" Then
            VbCustomReportPrint("Null output pipe requested, so no open needed" & vbCrLf)
            VbCustomOpenOutputPipe = INVALID_HANDLE_VALUE
            Exit Function
        End If

        ' One instance, byte mode, blocking I/O. The 4000 ms default timeout only affects clients
        ' that wait using the default.
        NpHandle = CreateNamedPipe(OutputPipeName, _
            (PIPE_ACCESS_OUTBOUND Or FILE_FLAG_FIRST_PIPE_INSTANCE), _
            PIPE_TYPE_BYTE Or PIPE_READMODE_BYTE Or PIPE_WAIT, 1, _
            SR_PIPE_SIZE, SR_PIPE_SIZE, SR_PIPE_TOTAL_WAIT, System.IntPtr.Zero)
        ' CreateNamedPipe returns -1 on failure; the process then exits with code 1.
        If NpHandle = INVALID_HANDLE_VALUE Then
            VbCustomErrorExit("Failed to open output pipe")
        End If

        ' Wait for other end to connect
        ' As a named pipe server, we have to wait to receive an ERROR_PIPE_CONNECTED result on the first connect()
        ' call.  If we do the first connect() after the opposite end has connected, then we get a return of 0 (fail)
        ' and GetLastError() will set the NT value ERROR_PIPE_CONNECTED.  We may not see this until checking the
        ' return value LastDllError, its value should then be 535 (decimal), NT status ERROR_PIPE_CONNECTED, "Operation 
        ' completed".  If we pipe is broken because the reader hasn't been started at the other end, then we get 0
        ' and nonzero value in L if the pipe is broken.  Either way, we have to call the pipe "connected" if we open
        ' this way, or we get fail in write().

        Result = ConnectNamedPipe(NpHandle, IntPtr.Zero)
        Dim lastDllError = Microsoft.VisualBasic.Err.LastDllError
        If Result = 0 And lastDllError <> ERROR_PIPE_CONNECTED Then
            VbCustomErrorExit("Can't connect output pipe")
        End If
        Report = "Opened output pipe " & OutputPipeName & vbCrLf
        VbCustomReportPrint(Report)
        Return NpHandle
    End Function

    Public Function VbCustomWriteOutputPipe(ByVal hOutputPipe As Integer, ByRef Pt As UsbExchangeBin.BinLayout) As Integer
        ' Open style is to force a connect() call, which briefly blocks but then permits writing.  If connect() fails
        ' because of a broken pipe, then it will return pipe not connected and that becomes the write() return value.
        ' Returns 1 if write OK, 0 if failure (broken pipe, closed pipe, etc.)
        Dim WriteLength As Integer
        Dim lastDllError As Integer
        ' With the null pipe the record is dropped but success is returned, so the caller's loop
        ' keeps running.
        If hOutputPipe = INVALID_HANDLE_VALUE Then
            Return 1
        End If

        VbCustomWriteOutputPipe = WriteFile(hOutputPipe, Pt, NSIZE_BINDATA, WriteLength, System.IntPtr.Zero)
        lastDllError = Microsoft.VisualBasic.Err.LastDllError
        If lastDllError <> ERROR_SUCCESS Then
            VbCustomPipeError(lastDllError, "Write")
            VbCustomWriteOutputPipe = 0
        Else
            VbCustomWriteOutputPipe = 1
        End If
    End Function

    Public Function VbCustomCloseOutputPipe(ByVal hOutputPipe As Integer) As Integer

        If hOutputPipe = INVALID_HANDLE_VALUE Then
            VbCustomReportPrint("Null output pipe requested, so no close needed" & vbCrLf)
            VbCustomCloseOutputPipe = 1
            Exit Function
        End If

        ' DisconnectNamedPipe discards any bytes the reader has not yet taken. The flush comes
        ' first so it waits until the next utility has read everything written.
        FlushPipeBuffers(hOutputPipe)
        DisconnectNamedPipe(hOutputPipe)
        VbCustomCloseOutputPipe = CloseHandle(hOutputPipe)
        VbCustomReportPrint("Closed output pipe" & Microsoft.VisualBasic.vbCrLf)
    End Function

    Public Sub VbCustomSleep(ByVal ms As Integer)
        System.Threading.Thread.Sleep(ms)

    End Sub

End Module
