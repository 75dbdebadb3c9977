''' <summary>
''' The licence always refuses here, so these start behind it, where the program goes once it holds.
''' </summary>
Public Class CalculationTests

    ''' <summary>
    ''' Each "NAME=value" becomes a parameter named by the text before the first "=" and valued by
    ''' Val of the next part, so non-numeric text gives 0 and a missing "=" throws.
    ''' </summary>
    Private Shared Function Setup(structureNumber As Double, mode As Double, ParamArray parameters() As String) As CCalcEngine.BEMGenericCalculationInputStructure
        Return New CCalcEngine.BEMGenericCalculationInputStructure With {
            .dblStructureNumber = structureNumber, .dblCalculateMode = mode,
            .udtParameters = parameters.Select(Function(p) New CCalcEngine.BEMGenericCalculationInputParameterStructure With {
                .strParameter = p.Split("="c)(0), .dblParameterValue = Val(p.Split("="c)(1))}).ToArray()}
    End Function

    <Fact>
    Public Sub FormCalculatesTheSurfaceMicrostripFromTheClipboardSetup()
        ' True keeps this text on the clipboard after the process exits.
        Clipboard.SetDataObject("POLAR SIEXCEL SETUP|STRUCTURE NUMBER=11|CALCULATE MODE=0|H1=5|W1=8|T1=1.2|ER1=4.2|", True)
        Dim form As New frmSiExcelEngine

        ' Invoked in this order, so the result read back is what the form copied after calculating
        ' the pasted setup.
        For Each method In {"PasteStructureSetupFromClipboard", "LosslessCalculation", "CopyStructureResultsToClipboard"}
            GetType(frmSiExcelEngine).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
        Next

        Dim result As New CClipboardSiExcel With {.ClipboardInformationIdentifier = "POLAR SIEXCEL RESULT", .ClipboardInformationDelimiter = "|"}
        result.PasteFromClipboard()
        Dim values = result.ClipboardInformation.ToDictionary(Function(i) i.Field, Function(i) i.Value)
        Assert.Equal(-1, values("RESULT VALID"))
        ' Fits the next test's formula with one width: 87 / Sqrt(5.61) * Log(29.9 / 7.6) ≈ 36.73 *
        ' 1.370 ≈ 50.31.
        Assert.Equal(50.3114, values("IMPEDANCE"), 4)
    End Sub

    <Fact>
    Public Sub DifferentialModeFollowsItsFormula()
        Dim result As CCalcEngine.BEMCalcResultStructure

        Assert.True(New CCalcEngine().GenCalc_Lossless(Setup(111, 1, "H1=5", "W1=8", "W2=7", "T1=1.2", "S1=10", "ER1=4.2"), result, False))

        ' W1 = 8 and W2 = 7 enter as their mean 7.5, so 29.9 / 7.2 ≈ 4.153 and z0 ≈ 36.73 * 1.424
        ' ≈ 52.30.
        Dim z0 = 87 / Math.Sqrt(4.2 + 1.41) * Math.Log(5.98 * 5 / (0.8 * 7.5 + 1.2))
        ' Spacing 10 over height 5 gives Exp(-1.92) ≈ 0.147, so 2 * 52.30 * 0.930 ≈ 97.2.
        Assert.Equal(2 * z0 * (1 - 0.48 * Math.Exp(-0.96 * 10 / 5)), result.dImpedance, 9)
    End Sub

    <Fact>
    Public Sub InvalidParameterFailsAndLeavesTheResultAsPassed()
        ' Preset so a failing call can be seen to leave the passed result untouched.
        Dim result As New CCalcEngine.BEMCalcResultStructure With {.dImpedance = 42}
        Dim terminated As Boolean

        Assert.False(New CCalcEngine().GenCalc_Lossless(Setup(11, 0, "H1=0", "W1=8", "ER1=4.2"), result, terminated))

        Assert.Equal(42, result.dImpedance)
        Assert.False(terminated)
    End Sub

    <Fact>
    Public Sub StopEndsTheCalculationAsUserTermination()
        Dim result As CCalcEngine.BEMCalcResultStructure
        Dim terminated As Boolean

        ' User presses cmdStop on the progress dialog, so the call returns False with terminated
        ' set.
        Using New User("frmCalculationProgressDialog", "cmdStop")
            Assert.False(New CCalcEngine().GenCalc_Lossless(Setup(11, 0, "H1=5", "W1=8", "ER1=4.2"), result, terminated))
        End Using

        Assert.True(terminated)
    End Sub

    <Fact>
    Public Sub StructureNameIsEmptyForAnUnknownNumber()
        Assert.Equal("Surface Microstrip 1B", New CCalcEngine().GetStructureNameFromStructureNumber(11))
        Assert.Equal("", New CCalcEngine().GetStructureNameFromStructureNumber(1512))
    End Sub

    <Fact>
    Public Sub EngineLicenceClaimIsRefused()
        Assert.False(New CCalcEngine().BEMClaimFlexLicence(666))
    End Sub

End Class
