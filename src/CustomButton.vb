''' <summary>
''' Button whose constructor clears the Selectable style, so clicking it does not take focus.
''' </summary>
Public Class CustomButton : Inherits Button
    Sub New()
        MyBase.New()
        MyBase.SetStyle(ControlStyles.Selectable, False)
    End Sub
End Class
