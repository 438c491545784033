<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the D2XX stand-in (stubs/ftd2xx) at an adapter and a fresh log for one test, and
''' closes the windows that a test opens.
''' </summary>
Module Adapter

    ' The C library's own setenv, since .NET removes a variable that is set to an empty string.
    Private Declare Function setenv Lib "libc" (ByVal name As String, ByVal value As String, ByVal overwrite As Integer) As Integer

    Function Attach(ByVal Description As String, Optional ByVal Stall As Boolean = False) As String
        Dim Log As String = Path.GetTempFileName()
        setenv("FTD2XX_DEVICE", Description, 1)
        setenv("FTD2XX_LOG", Log, 1)
        setenv("FTD2XX_STALL", If(Stall, "1", "0"), 1)
        Return Log
    End Function

    ' The title of the last window that WindowCloser closed.
    Public Shown As String

    ' A timer that closes each window, such as a message box, that opens while it runs.
    Function WindowCloser() As Timer
        Shown = Nothing
        Dim Closer As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler Closer.Tick, Sub()
                                    If Application.OpenForms.Count = 0 Then Exit Sub
                                    Shown = Application.OpenForms(0).Text
                                    Application.OpenForms(0).Close()
                                End Sub
        Return Closer
    End Function

End Module
