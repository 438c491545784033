''' <summary>
''' Runs Program.Main on part PE43704 against the adapter that Attach selects, checking the logged
''' write and the exit codes that clHelp documents.
''' </summary>
Public Class ProgramTests

    <Fact>
    Sub MainProgramsTheSerialPattern()
        Dim Log As String = Attach("FT232R USB UART")
        ' State 17, no message box, serial: the whole pattern goes out in one write between open
        ' and close.
        Assert.Equal(0, Program.Main({"PE43704", "17", "0", "0"}))
        Assert.Equal(New String() {"open FT232R USB UART", "purge 03",
                                   "write 00 80 84 00 04 00 04 00 04 80 84 00 04 00 04 02 00", "close"}, File.ReadAllLines(Log))
    End Sub

    <Fact>
    Sub MainProgramsTheLatchedParallelPattern()
        Dim Log As String = Attach("FT232R USB UART")
        Assert.Equal(0, Program.Main({"PE43704", "17", "0", "1"}))
        Assert.Contains("write 24 26 24", File.ReadAllLines(Log))
    End Sub

    <Fact>
    Sub MainWithTheInterfaceEndsWhenItIsClosed()
        Attach("FT232R USB UART")
        Using WindowCloser()
            ' WindowCloser closes the message box so that Main can return, and records the box's
            ' title.
            Assert.Equal(0, Program.Main({"PE43704", "17", "1", "0"}))
        End Using
        Assert.Equal("DSA Evaluation Software", Shown)
    End Sub

    <Fact>
    Sub MainReturnsClHelpsErrorCodes()
        Attach("FT232R USB UART")
        ' Each check fails before any device is opened, in Main's order: mode gives -3, interface
        ' flag -6, state -5, and a missing vector file -4.
        Assert.Equal(-3, Program.Main({"PE43704", "17", "0", "2"}))
        Assert.Equal(-6, Program.Main({"PE43704", "17", "2", "0"}))
        Assert.Equal(-5, Program.Main({"PE43704", "128", "0", "0"}))
        Assert.Equal(-4, Program.Main({"NOPART", "17", "0", "0"}))
        Attach("FT232R USB UART", Stall:=True)
        Assert.Equal(-7, Program.Main({"PE43704", "17", "0", "0"}))
        Attach("")
        Assert.Equal(-2, Program.Main({"PE43704", "17", "0", "0"}))
    End Sub

End Class
