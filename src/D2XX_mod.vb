''' <summary>
''' Declares the FTDI D2XX driver entry points from FTD2XX.DLL together with the status codes,
''' line-format values, flags and masks they take. The enums and constants supply the numeric
''' arguments, and each declared function returns an FT_STATUS that callers compare with FT_OK. A
''' device is opened with FT_Open or FT_OpenEx, which yields the handle passed as the first argument
''' to the other calls, and is released with FT_Close.
''' </summary>
Module D2XX_mod
    'FT Status values
    Public Enum FT_STATUS As Integer
        ''' <summary>
        ''' Values are implicit and run from 0 to 17 in declaration order, so the order must match
        ''' the driver's numeric codes; FT_OK is 0.
        ''' </summary>
        FT_OK
        FT_INVALID_HANDLE
        FT_DEVICE_NOT_FOUND
        FT_DEVICE_NOT_OPENED
        FT_IO_ERROR
        FT_INSUFFICIENT_RESOURCES
        FT_INVALID_PARAMETER
        FT_INVALID_BAUD_RATE

        ''' <summary>
        ''' Continues the sequence at 8 after FT_INVALID_BAUD_RATE; the blank line does not break
        ''' the numbering.
        ''' </summary>
        FT_DEVICE_NOT_OPENED_FOR_ERASE
        FT_DEVICE_NOT_OPENED_FOR_WRITE
        FT_FAILED_TO_WRITE_DEVICE
        FT_EEPROM_READ_FAILED
        FT_EEPROM_WRITE_FAILED
        FT_EEPROM_ERASE_FAILED
        FT_EEPROM_NOT_PRESENT
        FT_EEPROM_NOT_PROGRAMMED
        FT_INVALID_ARGS
        FT_OTHER_ERROR
    End Enum

    'word lengths for SetDataCharacteristics
    Public Enum FT_BITS As Byte
        ''' <summary>
        ''' Each value equals the number of data bits it names.
        ''' </summary>
        FT_BITS_8 = 8
        FT_BITS_7 = 7
        FT_BITS_6 = 6
        FT_BITS_5 = 5
    End Enum
    'stop bit values for SetDataCharacteristics
    Public Enum FT_STOP As Byte
        ''' <summary>
        ''' These are codes, not counts: 1.5 stop bits is passed as 1 and 2 stop bits as 2.
        ''' </summary>
        FT_STOP_BITS_1 = 0
        FT_STOP_BITS_1_5 = 1
        FT_STOP_BITS_2 = 2
    End Enum

    'parity values for SetDataCharacteristics
    Public Enum FT_PARITY As Byte
        ''' <summary>
        ''' Codes 0 to 4 passed to the driver as one byte; AVR_FT_Connect uses 2 for even parity.
        ''' </summary>
        FT_PARITY_NONE = 0
        FT_PARITY_ODD = 1
        FT_PARITY_EVEN = 2
        FT_PARITY_MARK = 3
        FT_PARITY_SPACE = 4
    End Enum

    'flow control values for SetFlowControl
    Public Enum FT_FLOW As Short
        ''' <summary>
        ''' The flags sit in the upper byte of the 16-bit value: 0x100, 0x200 and 0x400.
        ''' </summary>
        FT_FLOW_NONE = &H0
        FT_FLOW_RTS_CTS = &H100
        FT_FLOW_DTR_DSR = &H200
        FT_FLOW_XON_XOFF = &H400
    End Enum

    'Purge rx and tx buffers
    Public Enum FT_PURGE_ As Byte
        ''' <summary>
        ''' Bit flags for FT_Purge; Or-ing them to 3 clears both buffers in one call.
        ''' </summary>
        FT_PURGE_RX = 1
        FT_PURGE_TX = 2
    End Enum

    'Standard baud rates
    Public Enum FT_BAUD As Integer
        ''' <summary>
        ''' Each value is the literal bit rate per second handed to FT_SetBaudRate.
        ''' </summary>
        FT_BAUD_300 = 300
        FT_BAUD_600 = 600
        FT_BAUD_1200 = 1200
        FT_BAUD_2400 = 2400
        FT_BAUD_4800 = 4800
        FT_BAUD_9600 = 9600
        FT_BAUD_14400 = 14400
        FT_BAUD_19200 = 19200
        FT_BAUD_38400 = 38400
        FT_BAUD_57600 = 57600
        FT_BAUD_115200 = 115200
        FT_BAUD_230400 = 230400
        FT_BAUD_460800 = 460800
        FT_BAUD_921600 = 921600
    End Enum

    ''' <summary>
    ''' Flags for FT_OpenEx telling it whether its byte array holds a serial number or a description
    ''' string.
    ''' </summary>
    Public Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1
    Public Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    ''' <summary>
    ''' Top bit; with FT_ListDevices it asks for the device count only.
    ''' </summary>
    Public Const FT_LIST_NUMBER_ONLY As Integer = &H80000000

    Public Const FT_LIST_BY_INDEX As Integer = &H40000000
    Public Const FT_LIST_ALL As Integer = &H20000000

    ''' <summary>
    ''' The three list flags Or to &amp;HE0000000, isolating the list bits of a flags value.
    ''' </summary>
    Public Const FT_LIST_MASK As Integer = (FT_LIST_NUMBER_ONLY Or FT_LIST_BY_INDEX Or FT_LIST_ALL)

    'event notification masks
    Public Const FT_EVENT_RXCHAR As Integer = 1
    ''' <summary>
    ''' Event bits for FT_SetEventNotification: 1 for received characters, 2 for a modem status
    ''' change; they can be Or'ed together.
    ''' </summary>
    Public Const FT_EVENT_MODEM_STATUS As Integer = 2

#Region "Basic FTD2XX functions definitions"
    ''' <summary>
    ''' Two overloads: this one writes the device count into pArg1 when used with
    ''' FT_LIST_NUMBER_ONLY; the next fills a byte array with the entry at the index given in pArg1.
    ''' </summary>
    Public Declare Function FT_ListDevices Lib "FTD2XX.DLL" (ByRef pArg1 As Integer, ByVal pArg2 As Integer, ByVal Flags As Integer) As FT_STATUS
    Public Declare Function FT_ListDevices Lib "FTD2XX.DLL" (ByVal pArg1 As Integer, ByVal pArg2() As Byte, ByVal Flags As Integer) As FT_STATUS
    ''' <summary>
    ''' deviceNumber is a zero-based index; the handle comes back through pHandle.
    ''' </summary>
    Public Declare Function FT_Open Lib "FTD2XX.DLL" (ByVal deviceNumber As Integer, ByRef pHandle As Integer) As FT_STATUS
    Public Declare Function FT_OpenEx Lib "FTD2XX.DLL" (ByVal pArg1() As Byte, ByVal Flags As Integer, ByRef pHandle As Integer) As FT_STATUS
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal pHandle As Integer) As FT_STATUS

    ''' <summary>
    ''' String overloads of read and write; VB picks between these and the Byte() overloads below by
    ''' the buffer's type, and nBufferSize is the byte count to transfer, which the buffer must be
    ''' able to hold.
    ''' </summary>
    Public Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal lpBuffer As String, ByVal nBufferSize As Integer, ByRef lpBytesReturned As Integer) As FT_STATUS
    Public Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal lpBuffer As String, ByVal nBufferSize As Integer, ByRef lpBytesWritten As Integer) As FT_STATUS

    ''' <summary>
    ''' Overloads used by the AVR command routines with Byte arrays; lpBytesReturned receives the
    ''' count actually read, which can be lower after a timeout.
    ''' </summary>
    Public Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal lpBuffer() As Byte, ByVal nBufferSize As Integer, ByRef lpBytesReturned As Integer) As FT_STATUS
    Public Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal lpBuffer() As Byte, ByVal nBufferSize As Integer, ByRef lpBytesWritten As Integer) As FT_STATUS

    Public Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal BaudRate As Integer) As FT_STATUS

    ''' <summary>
    ''' Enum arguments are passed as their underlying Byte values.
    ''' </summary>
    Public Declare Function FT_SetDataCharacteristics Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal WordLength As FT_BITS, ByVal StopBits As FT_STOP, ByVal Parity As FT_PARITY) As FT_STATUS
    Public Declare Function FT_SetFlowControl Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal FlowControl As FT_FLOW, ByVal XonChar As Byte, ByVal XoffChar As Byte) As FT_STATUS

    Public Declare Function FT_ResetDevice Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS

    ''' <summary>
    ''' Set and clear pairs for the DTR and RTS output lines.
    ''' </summary>
    Public Declare Function FT_SetDtr Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
    Public Declare Function FT_ClrDtr Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
    Public Declare Function FT_SetRts Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
    Public Declare Function FT_ClrRts Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
    ''' <summary>
    ''' Modem line states come back in pModemStatus; AVR_GetCTS reads bit 4 of it for CTS.
    ''' </summary>
    Public Declare Function FT_GetModemStatus Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByRef pModemStatus As Long) As FT_STATUS
    Public Declare Function FT_SetChars Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal EventChar As Byte, ByVal EventCharEnabled As Byte, ByVal ErrorChar As Byte, ByVal ErrorCharEnabled As Byte) As FT_STATUS

    ''' <summary>
    ''' Mask takes FT_PURGE_ values.
    ''' </summary>
    Public Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal Mask As Integer) As FT_STATUS
    ''' <summary>
    ''' Both timeouts are in milliseconds.
    ''' </summary>
    Public Declare Function FT_SetTimeouts Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal ReadTimeout As Integer, ByVal WriteTimeout As Integer) As FT_STATUS

    ''' <summary>
    ''' Returns in dwRxBytes how many received bytes wait in the driver queue.
    ''' </summary>
    Public Declare Function FT_GetQueueStatus Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByRef dwRxBytes As Integer) As FT_STATUS
    Public Declare Function FT_SetEventNotification Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByVal Mask As Integer, ByVal Param As Long) As FT_STATUS
    Public Declare Function FT_GetEventStatus Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByRef dwEventsDWord As Integer) As FT_STATUS

    ''' <summary>
    ''' Gives the receive and transmit queue counts plus the current event bits in one call.
    ''' </summary>
    Public Declare Function FT_GetStatus Lib "FTD2XX.DLL" (ByVal ftHandle As Integer, ByRef dwRxBytes As Integer, ByRef dwTxBytes As Integer, ByRef dwEventDWord As Integer) As FT_STATUS

    ''' <summary>
    ''' Holds the line in a break condition until FT_SetBreakOff releases it.
    ''' </summary>
    Public Declare Function FT_SetBreakOn Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
    Public Declare Function FT_SetBreakOff Lib "FTD2XX.DLL" (ByVal ftHandle As Integer) As FT_STATUS
#End Region
End Module
