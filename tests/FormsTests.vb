''' <summary>
''' Shows real forms and checks that a CustomButton given a left click leaves focus on the text box,
''' and that clHelp opens with its title and its error-code text.
''' </summary>
Public Class FormsTests

    <Fact>
    Sub CustomButtonDoesNotTakeFocus()
        Using Form As New Form, Other As New TextBox, Button As New CustomButton
            Form.Controls.Add(Other)
            Form.Controls.Add(Button)
            Form.Show()
            Other.Focus()
            ' A left click, as the window system delivers it.
            Dim Click As Message = Message.Create(Button.Handle, &H201, New IntPtr(1), New IntPtr(&H50005))
            ' WndProc is protected, so reflection hands the message to the button as if the window
            ' system had sent it.
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Button, New Object() {Click})
            Assert.False(Button.Focused)
        End Using
    End Sub

    <Fact>
    Sub ClHelpOpensWithItsText()
        Using Help As New clHelp
            Help.Show()
            Assert.Equal("Command Line Help", Help.Text)
            Assert.Contains("-7  =  Device Program Error", Help.TextBox1.Text)
        End Using
    End Sub

End Class
