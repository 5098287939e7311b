Imports RenriTia.Examples.POFE.POFECommon

''' <summary>The rules of 004's Common module that its forms rest on.</summary>
Public Class CommonTests

    <Fact>
    Public Sub MonthNamesAndNumbersGoBothWays()
        ' GetMonthValue adds one to the name's index in Months, and GetMonthKey subtracts one, so
        ' "12" maps to the last entry.
        Assert.Equal("3", Common.GetMonthValue("March"))
        Assert.Equal("December", Common.GetMonthKey("12"))
    End Sub

    <Fact>
    Public Sub AComboPromptIsListedFirstUntilItIsRemoved()
        Dim combo As New ComboBox
        Common.FillInsuranceProviderCombo(combo, True)
        ' FillCombo selects index 0, which is the prompt whenever one is given.
        Assert.Equal("Select Insurance Provider", combo.Text)
        Common.RemoveComboItem(combo, "Select Insurance Provider")
        Assert.DoesNotContain("Select Insurance Provider", combo.Items.Cast(Of String)())
        ' Refilling first clears the items, so only the two dispensers remain.
        Common.FillDispenserID(combo)
        Assert.Equal({"A", "B"}, combo.Items.Cast(Of String)().ToArray())
    End Sub
End Class
