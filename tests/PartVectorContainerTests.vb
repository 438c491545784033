''' <summary>
''' Writes small vector files to temporary files and checks what PartVectorContainer's loaders make
''' of them. Each row between braces becomes one output byte, built from the row's digits and the
''' pin order given on the //#O line.
''' </summary>
Public Class PartVectorContainerTests

    Private Shared Function VectorFile(ByVal ParamArray Lines() As String) As String
        Dim FileName As String = Path.GetTempFileName()
        File.WriteAllLines(FileName, Lines)
        Return FileName
    End Function

    <Fact>
    Sub LoadTestVectorV3FillsBothSetsInPinOrder()
        Dim Vectors As New PartVectorContainer
        ' ATT patterns go to the serial set and PATT ones to the parallel set; row 101 gives &H5
        ' and 011 gives &H6, so VIO, SEN and SCL sit on bits 0, 1 and 2.
        Assert.True(Vectors.LoadTestVectorV3(VectorFile("//#V3", "//#D Test part", "//#O VIO, SEN, SCL",
                                                        "MAIN_PAT #ATTx0 0", "{", "*101*", "*011*", "}",
                                                        "MAIN_PAT #PATTx0 0", "{", "*110*", "}")))
        Assert.Equal("3", Vectors.Version)
        ' The description keeps the text after //#D, leading space included, and ends it with a
        ' newline.
        Assert.Equal(" Test part" & vbNewLine, Vectors.Description)
        Assert.Equal(New String() {"VIO", "SEN", "SCL"}, Vectors.PinList)
        Assert.Equal(1, Vectors.NumPatternsSerial)
        Assert.Equal(1, Vectors.NumPatternsParallel)
        Assert.Equal("#ATTx0", Vectors.PatternsSerial(0).PatternName)
        Assert.Equal(2, Vectors.PatternsSerial(0).PatternSize)
        Assert.Equal(New Byte() {&H5, &H6}, Vectors.PatternsSerial(0).OutBuffer)
        Assert.Equal(New Byte() {&H3}, Vectors.PatternsParallel(0).OutBuffer)
    End Sub

    <Fact>
    Sub LoadTestVectorV4AndV5PutEveryPatternInTheSerialSet()
        For Each Version As String In {"4", "5"}
            Dim Vectors As New PartVectorContainer
            Dim FileName As String = VectorFile("//#V" & Version, "", "//#L table.csv", "//#O SDA, SCL",
                                                "MAIN_PAT #ATTx0 0", "{", "*10*", "}",
                                                "MAIN_PAT #PATTx1 0", "{", "*01*", "}")
            Assert.True(If(Version = "4", Vectors.LoadTestVectorV4(FileName), Vectors.LoadTestVectorV5(FileName)))
            Assert.Equal(Version, Vectors.Version)
            Assert.True(Vectors.LookupTableEnabled)
            Assert.Equal("table.csv", Vectors.LookupTableFilename)
            Assert.Equal(2, Vectors.NumPatternsSerial)
            Assert.Equal(0, Vectors.NumPatternsParallel)
            ' The dictionary is keyed by the whole header line and gives the pattern's index.
            Assert.Equal(1, Vectors.patternsSerialNameDict("MAIN_PAT #PATTx1 0"))
            ' Here row 10 gives &H80 and 01 gives &H4, so SDA is bit 7 and SCL is bit 2.
            Assert.Equal(New Byte() {&H80}, Vectors.PatternsSerial(0).OutBuffer)
            Assert.Equal(New Byte() {&H4}, Vectors.PatternsSerial(1).OutBuffer)
        Next
    End Sub

    <Fact>
    Sub PinOrderKeepsUnknownColumnsAndFailsTheLoadAtASharedBit()
        Dim Vectors As New PartVectorContainer
        Using WindowCloser()
            ' Columns of pins without a bit are kept but add nothing: row 1111 gives &H5 from VIO
            ' and SCL alone, and ABC keeps column 2.
            Assert.True(Vectors.LoadTestVectorV3(VectorFile("//#V3", "//#O VIO, XYZ, ABC, SCL", "MAIN_PAT #ATTx0 0", "{", "*1111*", "}")))
            Assert.Equal(New Byte() {&H5}, Vectors.PatternsSerial(0).OutBuffer)
            Assert.Equal(2, PIN_NAMES("ABC"))

            ' This pin list makes the load return False, and WindowCloser closes any window opened
            ' meanwhile.
            Assert.False(Vectors.LoadTestVectorV3(VectorFile("//#V3", "//#O VIO, CTS, LED, SCL")))
        End Using
        Assert.Equal(New String() {"COL0", "COL1"}, PIN_ORDER.Keys)
    End Sub

    <Fact>
    Sub LookupDrarozaToFtdiPinNameMapsKnownNamesOnly()
        Dim Vectors As New PartVectorContainer
        ' The name is trimmed before it is matched; an unknown name throws a plain Exception, the
        ' exact type that Assert.Throws requires.
        Assert.Equal("PIN_RI", Vectors.lookupDrarozaToFtdiPinName(" sda "))
        Assert.Throws(Of Exception)(Function() Vectors.lookupDrarozaToFtdiPinName("XYZ"))
    End Sub

End Class
