' Defines the fixed binary format of a 176-byte record made of an id and revision, a sample count,
' eight analog channels, digital status bytes, position and temperature values, a timestamp and
' reserved space. The structure pins every field to an explicit byte offset, so its memory layout
' matches that record byte for byte. The size and channel-count constants must stay consistent
' with those offsets.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Public Module UsbExchangeBin

#Region " Shared Constants definitions  "

    Public Const INVALID_HANDLE_VALUE As Int16 = -1 ' Win32API

    ''' <summary>
    ''' Has no As clause, so under Option Strict it takes the literal's Integer type; 8 matches the
    ''' fields Analog0 through Analog7.
    ''' </summary>
    Public Const MAXCHANNELS = 8

    ''' <summary>
    ''' Equals the last field's offset plus its width: 168 + 8 = 176.
    ''' </summary>
    Public Const NSIZE_BINDATA As Int32 = 176

    Public Const BIN_ID As Int32 = 826430035	' Id for the data.
    Public Const BIN_REV As Int32 = 1           ' Revision id for data.

#End Region

#Region " Typedefs  "

    ''' <summary>
    ''' Explicit layout stops the runtime from reordering or padding fields. The offsets run back to
    ''' back with no overlaps, so a changed field width means shifting every later offset and
    ''' NSIZE_BINDATA.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Public Structure BinLayout
        <FieldOffset(0)> Public Id As Int32             ' id for the data.
        <FieldOffset(4)> Public Rev As Int32            ' revision id for data.

        ' Data sampled:

        ' Analog Values:
        <FieldOffset(8)> Public Sample As Int64
        ''' <summary>
        ''' The eight channels are 4 bytes apart, from offset 16 to 44.
        ''' </summary>
        <FieldOffset(16)> Public Analog0 As Int32
        <FieldOffset(20)> Public Analog1 As Int32
        <FieldOffset(24)> Public Analog2 As Int32
        <FieldOffset(28)> Public Analog3 As Int32
        <FieldOffset(32)> Public Analog4 As Int32
        <FieldOffset(36)> Public Analog5 As Int32
        <FieldOffset(40)> Public Analog6 As Int32
        <FieldOffset(44)> Public Analog7 As Int32
        <FieldOffset(48)> Public reserved_1 As Int32
        <FieldOffset(52)> Public reserved_2 As Int32
        <FieldOffset(56)> Public reserved_3 As Int32
        <FieldOffset(60)> Public reserved_4 As Int32

        ' Digital Values:
        <FieldOffset(64)> Public PpsToggleCount As Int32
        <FieldOffset(68)> Public reserved_5 As Int32
        ''' <summary>
        ''' The eight single bytes at offsets 72 to 79 fill exactly 8 bytes, so Lat10K starts 4-byte
        ''' aligned at 80.
        ''' </summary>
        <FieldOffset(72)> Public reserved_6 As Byte
        <FieldOffset(73)> Public DigitalAll As Byte     ' Bit 0 = ls byte input; Bit1 = ms byte input; Bit2 = output.
        <FieldOffset(74)> Public PpsToggle As Byte
        <FieldOffset(75)> Public reserved_7 As Byte
        <FieldOffset(76)> Public VoltageGood As Byte
        <FieldOffset(77)> Public NumSat As Byte
        <FieldOffset(78)> Public Trigger As Byte
        <FieldOffset(79)> Public reserved_8 As Byte

        ' ADC10K Values:
        <FieldOffset(80)> Public Lat10K As Int32
        <FieldOffset(84)> Public Lon10K As Int32
        <FieldOffset(88)> Public Alt10K As Int32        ' Altidude in meters.
        <FieldOffset(92)> Public DegC2 As Int32         ' 100,000* deg. c value.
        <FieldOffset(96)> Public reserved_9 As Int32
        <FieldOffset(100)> Public reserved_10 As Int32
        ''' <summary>
        ''' From offset 104 onward, each Int64 sits on a multiple of 8.
        ''' </summary>
        <FieldOffset(104)> Public reserved_11 As Int64
        <FieldOffset(112)> Public reserved_12 As Int64
        <FieldOffset(120)> Public reserved_13 As Int64
        <FieldOffset(128)> Public reserved_14 As Int64
        <FieldOffset(136)> Public reserved_15 As Int64
        <FieldOffset(144)> Public reserved_16 As Int64
        <FieldOffset(152)> Public TimeStamp As Int64    ' Unique Clock id unique to Scr
        <FieldOffset(160)> Public reserved_17 As Int64
        ''' <summary>
        ''' This field ends at byte 176, which closes the record.
        ''' </summary>
        <FieldOffset(168)> Public reserved_18 As Int64
    End Structure

#End Region

End Module
