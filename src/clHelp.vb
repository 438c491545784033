''' <summary>
''' Help form that, when loaded, fills TextBox1 with fixed usage text for running the program from
''' the command line. The text covers the four positional arguments and their allowed values, the
''' default install folders, a worked invocation, operating notes and the program's exit codes. The
''' Load handler is the only logic here: it builds one string and assigns it, replacing anything
''' already in the box. No state is shared, and no call order is needed beyond the form's own Load
''' event.
''' </summary>
Public Class clHelp

    ''' <summary>
    ''' Runs on the form's Load event and assigns the whole text in one step, joined with + and
    ''' line-continuation underscores. Each vbCrLf ends a line, and a doubled vbCrLf leaves a blank
    ''' line between sections. A doubled quote inside a literal prints one quote, so the executable
    ''' path appears quoted because it contains spaces. Nothing here reads or checks the argument
    ''' order, the 0 to 127 range or the exit codes 0 to -7, so this text does not change when they
    ''' do and must be edited by hand to stay accurate.
    ''' </summary>
    Sub clHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This routine sets the text for the help routine.

        TextBox1.Text = "This software can be run from the command line. " + vbCrLf + vbCrLf + _
                        "The syntax is: " + """DSA Evaluation Software.exe"" A B C D (no commas)" + vbCrLf + _
                        "A = Full part number. It should be formatted like this: PE43704" + vbCrLf + _
                        "B = Attenuation state. It should be a whole number between 0 - 127." + vbCrLf + _
                        "       0 - 127 = Corresponding state on the slider." + vbCrLf + _
                        "C = This bit controls the graphical user interface: 0 = No Interface, 1 = Interface will open to the state that the device was programmed to." + vbCrLf + _
                        "      (This is helpful to verify that you are sending the correct programming syntax, you must close the interface to send the next command)" + vbCrLf + _
                        "D = This bit controls the DSA programming interface: 0 = Serial, 1 = Latched Parallel" + vbCrLf + vbCrLf + _
                        "If the software is installed on a 32-bit Operating System, the default directory is:" + vbCrLf + _
                        "       C:\Program Files\draroZa Corporation\DSA Evaluation Software\DSA Evaluation Software.exe" + vbCrLf + _
                        "If the software is installed on a 64-bit Operating System, the default directory is:" + vbCrLf + _
                        "       C:\Program Files (x86)\draroZa Corporation\DSA Evaluation Software\DSA Evaluation Software.exe" + vbCrLf + vbCrLf + _
                        "The following examples assume the software is installed in the default directory on a 64-bit machine:" + vbCrLf + _
                        """C:\Program Files (x86)\draroZa Corporation\DSA Evaluation Software\DSA Evaluation Software.exe"" PE43704 17 0 0" + vbCrLf + _
                        "       -will program: Part Number = PE43704, Attenuation State = 17, Attenuation Value = 4.25 dB with the GUI minimized and serial programming" + vbCrLf + _
                        "Important Notes:" + vbCrLf + _
                        "1. If the software is not installed in the default directory, adjust the path accordingly in the command line argument." + vbCrLf + _
                        "2. Close the DSA Evaluation Software before attempting to program the DSA via the command line interface. " + vbCrLf + _
                        "   If the Evaluation Software remains open, the DSA will not be programmed correctly via the command line." + vbCrLf + _
                        "3. Match the Parallel/Serial (P/S) select switch switch on the EVB with the command line programming interface choice. " + vbCrLf + _
                        "4. Program exit codes:" + vbCrLf + _
                        "     0  =  Success" + vbCrLf + _
                        "    -1  =  FTD2XX.DLL Load Error" + vbCrLf + _
                        "    -2  =  USB Interface Board Open Error" + vbCrLf + _
                        "    -3  =  Invalid Programming Interface Selected" + vbCrLf + _
                        "    -4  =  Invalid Vector File" + vbCrLf + _
                        "    -5  =  DSA Attenuation State Out of Range" + vbCrLf + _
                        "    -6  =  Invalid Display State" + vbCrLf + _
                        "    -7  =  Device Program Error" + vbCrLf
    End Sub


End Class
