''' <summary>
''' The program's wrapper of FTDI's D2XX driver FTD2XX.DLL: the open device's state, the driver
''' calls that PeregrineFunctions makes, and the byte helpers it writes and reads with.
''' </summary>
Module D2XX_Unit_NET

    ' D2XX flag values
    Public Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    Public Const FT_PURGE_RX As Integer = 1
    Public Const FT_PURGE_TX As Integer = 2

    ' State of the open device; FT_Handle is 0 while nothing is open.
    Public FT_Handle As IntPtr
    Public FT_Status As Integer
    Public FT_Description As String = ""
    Public FT_Out_Buffer(65535) As Byte
    Public FT_In_Buffer(65535) As Byte
    Public FT_RxQ_Bytes As Integer
    Public FT_TxQ_Bytes As Integer
    Public FT_EventStatus As Integer

    Public Declare Function FT_GetNumberOfDevices Lib "FTD2XX.DLL" Alias "FT_ListDevices" (ByRef arg1 As Integer, ByVal arg2 As String, ByVal dwFlags As Integer) As Integer
    Public Declare Function FT_OpenByDescription Lib "FTD2XX.DLL" Alias "FT_OpenEx" (ByVal arg1 As String, ByVal arg2 As Integer, ByRef lngHandle As IntPtr) As Integer
    Public Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr) As Integer
    Public Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr, ByVal lngMask As Integer) As Integer
    Public Declare Function FT_GetStatus Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr, ByRef lngRxBytes As Integer, ByRef lngTxBytes As Integer, ByRef lngEventsDWord As Integer) As Integer
    Public Declare Function FT_SetRts Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr) As Integer
    Public Declare Function FT_ClrRts Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr) As Integer
    Private Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Integer, ByRef lngBytesWritten As Integer) As Integer
    Private Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Integer, ByRef lngBytesReturned As Integer) As Integer
    Private Declare Function FT_SetBitMode Lib "FTD2XX.DLL" (ByVal lngHandle As IntPtr, ByVal ucMask As Byte, ByVal ucEnable As Byte) As Integer

    ''' <summary>
    ''' Writes the first Count bytes of FT_Out_Buffer and returns the driver's status.
    ''' </summary>
    Public Function Write_Data_Bytes(ByVal Count As Integer) As Integer
        Dim Written As Integer
        FT_Status = FT_Write(FT_Handle, FT_Out_Buffer, Count, Written)
        Return FT_Status
    End Function

    ''' <summary>
    ''' Reads Count bytes into FT_In_Buffer and returns the driver's status, 0 when it succeeded.
    ''' </summary>
    Public Function Read_Data_Bytes(ByVal Count As Integer) As Integer
        Dim Returned As Integer
        FT_Status = FT_Read(FT_Handle, FT_In_Buffer, Count, Returned)
        Return FT_Status
    End Function

    Public Function Set_USB_Device_Bit_Mode(ByVal Mask As Byte, ByVal Mode As Byte) As Integer
        FT_Status = FT_SetBitMode(FT_Handle, Mask, Mode)
        Return FT_Status
    End Function

    Public Sub Sleep(ByVal Milliseconds As Integer)
        System.Threading.Thread.Sleep(Milliseconds)
    End Sub

End Module
