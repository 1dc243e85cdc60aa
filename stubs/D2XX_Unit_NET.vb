' Stand-in for FTDI's D2XX declarations unit, whose FTD2XX.DLL is a Windows driver DLL that can't be
' had here. It does the work of that driver with devices attached: the attached devices are the
' descriptions listed in the environment variable FTD2XX_DEVICES, separated by ';', read at each call
' so that a device can be unplugged and plugged back during a run. Each byte written to an open
' device sets its eight lines (0x10 east, 0x20 west, 0x40 south, 0x80 north for the relay box) and
' is printed on standard output with the milliseconds since the device was opened.
Imports System.Collections.Generic

Namespace ASCOM.UsbGuider

    Public Module D2XX_Unit_NET

        Public Const FT_OK As Integer = 0
        Public Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
        Public Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
        Public Const FT_OPEN_BY_DESCRIPTION As Integer = 2
        Public Const FT_LIST_BY_INDEX As Integer = &H40000000

        Private Const FT_INVALID_HANDLE As Integer = 1
        Private Const FT_DEVICE_NOT_FOUND As Integer = 2
        Private Const FT_IO_ERROR As Integer = 4
        Private Const FT_INVALID_PARAMETER As Integer = 6

        Public FT_Status As Integer
        Public FT_Handle As Integer
        Public FT_Description As String

        Private Class OpenDevice
            Public Description As String
            Public Clock As Stopwatch
            Public Mask As Byte
            Public Lines As Byte
        End Class

        Private m_OpenDevices As New Dictionary(Of Integer, OpenDevice)
        Private m_LastHandle As Integer

        Private Function AttachedDevices() As String()
            Dim List As String = Environment.GetEnvironmentVariable("FTD2XX_DEVICES")
            If List = "" Then Return New String() {}
            Return List.Split(";"c)
        End Function

        ''' <summary>
        ''' Finds the device behind a handle: it must be open and still attached.
        ''' </summary>
        Private Function Lookup(ByVal Handle As Integer, ByRef Device As OpenDevice) As Integer
            SyncLock m_OpenDevices
                If Not m_OpenDevices.TryGetValue(Handle, Device) Then Return FT_INVALID_HANDLE
            End SyncLock
            If Array.IndexOf(AttachedDevices(), Device.Description) < 0 Then Return FT_IO_ERROR
            Return FT_OK
        End Function

        Public Function FT_GetNumberOfDevices(ByRef Count As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
            If Flags <> FT_LIST_NUMBER_ONLY Then Return FT_INVALID_PARAMETER
            Count = AttachedDevices().Length
            Return FT_OK
        End Function

        ''' <summary>
        ''' Writes the serial number or the description of the device at Index into the caller's
        ''' buffer, ended by Chr(0).
        ''' </summary>
        Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Buffer As String, ByVal Flags As Integer) As Integer
            Dim Devices() As String = AttachedDevices()
            If Index < 0 Or Index >= Devices.Length Then Return FT_DEVICE_NOT_FOUND
            Select Case Flags
                Case FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER
                    Mid(Buffer, 1) = "FT" & Format(Index + 1, "000000") & Chr(0)
                Case FT_LIST_BY_INDEX Or FT_OPEN_BY_DESCRIPTION
                    Mid(Buffer, 1) = Devices(Index) & Chr(0)
                Case Else
                    Return FT_INVALID_PARAMETER
            End Select
            Return FT_OK
        End Function

        Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
            If Flags <> FT_OPEN_BY_DESCRIPTION Then Return FT_INVALID_PARAMETER
            If Array.IndexOf(AttachedDevices(), Description) < 0 Then Return FT_DEVICE_NOT_FOUND
            SyncLock m_OpenDevices
                m_LastHandle += 1
                m_OpenDevices.Add(m_LastHandle, New OpenDevice With {.Description = Description, .Clock = Stopwatch.StartNew()})
                Handle = m_LastHandle
            End SyncLock
            Return FT_OK
        End Function

        ''' <summary>
        ''' Mode 0 resets every line to an input; any other mode drives the lines set in Mask.
        ''' </summary>
        Public Function FT_SetBitMode(ByVal Handle As Integer, ByVal Mask As Byte, ByVal Mode As Byte) As Integer
            Dim Device As OpenDevice = Nothing
            Dim Status As Integer = Lookup(Handle, Device)
            If Status = FT_OK Then Device.Mask = If(Mode = 0, CByte(0), Mask)
            Return Status
        End Function

        Public Function FT_Write_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef BytesWritten As Integer) As Integer
            Dim Device As OpenDevice = Nothing
            Dim Status As Integer = Lookup(Handle, Device)
            BytesWritten = 0
            If Status = FT_OK Then
                Device.Lines = Buffer And Device.Mask
                BytesWritten = 1
                Console.WriteLine("{0} {1} ms 0x{2:X2}", Device.Description, Device.Clock.ElapsedMilliseconds, Device.Lines)
            End If
            Return Status
        End Function

        Public Function FT_Read_Bytes(ByVal Handle As Integer, ByRef Buffer As Byte, ByVal Count As Integer, ByRef BytesReturned As Integer) As Integer
            Dim Device As OpenDevice = Nothing
            Dim Status As Integer = Lookup(Handle, Device)
            BytesReturned = 0
            If Status = FT_OK Then
                Buffer = Device.Lines
                BytesReturned = 1
            End If
            Return Status
        End Function

        ''' <summary>
        ''' Resets the chip behind FT_Handle: its lines drop to 0 and bit-bang mode ends.
        ''' </summary>
        Public Sub Reset_USB_Device()
            Dim Device As OpenDevice = Nothing
            If Lookup(FT_Handle, Device) = FT_OK Then
                Device.Mask = 0
                Device.Lines = 0
            End If
        End Sub

        Public Sub Close_USB_Device()
            SyncLock m_OpenDevices
                m_OpenDevices.Remove(FT_Handle)
            End SyncLock
        End Sub

    End Module

End Namespace
