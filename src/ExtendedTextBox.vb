''' <summary>
''' A TextBox whose text is selected in full on entering it when AutoSelect is True.
''' </summary>
Public Class ExtendedTextBox
    Inherits TextBox

    Public Property AutoSelect As Boolean

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        If AutoSelect Then SelectAll()
    End Sub

End Class
