' Reads test vector text files into named patterns of bytes, one byte per row, plus header
' metadata: version, protocol, description, pin order and an optional lookup table name. A loader
' walks the file line by line. Lines starting with //# set the metadata, and a pin order line
' rebuilds the shared pin tables PIN_NAMES, PIN_ORDER and PIN_VALS. Each MAIN_PAT block is decoded
' row by row through GetOutBuffer into a TestVectors entry. GetOutBuffer reads the shared tables
' at the moment each row is decoded, so the pin order line must come before the blocks it applies
' to. Any exception during a load is caught, shown in a message box and reported as a False
' result.
Option Explicit On

Friend Class PartVectorContainer
#Region "constructor"
    Public Sub New()
    End Sub
#End Region

#Region "Class Variables"

    ''' <summary>
    ''' Only the version 4 loader sets these, and it resets both at the start of each load. The
    ''' filename holds the text of every //#L line run together and trimmed.
    ''' </summary>
    Private _LookupTableEnabled As Boolean
    Private _LookupTableFilename As String

    ''' <summary>
    ''' Grows by one line per //#D tag, and per //#L tag in the version 4 loader. It is never
    ''' cleared, so a second load into the same instance appends to it.
    ''' </summary>
    Private _Description As String

    ''' <summary>
    ''' Maps each trimmed MAIN_PAT header line to its index in the serial patterns. Only the version
    ''' 4 loader fills it, and it is not cleared between loads, so the same header seen twice makes
    ''' Add throw and the load fail.
    ''' </summary>
    Public patternsSerialNameDict As New Dictionary(Of String, Integer)
    Public patternsParallelNameDict As New Dictionary(Of String, Integer)


    ''' <summary>
    ''' These hold the true number of loaded patterns. Once any pattern is loaded, the matching
    ''' array has one more slot than this, left empty at the end, so loops should be bounded by
    ''' these counts rather than by the array length.
    ''' </summary>
    Private _NumPatternsParallel As Integer
    Private _NumPatternsSerial As Integer

    Private _PartName As String


    Public SortedCapacitanceList() As Integer

    ''' <summary>
    ''' _Pins holds the trimmed names from the //#O line and _PinsPretty those from the //#P line.
    ''' Each is resized to exactly the item count of the latest such line.
    ''' </summary>
    Public _Pins() As String
    Public _PinsPretty() As String
    Private _Version As String
    Private _Protocol As String
    Public _TestIndexList() As Integer

    Private _PatternsSerial() As TestVectors
    Private _PatternsParallel() As TestVectors

#End Region

