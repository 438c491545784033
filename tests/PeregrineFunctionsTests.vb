''' <summary>
''' Checks PeregrineFunctions' bit helpers and its device calls, with Attach choosing which adapter
''' description is present and naming the log of driver calls that each test reads back.
''' </summary>
Public Class PeregrineFunctionsTests

    <Fact>
    Sub BitHelpersConvertAndMask()
        Assert.Equal(5, Bin2Dec("101"))
        Assert.Equal(0, Bin2Dec(""))
        Assert.Equal("110", IntToBin(6))
        Assert.Equal("0", IntToBin(0))
        Dim b As Byte = &HF0
        ' Bit 0 is the least significant and the byte is changed in place: SetBit 3 turns &HF0
        ' into &HF8, and ClearBit 7 then gives &H78.
        SetBit(b, 3)
        Assert.Equal(CByte(&HF8), b)
        ClearBit(b, 7)
        Assert.Equal(CByte(&H78), b)
    End Sub

    <Fact>
    Sub OpenFTDIFindsOnlyTheAttachedAdapter()
        Dim Log As String = Attach("FT232R USB UART")
        Assert.Equal("FT232R USB UART" & vbCrLf, OpenFTDI())
        Assert.Equal("", CloseFTDI())
        ' Only the attached description opens, so no second open is logged; purge 03 clears both
        ' queues, FT_PURGE_RX Or FT_PURGE_TX.
        Assert.StartsWith("FAILURE", OpenFTDI("Peregrine USB-iSPI/MIPI"))
        Assert.Equal(New String() {"open FT232R USB UART", "purge 03", "close"}, File.ReadAllLines(Log))
        Attach("")
        ' With no adapter attached, opening fails, yet closing still returns an empty string.
        Assert.StartsWith("Failure: no USB interfaces detected", OpenFTDI())
        Assert.Equal("", CloseFTDI())
    End Sub

    <Fact>
    Sub OutputVectorWritesThePatternToTheFT232R()
        Dim Log As String = Attach("FT232R USB UART")
        OpenFTDI()
        Assert.Equal(0, OutputVector(New Byte() {&H3, &H85}, 2))
        Assert.Contains("write 03 85", File.ReadAllLines(Log))
        Attach("FT232R USB UART", Stall:=True)
        Assert.Equal(-1, OutputVector(New Byte() {&H1}, 1))
        CloseFTDI()
    End Sub

    <Fact>
    Sub OutputVectorDrivesThePeregrineBitsAndGreenLED()
        Dim Log As String = Attach("Peregrine USB-iSPI/MIPI")
        OpenFTDI("Peregrine USB-iSPI/MIPI")
        ' On the Peregrine adapter each byte is logged as an RTS call followed by a bit-mode call,
        ' never as a write.
        OutputVector(New Byte() {PIN_RTS, PIN_RI Or PIN_CTS, PIN_RX Or PIN_TX}, 3)
        CloseFTDI()
        Assert.Equal(New String() {"open Peregrine USB-iSPI/MIPI", "purge 03",
                                   "rts 0", "bitmode F2 00", "rts 1", "bitmode F1 00", "rts 0", "bitmode F4 00",
                                   "close"}, File.ReadAllLines(Log))
    End Sub

    <Fact>
    Sub OutputVectorWithReadbackReadsTheBytesWritten()
        Attach("FT232R USB UART")
        OpenFTDI()
        Assert.Equal(0, OutputVectorWithReadback(New Byte() {&H12, &H34, &H56}, 3))
        CloseFTDI()
        ' The readback leaves the three written bytes in FT_In_Buffer.
        Assert.Equal(New Byte() {&H12, &H34, &H56}, D2XX_Unit_NET.FT_In_Buffer.Take(3))
    End Sub

    <Fact>
    Sub SetLEDWritesOnAndOff()
        Dim Log As String = Attach("FT232R USB UART")
        OpenFTDI()
        SetLED(True)
        SetLED(False)
        CloseFTDI()
        ' Only write lines are compared: on writes &H08 and off writes &H00.
        Assert.Equal(New String() {"write 08", "write 00"}, File.ReadAllLines(Log).Where(Function(l) l.StartsWith("write")))
    End Sub

End Class
