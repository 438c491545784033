''' <summary>
''' The program's start: with the four arguments A B C D that clHelp documents it programs pattern B
''' of part A's vector file and returns clHelp's exit code; with any other count it opens clHelp.
''' </summary>
Module Program

    <STAThread()> _
    Function Main(ByVal args() As String) As Integer

        If args.Length <> 4 Then
            Application.Run(New clHelp)
            Return 0
        End If

        Dim Part As String = args(0)
        Dim State As Integer
        Dim Serial As Boolean = (args(3) = "0")

        If args(3) <> "0" And args(3) <> "1" Then Return -3
        If args(2) <> "0" And args(2) <> "1" Then Return -6
        If Not Integer.TryParse(args(1), State) OrElse State < 0 OrElse State > 127 Then Return -5

        ' The part's vector file lies beside the program, and its "//#V" line names the loader.
        Dim FileName As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Part & ".vec")
        If Not IO.File.Exists(FileName) Then Return -4
        Dim Version As String = ""
        For Each line As String In IO.File.ReadLines(FileName)
            If line.Trim.StartsWith("//#V") Then
                Version = line.Trim.Substring(4).Trim
                Exit For
            End If
        Next

        Dim Vectors As New PartVectorContainer
        Dim Loaded As Boolean
        Select Case Version
            Case "3"
                Loaded = Vectors.LoadTestVectorV3(FileName)
            Case "4"
                Loaded = Vectors.LoadTestVectorV4(FileName)
            Case "5"
                Loaded = Vectors.LoadTestVectorV5(FileName)
        End Select
        If Not Loaded Then Return -4

        Dim Pattern As PartVectorContainer.TestVectors
        If Serial And State < Vectors.NumPatternsSerial Then
            Pattern = Vectors.PatternsSerial(State)
        ElseIf Not Serial And State < Vectors.NumPatternsParallel Then
            Pattern = Vectors.PatternsParallel(State)
        Else
            Return -4
        End If

        ' OpenFTDI swallows every exception, so a driver that cannot be loaded is found here first.
        Try
            FT_GetNumberOfDevices(0, vbNullChar, &H80000000)
        Catch ex As Exception
            Return -1
        End Try

        If OpenFTDI().ToUpper.StartsWith("FAILURE") AndAlso OpenFTDI("Peregrine USB-iSPI/MIPI").ToUpper.StartsWith("FAILURE") Then Return -2

        Dim Written As Integer = OutputVector(Pattern.OutBuffer, Pattern.PatternSize)
        CloseFTDI()
        If Written = -1 Then Return -7

        If args(2) = "1" Then
            MessageBox.Show("Part Number = " & Part & ", Attenuation State = " & State & ", " & _
                            If(Serial, "Serial", "Latched Parallel") & " programming", "DSA Evaluation Software")
        End If
        Return 0

    End Function

End Module
