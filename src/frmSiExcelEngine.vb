Public Class frmSiExcelEngine

    'instantiate calc engine Object
    Private ReadOnly _CE As New CCalcEngine
    Private ReadOnly _CPSec As New CPSecSecurity

    'Private variable holding the claim reference returned from the dll
    Private _intCalcEngineLicence As Integer

    'declare a variable of structure BEMGenericCalculationInputStructure
    Private _udtBEMGenericCalculationInput As CCalcEngine.BEMGenericCalculationInputStructure

    'declare a variable of structure BEMCalcResultStructure
    Private _udtBEMStdCalcResult As CCalcEngine.BEMCalcResultStructure
    Private _intThreadSleep As Integer

    Private Const FLX_SI_EXCEL_X64_FEATURE As String = "SI_EXCEL_X64"
    Private Const FLX_SI_EXCEL_X64_VERSION As String = "00000"

    Private Const CLIPBOARD_IDENTIFIER_SI_EXCEL_SETUP As String = "POLAR SIEXCEL SETUP"
    Private Const CLIPBOARD_IDENTIFIER_SI_EXCEL_RESULT As String = "POLAR SIEXCEL RESULT"
    Private Const CLIPBOARD_DELIMITER_SI_EXCEL As String = "|"

    Private Const CLIPBOARD_FIELD_CALC_ENGINE_LICENCE As String = "CALC ENGINE LICENCE"
    Private Const CLIPBOARD_FIELD_STRUCTURE_NUMBER As String = "STRUCTURE NUMBER"
    Private Const CLIPBOARD_FIELD_CALCULATE_MODE As String = "CALCULATE MODE"
    Private Const CLIPBOARD_FIELD_THREAD_SLEEP As String = "THREAD SLEEP"

    Private Const CLIPBOARD_FIELD_RESULT_VALID As String = "RESULT VALID"
    Private Const CLIPBOARD_FIELD_IMPEDANCE As String = "IMPEDANCE"
    Private Const CLIPBOARD_FIELD_DELAY As String = "DELAY"
    Private Const CLIPBOARD_FIELD_EREFF As String = "EREFF"
    Private Const CLIPBOARD_FIELD_INDUCTANCE As String = "INDUCTANCE"
    Private Const CLIPBOARD_FIELD_CER As String = "CER"

    '######################################################################################################
    '#### START FORM EVENTS
    '######################################################################################################

    ''' <summary>
    ''' On opening the form, reset the calculation results, then use PasteStructureSetupFromClipboard
    ''' to retrieve the structure setup and parameters, run LosslessCalculation to calculate the
    ''' required results, and finally run CopyStructureResultsToClipboard to place the results
    ''' on the clipboard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub frmSiExcelEngine_Load(sender As Object, e As EventArgs) Handles Me.Load

        _intThreadSleep = 100

        ' Results are cleared first so that a missing setup or a failed licence still sends RESULT
        ' VALID as 0 and every value as 0 to the clipboard.
        Call ResetLosslessCalculationResults()

        Call PasteStructureSetupFromClipboard()

        If Licence_Model_Startup() Then

            Call LosslessCalculation()

        End If

        lblResults.Text = "dResultValid=" & _udtBEMStdCalcResult.bResultValid &
        vbNewLine & "dImpedance=" & _udtBEMStdCalcResult.dImpedance &
        vbNewLine & "dDelay=" & _udtBEMStdCalcResult.dDelay &
        vbNewLine & "dErEff=" & _udtBEMStdCalcResult.dErEff &
        vbNewLine & "dInductance=" & _udtBEMStdCalcResult.dInductance &
        vbNewLine & "dCer=" & _udtBEMStdCalcResult.dCer

        Call CopyStructureResultsToClipboard()

        'allow queue to clear
        System.Threading.Thread.Sleep(_intThreadSleep)
    End Sub


    Private Sub frmSiExcelEngine_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Both releases run even when the claim failed or was never attempted.
        Call Licence_Model_Release()
    End Sub

    Private Sub frmSiExcelEngine_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Closing here, after Load has finished, makes the helper run once without user input.
        ' FormClosing then releases the licence.
        Me.Close()
    End Sub

    '######################################################################################################
    '#### END FORM EVENTS
    '######################################################################################################

    '######################################################################################################
    '#### START UTILITY SPECIFIC CALL TO CALCENGINE FUNCTION FOR MAIN COMPUTATION
    '######################################################################################################

    Private Sub ResetLosslessCalculationResults()

        ''' reset the variable of structure BEMCalcResultStructure
        _udtBEMStdCalcResult.bResultValid = False
        _udtBEMStdCalcResult.dImpedance = 0.0
        _udtBEMStdCalcResult.dDelay = 0.0
        _udtBEMStdCalcResult.dErEff = 0.0
        _udtBEMStdCalcResult.dInductance = 0.0
        _udtBEMStdCalcResult.dCer = 0.0

    End Sub

    Private Sub LosslessCalculation()

        Dim iParameter As Integer

        Dim blnGenCalcUserTermination As Boolean

        _udtBEMGenericCalculationInput.blnDisplayMessageOnError = True
        ' The structure number arrives as a Double and is converted with CInt before the name
        ' lookup.
        _udtBEMGenericCalculationInput.strStructureName = _CE.GetStructureNameFromStructureNumber(CInt(_udtBEMGenericCalculationInput.dblStructureNumber))

        'build the progress message from the values passed into the structure from the clipboard
        For iParameter = 0 To UBound(_udtBEMGenericCalculationInput.udtParameters)

            ' Entries with a blank name are skipped, which covers the trailing empty slot left by
            ' PasteStructureSetupFromClipboard.
            If Len(Trim(_udtBEMGenericCalculationInput.udtParameters(iParameter).strParameter)) > 0 Then
                With _udtBEMGenericCalculationInput
                    ' Each entry adds "name=value, ", so H1=5 and W1=8 give "H1=5, W1=8, " with a
                    ' trailing separator.
                    .strProgressMessage = .strProgressMessage & _udtBEMGenericCalculationInput.udtParameters(iParameter).strParameter _
            & "=" & _udtBEMGenericCalculationInput.udtParameters(iParameter).dblParameterValue _
            & "," _
            & Space(1)
                End With
            End If

        Next iParameter

        lblStructure.Text = _udtBEMGenericCalculationInput.strStructureName

        lblParameters.Text = _udtBEMGenericCalculationInput.strProgressMessage

        blnGenCalcUserTermination = False

        Call _CE.GenCalc_Lossless(_udtBEMGenericCalculationInput, _udtBEMStdCalcResult, blnGenCalcUserTermination)

    End Sub

    '######################################################################################################
    '#### END UTILITY SPECIFIC CALL TO CALCENGINE FUNCTION FOR MAIN COMPUTATION
    '######################################################################################################

    '######################################################################################################
    '#### START CLIPBOARD EXCHANGE
    '######################################################################################################

    Private Sub PasteStructureSetupFromClipboard()

        Dim clsClipboardSiExcel As New CClipboardSiExcel
        Dim strField As String
        Dim dblValue As Double
        Dim intArgument As Integer

        ReDim _udtBEMGenericCalculationInput.udtParameters(0)

        clsClipboardSiExcel.ClipboardInformationIdentifier = CLIPBOARD_IDENTIFIER_SI_EXCEL_SETUP
        clsClipboardSiExcel.ClipboardInformationDelimiter = CLIPBOARD_DELIMITER_SI_EXCEL

        clsClipboardSiExcel.PasteFromClipboard()

        If IsNothing(clsClipboardSiExcel.ClipboardInformation) = False Then

            For intArgument = 0 To UBound(clsClipboardSiExcel.ClipboardInformation)

                ' Field names are trimmed and upper-cased, so matching ignores case and
                ' surrounding spaces. Fields not listed below are ignored.
                strField = Trim(UCase(clsClipboardSiExcel.ClipboardInformation(intArgument).Field))
                dblValue = clsClipboardSiExcel.ClipboardInformation(intArgument).Value

                Select Case strField

                    Case CLIPBOARD_FIELD_CALC_ENGINE_LICENCE
                        ' CInt rounds to the nearest integer, with halves going to even, and
                        ' throws on values outside the Integer range.
                        _intCalcEngineLicence = CInt(dblValue)

                    Case CLIPBOARD_FIELD_STRUCTURE_NUMBER
                        _udtBEMGenericCalculationInput.dblStructureNumber = dblValue

                    Case CLIPBOARD_FIELD_CALCULATE_MODE
                        _udtBEMGenericCalculationInput.dblCalculateMode = dblValue

                    Case CLIPBOARD_FIELD_THREAD_SLEEP
                        ' Overrides the 100 ms default set in Load. This value is used by the
                        ' sleep after the results are copied.
                        _intThreadSleep = CInt(dblValue)

                    ' CER is accepted here as an input parameter and is also the name of a result
                    ' field.
                    Case "H1", "ER1", "H2", "ER2", "H3", "ER3", "H4", "ER4",
                         "W1", "W2",
                         "S1",
                         "T1", "T2", "T3",
                         "CGS1", "CGS2",
                         "O1",
                         "D1",
                         "G1", "G2",
                         "RER",
                         "C1", "C2", "C3", "C4",
                         CLIPBOARD_FIELD_CER,
                         "CS1", "CS2", "CS3", "CS4",
                         "CSER"

                        _udtBEMGenericCalculationInput.udtParameters(UBound(_udtBEMGenericCalculationInput.udtParameters)).strParameter = strField
                        _udtBEMGenericCalculationInput.udtParameters(UBound(_udtBEMGenericCalculationInput.udtParameters)).dblParameterValue = dblValue
                        ' The array always keeps one empty slot at the end. Each accepted field
                        ' fills the last slot and then grows the array by one, so after three
                        ' parameters UBound is 3 and entry 3 is blank. Repeated names are appended
                        ' again, not replaced.
                        ReDim Preserve _udtBEMGenericCalculationInput.udtParameters(UBound(_udtBEMGenericCalculationInput.udtParameters) + 1)

                End Select

            Next

        Else
            ' Processing continues after this message. The licence check runs with a licence
            ' reference of 0, and reset results are sent back.
            MsgBox("No Contoso Si Excel Setup data on clipboard", MsgBoxStyle.Information, Me.Text)
        End If

    End Sub

    Private Sub CopyStructureResultsToClipboard()

        Dim clsClipboardSiExcel As New CClipboardSiExcel

        clsClipboardSiExcel.ClipboardInformationIdentifier = CLIPBOARD_IDENTIFIER_SI_EXCEL_RESULT
        clsClipboardSiExcel.ClipboardInformationDelimiter = CLIPBOARD_DELIMITER_SI_EXCEL

        ' The identifier is written as the first item, with a value of 0.
        clsClipboardSiExcel.AddItem(clsClipboardSiExcel.ClipboardInformationIdentifier, 0.0)

        ' CInt of True gives -1 in Visual Basic, so a valid result is sent as -1 and an invalid
        ' one as 0.
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_RESULT_VALID, CInt(_udtBEMStdCalcResult.bResultValid))
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_IMPEDANCE, _udtBEMStdCalcResult.dImpedance)
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_DELAY, _udtBEMStdCalcResult.dDelay)
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_EREFF, _udtBEMStdCalcResult.dErEff)
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_INDUCTANCE, _udtBEMStdCalcResult.dInductance)
        clsClipboardSiExcel.AddItem(CLIPBOARD_FIELD_CER, _udtBEMStdCalcResult.dCer)

        clsClipboardSiExcel.CopyToClipboard()

    End Sub

    '######################################################################################################
    '#### END CLIPBOARD EXCHANGE
    '######################################################################################################

    '######################################################################################################
    '#### START CALCENGINE LICENCE INTERFACE IMPLEMENTATION
    '######################################################################################################

    Private Function Licence_Model_Startup() As Boolean
        ''' <summary>
        ''' FN licence model startup
        ''' </summary>
        ''' <remarks> read in the supplied product version and check this is not greater than the max version that the dll will allow
        ''' for each licence, do the rest of the startup
        ''' check if there is a valid activation for lossless
        ''' check the max version field - our version must be less than or equal to the max version
        ''' </remarks>

        Dim blnCheckLicence As Boolean

            ' Assume Startup Will Fail
            Licence_Model_Startup = False

            ' Flexible Parameters
            Dim tCurrVer As Version

            Dim strMaxVer As String
            Dim intMaxVer As Integer
            Dim blnValidVersion As Boolean

            ' Read supplied product version
            tCurrVer = New Version(Application.ProductVersion)

            ' blnValidVersion stays False when this check fails, so both flags must be True below.
            blnCheckLicence = _CPSec.FLXGetFlexLicence(FLX_SI_EXCEL_X64_FEATURE, FLX_SI_EXCEL_X64_VERSION, "", False)

            If blnCheckLicence = True Then

                ' Read And Check Maximum Version From Key
                strMaxVer = _CPSec.FLXGetFlexVendorStringFieldValue(FLX_SI_EXCEL_X64_FEATURE, "MaxVer")
                ' A missing or non-numeric MaxVer becomes 0, which rejects every product with a
                ' major version of 1 or higher.
                If IsNumeric(strMaxVer) = True Then
                    intMaxVer = CInt(strMaxVer)
                Else
                    intMaxVer = 0
                End If
                ' Only the major version is compared. For example, product 3.2 passes with MaxVer
                ' 3 and fails with MaxVer 2.
                If CInt(tCurrVer.Major) <= intMaxVer Then
                    blnValidVersion = True
                Else
                    blnValidVersion = False
                End If

            End If

            ' Run Any Other Model Specific Startup Tasks That Might Be Required
            ' ... Lossless...
            If blnCheckLicence = True And blnValidVersion = True Then

            ' The calc engine licence is claimed only after the activation, version and duration
            ' checks all pass.
            If Check_Licence_Duration() = False Then
                Return False
            Else
                'Claim Lossless Flex Licence
                If _CE.BEMClaimFlexLicence(_intCalcEngineLicence) = True Then
                    Licence_Model_Startup = True
                End If
            End If

            Else
                ' User Selected Utility Has Not Been Activated So Open Default Form Enabling It To Be Activated From Here
                Dim frmNotActivated As New frmNotActivated
                ' Shown modally, so Load waits here until the dialog is closed. The calculation is
                ' then skipped and the reset results are still copied out.
                frmNotActivated.ShowDialog()

            End If

    End Function

    Private Function Check_Licence_Duration() As Boolean

        Dim intLicenceDuration As Integer

        intLicenceDuration = _CPSec.FLXGetFlexLicenceDaysRemaining(FLX_SI_EXCEL_X64_FEATURE)

        If intLicenceDuration < 0 Then intLicenceDuration = 0

        ' More than 425 days remaining (one year plus 60 days) is rejected. Negative counts were
        ' clamped to 0 above and therefore pass.
        If intLicenceDuration > 365 + 60 Then
            Check_Licence_Duration = False
            MsgBox("Licence Duration Invalid - Please contact care@contoso.example", MsgBoxStyle.Critical)
        Else
            Check_Licence_Duration = True
        End If

    End Function

    Private Sub Licence_Model_Release()
        'release Licence model claim on closing form
        _CPSec.FLXReleaseFlexLicence(FLX_SI_EXCEL_X64_FEATURE)
        _CE.BEMReleaseFlexLicence()
    End Sub

    '######################################################################################################
    '#### END CALCENGINE LICENCE INTERFACE IMPLEMENTATION
    '######################################################################################################
End Class
