''' <summary>
''' Opens, drives and closes a D2XX USB device through D2XX_Unit_NET, sharing that unit's handle,
''' status, description and output buffer. OpenFTDI must run first: it closes any earlier handle,
''' waits for a device, opens it by description and purges its queues. The FT_Description it records
''' decides how OutputVector sends a vector. For the UART description, the bytes are written in one
''' block and the transmit queue is polled until empty. For the iSPI description, each byte's RTS,
''' RI and RX flags are remapped to SCL, SDA and SEN bits and driven one byte at a time through bit
''' mode, with CTS switching the green LED. CloseFTDI releases the handle.
''' </summary>
Module PeregrineFunctions

    ' USB iSPI Interface Control Definitions
    Public Const PIN_NONE As Byte = &H0
    ''' <summary>
    ''' Each flag is a single bit, so one BitStream byte can carry several lines at once, and
    ''' OutputVector tests them with And.
    ''' </summary>
    Public Const PIN_TX As Byte = &H1
    Public Const PIN_RX As Byte = &H2
    Public Const PIN_RTS As Byte = &H4
    Public Const PIN_CTS As Byte = &H8
    Public Const PIN_DTR As Byte = &H10
    Public Const PIN_DSR As Byte = &H20
    Public Const PIN_DCD As Byte = &H40
    Public Const PIN_RI As Byte = &H80

    ''' <summary>
    ''' These are bit positions passed to SetBit, not masks: SDA becomes &amp;H01, SCL &amp;H02 and
    ''' SEN &amp;H04.
    ''' </summary>
    Public Const SCL As Integer = 1
    Public Const SDA As Integer = 0
    Public Const SEN As Integer = 2

    Public PIN_ORDER As New Dictionary(Of String, Byte)
    Public PIN_NAMES As New Dictionary(Of String, Integer)
    Public PIN_VALS As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Puts either the CTS flag or no flags into the shared buffer, then sends only one byte.
    ''' </summary>
    Public Sub SetLED(ByVal Level As Boolean)

        If Level = True Then
            D2XX_Unit_NET.FT_Out_Buffer(0) = PIN_CTS
            D2XX_Unit_NET.FT_Out_Buffer(1) = PIN_CTS
        ElseIf Level = False Then
            D2XX_Unit_NET.FT_Out_Buffer(0) = PIN_NONE
            D2XX_Unit_NET.FT_Out_Buffer(1) = PIN_NONE
        End If

        D2XX_Unit_NET.Write_Data_Bytes(1)

    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 when the UART transmit queue never drains; the iSPI path and
    ''' unknown descriptions assign nothing, so they return Integer's default of 0.
    ''' </summary>
    Public Function OutputVector(ByVal BitStream() As Byte, ByVal Size As Integer) As Integer

        Dim I As Integer
        Dim ii As Integer
        Dim Poll As Integer
        Dim BitBang As Byte

        If FT_Description = "FT232R USB UART" Then
            For I = 0 To (Size - 1)
                D2XX_Unit_NET.FT_Out_Buffer(I) = BitStream(I)
            Next

            D2XX_Unit_NET.Write_Data_Bytes(Size)

            ' wait for data to get transmitted

            For Poll = 0 To 10
                ' Leaving the loop needs both a zero FT_GetStatus result and an empty transmit
                ' queue.
                If ((D2XX_Unit_NET.FT_GetStatus(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_RxQ_Bytes, D2XX_Unit_NET.FT_TxQ_Bytes, D2XX_Unit_NET.FT_EventStatus) = 0) And (D2XX_Unit_NET.FT_TxQ_Bytes = 0)) Then Exit For
                D2XX_Unit_NET.Sleep(50)
            Next

            ' Poll passes 10 only when all 11 polls, about 550 ms, saw a non-empty transmit
            ' queue or a failed status.
            If Poll > 10 Then
                OutputVector = -1
                Exit Function
            End If

            OutputVector = 0
            Exit Function

        End If

        If FT_Description = "Peregrine USB-iSPI/MIPI" Then

            For ii = 0 To (Size - 1)

                'First find all the Signal values that we need to drive
                BitBang = &HF0

                If (BitStream(ii) And PIN_RTS) Then SetBit(BitBang, SCL)
                If (BitStream(ii) And PIN_RI) Then SetBit(BitBang, SDA)
                If (BitStream(ii) And PIN_RX) Then SetBit(BitBang, SEN)
                If (BitStream(ii) And PIN_CTS) Then
                    SetGreenLED(1)
                Else
                    SetGreenLED(0)
                End If
                ' One bit-mode call per byte, so the pin states are applied in stream order.
                D2XX_Unit_NET.Set_USB_Device_Bit_Mode(BitBang, 0)


            Next

        End If

    End Function

    Public Function OutputVectorWithReadback(ByVal BitStream() As Byte, ByVal Size As Integer) As Integer

        Dim I As Integer
        Dim Poll As Integer

        ' Emptying both queues first means the bytes read back come only from this write.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_PURGE_RX Or D2XX_Unit_NET.FT_PURGE_TX)

        If FT_Description = "FT232R USB UART" Then

            Array.Copy(BitStream, FT_Out_Buffer, Size)

            D2XX_Unit_NET.Write_Data_Bytes(Size)

            ' wait for data to get transmitted

            For Poll = 0 To 10
                If ((D2XX_Unit_NET.FT_GetStatus(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_RxQ_Bytes, D2XX_Unit_NET.FT_TxQ_Bytes, D2XX_Unit_NET.FT_EventStatus) = 0) And (D2XX_Unit_NET.FT_TxQ_Bytes = 0)) Then Exit For
                D2XX_Unit_NET.Sleep(50)
            Next


            'read back data
            If D2XX_Unit_NET.Read_Data_Bytes(Size) = 0 Then
                OutputVectorWithReadback = 0
                Exit Function
            End If

            ' wait for the receive queue to empty
            For Poll = 0 To 10
                If ((D2XX_Unit_NET.FT_GetStatus(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_RxQ_Bytes, D2XX_Unit_NET.FT_TxQ_Bytes, D2XX_Unit_NET.FT_EventStatus) = 0) And (D2XX_Unit_NET.FT_RxQ_Bytes = 0)) Then
                    OutputVectorWithReadback = 0
                    Exit Function
                End If
                D2XX_Unit_NET.Sleep(50)
            Next

            OutputVectorWithReadback = -1

        End If

    End Function

    ''' <summary>
    ''' Reads the string from the left, weighting each character by 2^I. For "101", L is 2 and the
    ''' result is 4 + 0 + 1 = 5. An empty string returns 0, and a non-digit character makes CInt
    ''' throw.
    ''' </summary>
    Public Function Bin2Dec(ByVal Num As String) As Integer

        Dim I As Integer
        Dim L As Integer

        L = Len(Num) - 1

        For I = L To 0 Step -1

            Bin2Dec = IIf(CInt(Mid(Num, L + 1 - I, 1)) = "1", Bin2Dec + (2 ^ I), Bin2Dec)

        Next

    End Function


    Public Sub ClearBit(ByRef ByteT As Byte, ByVal Bit As Integer)
        ' Bit must be 0 to 7; 2^8 is 256, which does not fit in a Byte and throws on conversion.
        Dim bitMask As Byte = 2 ^ Bit

        ' clear the bit
        ByteT = ByteT And (Not bitMask)
        Exit Sub
    End Sub

    Public Sub SetBit(ByRef ByteT As Byte, ByVal Bit As Integer)
        Dim bitMask As Byte = 2 ^ Bit

        ' set bit
        ByteT = ByteT Or bitMask
        Exit Sub
    End Sub

    ''' <summary>
    ''' The green LED follows the device's RTS line. The call's status goes to FT_Status, and the
    ''' function returns 0.
    ''' </summary>
    Public Function SetGreenLED(ByVal High As Integer) As Integer

        If High = 1 Then
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetRts(D2XX_Unit_NET.FT_Handle)
        Else
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_ClrRts(D2XX_Unit_NET.FT_Handle)
        End If

    End Function

    ''' <summary>
    ''' The Long input is narrowed with CInt, which throws outside Integer range. Because the Do
    ''' loop always runs once, 0 gives "0". For 6, the remainders 0, 1, 1 are prepended to give
    ''' "110".
    ''' </summary>
    Public Function IntToBin(ByVal IntegerNumber As Long) As String
        Dim binstr As String = ""
        Dim remainder As Integer

        Dim num As Integer = CInt(IntegerNumber)

        Do
            remainder = num Mod 2
            binstr = CStr(remainder) & binstr
            num \= 2
        Loop While Not (num = 0)

        IntToBin = binstr

    End Function

    ''' <summary>
    ''' On success it returns the description plus CRLF; on failure it returns a message starting
    ''' with "Failure" in one of two casings.
    ''' </summary>
    Public Function OpenFTDI(Optional ByVal defaultDescription As String = "FT232R USB UART") As String

        Dim I As Integer
        Dim ii As Integer
        Dim DelaySize As Integer
        Dim LoopCount As Integer
        Dim DevCount As Integer

        LoopCount = 20
        DelaySize = 100

        CloseFTDI()

        Try

            ' wait for device to become active (up to two seconds)

            For I = 0 To LoopCount

                Try
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetNumberOfDevices(DevCount, vbNullChar, &H80000000)
                    ' This check comes before the status check, so reaching pass 19 without an
                    ' earlier Exit For returns the no-device message.
                    If (I = LoopCount - 1) Then
                        OpenFTDI = "Failure: no USB interfaces detected. Device Count = 0." & vbCrLf
                        Return OpenFTDI
                    End If
                    If D2XX_Unit_NET.FT_Status <> 0 Then
                        Application.DoEvents()
                        D2XX_Unit_NET.Sleep(DelaySize)
                    ElseIf DevCount = 0 Then
                        Application.DoEvents()
                        D2XX_Unit_NET.Sleep(DelaySize)
                    Else
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next

            Dim isFound As Boolean = False
            ' The body always ends in Exit Function, so at most one pass runs. If DevCount is
            ' zero, the loop is skipped and the message after it is returned.
            For ii = 0 To DevCount - 1
                If isFound Then
                    Exit For
                End If
                For I = 0 To LoopCount

                    Try

                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenByDescription(defaultDescription, _
                                                                                     D2XX_Unit_NET.FT_OPEN_BY_DESCRIPTION, _
                                                                                     D2XX_Unit_NET.FT_Handle)

                        If D2XX_Unit_NET.FT_Status <> 0 Then

                            D2XX_Unit_NET.FT_Description = ""

                            If (I = LoopCount - 1) Then
                                OpenFTDI = "FAILURE: No USB interface detected With the desired description. Error Code = " & D2XX_Unit_NET.FT_Status.ToString & vbCrLf
                                Exit Function
                            Else
                                Application.DoEvents()
                                D2XX_Unit_NET.Sleep(DelaySize)
                            End If
                        Else
                            ' Recording the description here is what lets OutputVector choose its
                            ' branch.
                            D2XX_Unit_NET.FT_Description = defaultDescription
                            Exit For
                        End If

                    Catch ex As Exception

                    End Try

                Next

                ' Purge receive and transmit buffers in the USB device

                For I = 0 To LoopCount

                    Try

                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_PURGE_RX Or D2XX_Unit_NET.FT_PURGE_TX)

                        If D2XX_Unit_NET.FT_Status <> 0 Then

                            If (I = LoopCount - 1) Then
                                ' The handle was opened, so it is closed before reporting the
                                ' purge failure.
                                OpenFTDI = "Failure: no USB interface detected with the desired FT_Description. Error Code = " & FT_Status.ToString & vbCrLf
                                CloseFTDI()
                                Exit Function
                            Else
                                Application.DoEvents()
                                D2XX_Unit_NET.Sleep(DelaySize)
                            End If
                        Else
                            Exit For
                        End If

                    Catch ex As Exception

                    End Try

                Next

                OpenFTDI = FT_Description & vbCrLf
                Exit Function

            Next

            OpenFTDI = "Failure: no USB interface detected with the desired FT_Description." & vbCrLf

        Catch

            OpenFTDI = "Failure: no USB interface detected with the desired FT_Description." & vbCrLf

        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string when the handle closed or none was open. After 51 failed FT_Close
    ''' attempts, 100 ms apart, it still zeroes the handle and returns an error message.
    ''' </summary>
    Public Function CloseFTDI() As String

        ' close USB-iSPI interface

        Dim I As Integer
        Dim DelaySize As Integer

        DelaySize = 100

        If D2XX_Unit_NET.FT_Handle <> 0 Then
            For I = 0 To 50

                Try

                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Close(D2XX_Unit_NET.FT_Handle)

                    If D2XX_Unit_NET.FT_Status = 0 Then
                        D2XX_Unit_NET.FT_Handle = 0
                        CloseFTDI = ""
                        Exit Function
                    Else
                        Application.DoEvents()
                        D2XX_Unit_NET.Sleep(DelaySize)
                    End If

                Catch ex As Exception

                End Try

            Next
            D2XX_Unit_NET.FT_Handle = 0
            CloseFTDI = "Failure: Communication error with FTDI FTD2XX.DLL"

        Else
            CloseFTDI = ""
        End If

    End Function

End Module
