Imports ADSIMShared

Public Class SharedTests

    <Fact>
    Public Sub SigFigFormatRoundsToSignificantFigures()
        Assert.Equal("1230", General.SigFigFormat(3, 1234.5))
        Assert.Equal("0.0001235", General.SigFigFormat(4, 0.00012345))
        Assert.Equal("2.5", General.SigFigFormat(8, 2.5))
    End Sub

    <Fact>
    Public Sub CheckNameTakesALetterThenLettersDigitsOrUnderscores()
        Assert.Equal(General.CheckNameErrors.NameValid, General.CheckName("End_Step2"))
        Assert.NotEqual(General.CheckNameErrors.NameValid, General.CheckName(""))
        Assert.NotEqual(General.CheckNameErrors.NameValid, General.CheckName("2ndStep"))
        Assert.NotEqual(General.CheckNameErrors.NameValid, General.CheckName("_Step"))
        Assert.NotEqual(General.CheckNameErrors.NameValid, General.CheckName("End Step"))
        Assert.NotEqual(General.CheckNameErrors.NameValid, General.CheckName("[Undefined]"))
    End Sub

    <Fact>
    Public Sub VarStoreGroupsBySpecAndConvertsUnits()
        Dim oApp As Host.Application = Host.Application.Open(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.flowsheet"))
        Dim oStore As New AMVarStore
        oStore.ParseAMCollection(oApp.Simulation.Flowsheet.FindMatchingVariables("~"), Nothing)

        Assert.Contains("B1.P_feed", CType(oStore.SelectKeys("FIXED"), Object()))
        Assert.Contains("B1.P", CType(oStore.SelectKeys("FREE"), Object()))
        Assert.DoesNotContain("B1.P", CType(oStore.SelectKeys("FIXED"), Object()))
        Assert.Equal({"B1.Tw", "B2.Tw"}, CType(oStore.SelectKeys("INITIAL"), Object()))
        Assert.Equal(2, oStore.SelectGroup("RATEINITIAL").Count)
        Assert.Empty(CType(oStore.SelectKeys("NOSUCHSPEC"), Object()))

        ' Temperatures are kept in K: C is K less 273.15, F is 5/9 K with its own offset.
        Assert.Equal("K", oStore.GetBaseUOM("B1.T"))
        Assert.Equal(1, oStore.GetUOMMultiplier("B1.T", "C"), 9)
        Assert.Equal(273.15, oStore.GetUOMOffset("B1.T", "C"), 9)
        Assert.Equal(5 / 9, oStore.GetUOMMultiplier("B1.T", "F"), 9)
        Assert.Equal(255.3722222, oStore.GetUOMOffset("B1.T", "F"), 6)
        Assert.Equal(0.01, oStore.GetUOMMultiplier("B1.P", "kPa"), 12)
    End Sub

End Class