#Region "properties"
    Public Property LookupTableEnabled() As Boolean
        Get
            Return _LookupTableEnabled
        End Get
        Set(ByVal value As Boolean)
            _LookupTableEnabled = value
        End Set
    End Property

    Public Property LookupTableFilename() As String
        Get
            Return _LookupTableFilename
        End Get
        Set(ByVal value As String)
            _LookupTableFilename = value
        End Set
    End Property

    Default Public ReadOnly Property TestPatterns(ByVal Index As Integer) As Integer
        Get
            Return _TestIndexList(Index)
        End Get
    End Property
    Public ReadOnly Property PinList() As String()
        Get
            Return _Pins
        End Get
    End Property
    Public ReadOnly Property PinList(ByVal Index As Integer) As String
        Get
            Return _Pins(Index)
        End Get
    End Property
    Public ReadOnly Property PinListPretty() As String()
        Get
            Return _PinsPretty
        End Get
    End Property
    Public ReadOnly Property PinListPretty(ByVal Index As Integer) As String
        Get
            Return _PinsPretty(Index)
        End Get
    End Property
    Public ReadOnly Property PatternsParallel(ByVal Index As Integer) As TestVectors
        Get
            Return _PatternsParallel(Index)
        End Get
    End Property
    Public ReadOnly Property PatternsSerial(ByVal Index As Integer) As TestVectors
        Get
            Return _PatternsSerial(Index)
        End Get

    End Property
    Public ReadOnly Property Protocol() As String
        Get
            Return _Protocol
        End Get
    End Property
    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property
    Public ReadOnly Property NumPatternsParallel() As Integer
        Get
            Return _NumPatternsParallel
        End Get
    End Property
    Public ReadOnly Property NumPatternsSerial() As Integer
        Get
            Return _NumPatternsSerial
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Version 3 format. Tags must start in column one with exact case. Headers beginning MAIN_PAT
    ''' #PATTx go to the parallel list and MAIN_PAT #ATTx to the serial list, and other lines
    ''' outside a block are ignored. Returns True after reading to the end of file. On any exception
    ''' the reader is closed, a message is shown and the function falls through to its default
    ''' result of False.
    ''' </summary>
    Public Function LoadTestVectorV3(ByVal FileName As String) As Boolean
        Dim tr As System.IO.TextReader = Nothing
        Try
            tr = New System.IO.StreamReader(FileName)
            Dim line As String
            Dim patternEncoded As String
            Dim items() As String
            Dim i As Integer

            Dim patternStart As Integer
            Dim patternEnd As Integer
            Do
                line = tr.ReadLine
                If line Is Nothing Then Exit Do

                If Left(line, 4) = "//#V" Then
                    _Version = Right(line, Len(line) - 4)
                End If
                If Left(line, 4) = "//#C" Then
                    ' Drops the tag and the one character after it, so "//#C ABC" gives "ABC". The
                    ' version and description tags keep that character.
                    _Protocol = Right(line, Len(line) - 5)
                End If
                If Left(line, 4) = "//#D" Then
                    _Description = _Description + Right(line, Len(line) - 4) + vbNewLine
                End If


                If Left(line, 4) = "//#O" Then
                    ' Items must be separated by a comma and a space; names joined by a bare comma
                    ' stay together as one item. Example: "//#O VIO, SCL" gives the pins VIO and
                    ' SCL.
                    items = Split(Right(line, Len(line) - 4), ", ")
                    ReDim Preserve _Pins(UBound(items))
                    For i = 0 To UBound(items)
                        _Pins(i) = items(i).Trim
                    Next
                    ' parseBitOrder gets the whole line and strips the tag itself. A False result
                    ' is turned into an exception so the Catch ends the load.
                    If Not parseBitOrder(line) Then Throw New Exception("Pin order not parsed")
                End If

                If Left(line, 4) = "//#P" Then
                    items = Split(Right(line, Len(line) - 4), ", ")
                    ReDim Preserve _PinsPretty(UBound(items))
                    For i = 0 To UBound(items)
                        _PinsPretty(i) = items(i).Trim
                    Next
                End If

                If Left(line, 15) = "MAIN_PAT #PATTx" Then
                    items = Split(line, " ")
                    ' Grows the array to upper bound count+1 before filling slot count. With no
                    ' patterns yet, the first header makes slots 0 and 1 and fills 0; the next
                    ' makes 0 to 2 and fills 1, always leaving the last slot empty.
                    ReDim Preserve _PatternsParallel(NumPatternsParallel + 1)

                    ' The name is the second space-separated token of the header, so a header with
                    ' no space makes items(1) throw.
                    _PatternsParallel(NumPatternsParallel).PatternName = items(1).Trim
                    line = tr.ReadLine 'eat the rest of the first line in the pattern: "MAIN_PAT #PATTX 0 {"
                    ' The opening brace is expected on the line after the header. If that line
                    ' lacks it, the pattern is still counted with no rows, and the row lines that
                    ' follow are skipped by the outer loop because they match no tag.
                    If InStr(line, "{") > 0 Then   'scan to see if there is an open curly bracket
                        ' Any line containing "}" ends the block, even if it also carries
                        ' asterisks, so such a line is never decoded as a row.
                        Do
                            line = tr.ReadLine
                            'if we get a closed bracket
                            If (InStr(line, "}") > 0) Then
                                Exit Do
                            End If

                            ' A row with fewer than two asterisks makes Mid or GetOutBuffer throw.
                            ' The Catch then ends the whole load.
                            patternStart = InStr(line, "*")
                            patternEnd = InStrRev(line, "*")
                            ' Keeps the span from the first to the last asterisk inclusive, so "
                            ' *0101*  " gives "*0101*"; GetOutBuffer strips the asterisks again.
                            patternEncoded = Mid(line, patternStart, patternEnd - patternStart + 1)
                            'Build the composite vector 15 values of port and serial data in each ram address
                            'The pattern is encoded in binary from the previous call of parsePattern.
                            ReDim Preserve _PatternsParallel(NumPatternsParallel).OutBuffer(_PatternsParallel(NumPatternsParallel).PatternSize)
                            ' OutBuffer was just grown to upper bound PatternSize, the new byte
                            ' goes there, and PatternSize is incremented after. After r rows, both
                            ' the OutBuffer length and PatternSize equal r.
                            _PatternsParallel(NumPatternsParallel).OutBuffer(_PatternsParallel(NumPatternsParallel).PatternSize) = GetOutBuffer(patternEncoded)
                            _PatternsParallel(NumPatternsParallel).PatternSize += 1

                        Loop
                    End If
                    ' Counted only after the block is read, because the loop above indexes the
                    ' current pattern by this count.
                    _NumPatternsParallel += 1
                ElseIf Left(line, 14) = "MAIN_PAT #ATTx" Then
                    items = Split(line, " ")
                    ' Same slot growing and row decoding as the parallel branch, applied to the
                    ' serial list; the asterisk rules above hold here too.
                    ReDim Preserve _PatternsSerial(NumPatternsSerial + 1)

                    _PatternsSerial(NumPatternsSerial).PatternName = items(1).Trim
                    line = tr.ReadLine 'eat the rest of the first line in the pattern: "MAIN_PAT #PATTX 0 {"
                    If InStr(line, "{") > 0 Then   'scan to see if there is an open curly bracket
                        Do
                            line = tr.ReadLine
                            'if we get a closed bracket
                            If (InStr(line, "}") > 0) Then
                                Exit Do
                            End If

                            patternStart = InStr(line, "*")
                            patternEnd = InStrRev(line, "*")
                            patternEncoded = Mid(line, patternStart, patternEnd - patternStart + 1)
                            'Build the composite vector 15 values of port and serial data in each ram address
                            'The pattern is encoded in binary from the previous call of parsePattern.
                            ReDim Preserve _PatternsSerial(NumPatternsSerial).OutBuffer(_PatternsSerial(NumPatternsSerial).PatternSize)
                            _PatternsSerial(NumPatternsSerial).OutBuffer(_PatternsSerial(NumPatternsSerial).PatternSize) = GetOutBuffer(patternEncoded)
                            _PatternsSerial(NumPatternsSerial).PatternSize += 1

                        Loop
                    End If
                    _NumPatternsSerial += 1
                End If
            Loop
            tr.Close()
            Return True
        Catch ex As Exception
            If tr IsNot Nothing Then tr.Close()
            MsgBox("Unable to process Test Vector file. Possibly malformed or wrong file version.")
        End Try

    End Function


    ''' <summary>
    ''' Version 4 format. Blank lines and bare // lines are skipped, and the version tag is matched
    ''' without regard to case or leading spaces. The other tags still need column one and exact
    ''' case. Every MAIN_PAT # header, in any case, goes to the serial list and is also recorded in
    ''' patternsSerialNameDict. Loaded patterns, counts and description are added to what the
    ''' instance already holds. Result and failure handling match the version 3 loader.
    ''' </summary>
    Public Function LoadTestVectorV4(ByVal FileName As String) As Boolean
        Dim tr As System.IO.TextReader = Nothing
        Try
            ' Reset first so that a file without //#L lines leaves the lookup table disabled.
            _LookupTableEnabled = False
            _LookupTableFilename = ""
            tr = New System.IO.StreamReader(FileName)
            Dim line As String

            Dim patternEncoded As String
            Dim items() As String
            Dim i As Integer

            Dim patternStart As Integer
            Dim patternEnd As Integer
            Do
                line = tr.ReadLine
                'new stuff added Feb 13, 2014
                If line Is Nothing Then
                    Exit Do
                End If

                ' The comparison is made after trimming, so lines of only whitespace, and // with
                ' surrounding spaces, are skipped as well.
                If (line.ToUpper.Trim = "//") Or (line.ToUpper.Trim = "") Then
                    Continue Do
                End If
                'new stuff added Feb 13, 2014

                If line.ToUpper.TrimStart.StartsWith("//#V") Then
                    ' This takes the rest of the line after the tag, trimmed.
                    _Version = line.Substring(line.ToUpper.IndexOf("//#V") + 4).Trim
                ElseIf Left(line, 4) = "//#C" Then
                    ' Takes the text after the tag, trimmed, so "//#C ABC" gives "ABC" without the
                    ' fixed one-character drop of version 3.
                    _Protocol = line.Substring(line.IndexOf("//#C") + 4, line.Length - 4).Trim
                ElseIf Left(line, 4) = "//#D" Then
                    _Description = _Description + line.Substring(line.IndexOf("//#D") + 4, line.Length - 4).Trim + vbNewLine
                Else
                    ' Each //#L line's text is appended, and the whole value is trimmed again,
                    ' which removes the line break just added. So "//#L a" followed by "//#L b"
                    ' gives "a b". The same text also goes into the description.
                    If Left(line, 4) = "//#L" Then
                        _LookupTableEnabled = True
                        _LookupTableFilename = _LookupTableFilename + Right(line, Len(line) - 4) + vbNewLine
                        _LookupTableFilename = _LookupTableFilename.Trim
                        _Description = _Description + Right(line, Len(line) - 4) + vbNewLine
                    End If

                    If Left(line, 4) = "//#O" Then
                        items = Split(Right(line, Len(line) - 4), ", ")
                        ReDim Preserve _Pins(UBound(items))
                        For i = 0 To UBound(items)
                            _Pins(i) = items(i).Trim
                        Next
                        ' Each //#O line clears and rebuilds the shared pin tables. Rows decoded
                        ' after it use the new mapping, while rows already stored keep the bytes
                        ' they were given.
                        If Not parseBitOrder(line) Then Throw New Exception("Pin order not parsed")
                    End If

                    If Left(line, 4) = "//#P" Then
                        items = Split(Right(line, Len(line) - 4), ", ")
                        ReDim Preserve _PinsPretty(UBound(items))
                        For i = 0 To UBound(items)
                            _PinsPretty(i) = items(i).Trim
                        Next
                    End If

                    ' Matched after uppercasing and trimming leading spaces, so every MAIN_PAT #
                    ' header, whatever follows the #, lands in the serial list.
                    If line.ToUpper.TrimStart.StartsWith("MAIN_PAT #") Then
                        items = Split(line, " ")
                        ReDim Preserve _PatternsSerial(NumPatternsSerial + 1)
                        ' Keyed by the trimmed header line, with the index the pattern is about to
                        ' occupy as its value.
                        patternsSerialNameDict.Add(line.Trim, NumPatternsSerial)
                        _PatternsSerial(NumPatternsSerial).PatternName = items(1).Trim
                        ' If the file ends here or inside the block, ReadLine returns Nothing and
                        ' the Contains tests below throw, which ends the load.
                        line = tr.ReadLine 'eat the rest of the first line in the pattern: "MAIN_PAT #PATTX 0 {"

                        ' modified to use the contains functions 6/3
                        If line.Contains("{") Then   'scan to see if there is an open curly bracket
                            Do
                                line = tr.ReadLine

                                'if we get a closed bracket
                                If (line.Contains("}")) Then
                                    Exit Do
                                End If

                                ' Same row decoding as version 3: a row needs at least two
                                ' asterisks, otherwise Mid or GetOutBuffer throws and the load
                                ' fails.
                                patternStart = InStr(line, "*")
                                patternEnd = InStrRev(line, "*")
                                patternEncoded = Mid(line, patternStart, patternEnd - patternStart + 1)
                                'Build the composite vector 15 values of port and serial data in each ram address
                                'The pattern is encoded in binary from the previous call of parsePattern.
                                ReDim Preserve _PatternsSerial(NumPatternsSerial).OutBuffer(_PatternsSerial(NumPatternsSerial).PatternSize)
                                _PatternsSerial(NumPatternsSerial).OutBuffer(_PatternsSerial(NumPatternsSerial).PatternSize) = GetOutBuffer(patternEncoded)
                                _PatternsSerial(NumPatternsSerial).PatternSize += 1

                            Loop
                        End If
                        _NumPatternsSerial += 1

                    End If
                End If
            Loop
            tr.Close()
            Return True
        Catch ex As Exception
            If tr IsNot Nothing Then tr.Close()
            MsgBox("Unable to process Test Vector file. Possibly malformed or wrong file version.")
        End Try

    End Function

    Public Function LoadTestVectorV5(ByVal FileName As String) As Boolean
        ' The version 5 format is read exactly as version 4.
        Return LoadTestVectorV4(FileName)
    End Function

    ''' <summary>
    ''' One loaded pattern: its name from the header, one byte per row in OutBuffer, and PatternSize
    ''' as the number of rows filled.
    ''' </summary>
    Structure TestVectors
        Dim OutBuffer() As Byte
        Dim PatternName As String
        Dim PatternSize As Integer
    End Structure

    ''' <summary>
    ''' Turns one row into a byte by ORing together the PIN_ORDER value of each column whose bit is
    ''' "1". The bits are the characters strictly between the first and last asterisk, and the
    ''' character at position j stands for column COL(j-1). Characters other than "1", and columns
    ''' missing from PIN_ORDER, add nothing. Example with pin order "VIO, SCL, FOO": "*110*" ORs the
    ''' values for COL0 and COL1, which are PIN_TX and PIN_RTS.
    ''' </summary>
    Private Function GetOutBuffer(ByVal HorizontalPattern As String) As Byte
        Dim patternBits As String
        Dim patternStart As Integer
        Dim patternEnd As Integer
        patternStart = InStr(HorizontalPattern, "*")
        patternEnd = InStrRev(HorizontalPattern, "*")
        patternBits = Mid(HorizontalPattern, patternStart + 1, patternEnd - patternStart - 1)
        Dim j As Integer
        Dim colName As String
        ' Starts from zero, so a row of all zeros, or with nothing between the asterisks, yields
        ' 0.
        GetOutBuffer = &H0
        For j = 1 To Len(patternBits)
            If Mid(patternBits, j, 1) = "1" Then
                colName = "COL" & (j - 1).ToString
                If PeregrineFunctions.PIN_ORDER.ContainsKey(colName) Then
                    'GetOutBuffer Or = GOES LIKE x= x Or
                    GetOutBuffer = GetOutBuffer Or PeregrineFunctions.PIN_ORDER.Item(colName)
                End If
            End If
        Next
        Return GetOutBuffer
    End Function
    ''' <summary>
    ''' Rebuilds the three shared tables column by column from a pin order line. PIN_NAMES maps a
    ''' pin key to its column number, PIN_ORDER maps the column name COLn to the pin's value, and
    ''' PIN_VALS maps the pin key to that same value. Known names map to fixed PIN_ constants; any
    ''' other name is keyed by itself and given PIN_NONE. Example: "//#O VIO, SCL, FOO" gives COL0
    ''' to PIN_TX, COL1 to PIN_RTS and COL2 to PIN_NONE, with FOO at column 2.
    ''' </summary>
    Private Function parseBitOrder(ByVal bitOrder As String) As Boolean
        Dim items() As String
        ' The caller passes the whole line, so the four tag characters are dropped here. Items are
        ' split on comma and space, the same way as for _Pins.
        items = Split(Right(bitOrder, Len(bitOrder) - 4), ", ")
        Dim colCount As Integer = -1

        Dim colName As String
        ' Cleared before filling so that names from an earlier pin order line cannot remain.
        PeregrineFunctions.PIN_NAMES.Clear()
        PeregrineFunctions.PIN_ORDER.Clear()
        PeregrineFunctions.PIN_VALS.Clear()

        ' Dictionary.Add throws on a repeated key. CTS and LED both add "PIN_CTS", so a list with
        ' both, or with a name twice, throws here. The method then returns False with the tables
        ' holding only the columns before the failing name, and the loader ends the load.
        Try
            ' Loop through each pin name to build the names and order dictionary
            For Each pinName As String In items
                ' Uppercased and trimmed so the Select Case matches whatever the case or spacing;
                ' unknown names are stored in this uppercased form.
                pinName = pinName.ToUpper.Trim
                ' Starts at -1 and is incremented first, so the first pin is column 0, matching
                ' GetOutBuffer's COL(j-1).
                colCount += 1
                colName = "COL" & colCount.ToString

                Select Case pinName
                    Case "VIO"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_TX", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_TX)
                        PeregrineFunctions.PIN_VALS.Add("PIN_TX", PeregrineFunctions.PIN_TX)
                    Case "SEN"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_RX", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_RX)
                        PeregrineFunctions.PIN_VALS.Add("PIN_RX", PeregrineFunctions.PIN_RX)
                    Case "SCL"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_RTS", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_RTS)
                        PeregrineFunctions.PIN_VALS.Add("PIN_RTS", PeregrineFunctions.PIN_RTS)
                    Case "CTS"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_CTS", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_CTS)
                        PeregrineFunctions.PIN_VALS.Add("PIN_CTS", PeregrineFunctions.PIN_CTS)
                    Case "LED"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_CTS", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_CTS)
                        PeregrineFunctions.PIN_VALS.Add("PIN_CTS", PeregrineFunctions.PIN_CTS)
                    Case "SEN2"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_DTR", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_DTR)
                        PeregrineFunctions.PIN_VALS.Add("PIN_DTR", PeregrineFunctions.PIN_DTR)
                    Case "SEN3"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_DSR", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_DSR)
                        PeregrineFunctions.PIN_VALS.Add("PIN_DSR", PeregrineFunctions.PIN_DSR)
                    Case "DCD"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_DCD", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_DCD)
                        PeregrineFunctions.PIN_VALS.Add("PIN_DCD", PeregrineFunctions.PIN_DCD)
                    Case "SDA"
                        PeregrineFunctions.PIN_NAMES.Add("PIN_RI", colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_RI)
                        PeregrineFunctions.PIN_VALS.Add("PIN_RI", PeregrineFunctions.PIN_RI)
                    Case Else
                        PeregrineFunctions.PIN_NAMES.Add(pinName, colCount)
                        PeregrineFunctions.PIN_ORDER.Add(colName,
                                              PeregrineFunctions.PIN_NONE)
                        PeregrineFunctions.PIN_VALS.Add(pinName, PeregrineFunctions.PIN_NONE)
                End Select
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the same pin key that parseBitOrder uses for a name, with the same trimmed,
    ''' case-insensitive match, so the two lists must change together. Unlike parseBitOrder, an
    ''' unknown name throws here instead of mapping to PIN_NONE. The argument is passed by reference
    ''' but not changed.
    ''' </summary>
    Public Function lookupDrarozaToFtdiPinName(ByRef drarozaName As String) As String
        Select Case drarozaName.ToUpper.Trim
            Case "VIO"
                Return "PIN_TX"
            Case "SEN"
                Return "PIN_RX"
            Case "SCL"
                Return "PIN_RTS"
            Case "CTS"
                Return "PIN_CTS"
            Case "LED"
                Return "PIN_CTS"
            Case "SEN2"
                Return "PIN_DTR"
            Case "SEN3"
                Return "PIN_DSR"
            Case "DCD"
                Return "PIN_DCD"
            Case "SDA"
                Return "PIN_RI"
            Case Else
                Throw New Exception("draroZa Corp Pin Name not found")
        End Select
    End Function

End Class
