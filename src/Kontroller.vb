''' <summary>The program's own text box.</summary>
Public Class GenelText
    Inherits TextBox
End Class

''' <summary>A text box that takes digits only, typed or pasted.</summary>
Public Class NumericText
    Inherits TextBox

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Dim Rakamlar As String = System.Text.RegularExpressions.Regex.Replace(Text, "\D", "")
        If Rakamlar <> Text Then
            Text = Rakamlar
            Exit Sub
        End If
        MyBase.OnTextChanged(e)
    End Sub
End Class

''' <summary>The program's own date picker.</summary>
Public Class OzelDateTimePicker
    Inherits DateTimePicker
End Class

''' <summary>The program's own combo box.</summary>
Public Class OzelCombobox
    Inherits ComboBox
End Class
