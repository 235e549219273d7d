''' <summary>
''' Drives dlgCalculator end to end. The helper hooks Shown to type an entry, where Nothing keeps
''' the preloaded value, and press OK or Cancel, then returns what ShowCalculator gave. The cases
''' cover precedence, dropped thousands separators, and Cancel, a non-number or division by zero
''' keeping the old value.
''' </summary>
Public Class CalculatorTests

    ' Opens the calculator as the record editor does, types the entry and presses the button.
    Private Function Calculate(currentValue As String, entry As String, pressContinue As Boolean) As String
        Dim dlg As New dlgCalculator
        AddHandler dlg.Shown, Sub()
                                  If entry IsNot Nothing Then dlg.txtValue.Text = entry
                                  If pressContinue Then dlg.btnOK.PerformClick() Else dlg.btnCancel.PerformClick()
                              End Sub
        Return dlg.ShowCalculator(currentValue)
    End Function

    <Fact>
    Public Sub WorksOutAnExpression()
        Assert.Equal("14", Calculate("0", "2+3*4", True))
    End Sub

    <Fact>
    Public Sub DropsThousandsSeparators()
        Assert.Equal("1234", Calculate("1,234", Nothing, True))
        Assert.Equal("1300", Calculate("1,234", "1,200+100", True))
    End Sub

    <Fact>
    Public Sub CancelOrAnEntryThatIsNoNumberKeepsTheValue()
        Assert.Equal("1,234", Calculate("1,234", "99", False))
        Assert.Equal("42", Calculate("42", "abc", True))
        Assert.Equal("42", Calculate("42", "1/0", True))
    End Sub

End Class
