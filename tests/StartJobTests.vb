<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartJobTests

    ''' <summary>
    ''' Expected in both tests: the result identifier followed by every result field at 0, RESULT
    ''' VALID included.
    ''' </summary>
    Private Const ResetResult As String = "POLAR SIEXCEL RESULT=0|RESULT VALID=0|IMPEDANCE=0|DELAY=0|EREFF=0|INDUCTANCE=0|CER=0|"

    <Fact>
    Public Sub RefusedLicenceShowsNotActivatedAndSendsTheResetResult()
        Clipboard.SetDataObject("POLAR SIEXCEL SETUP|STRUCTURE NUMBER=11|CALCULATE MODE=0|H1=5|W1=8|T1=1.2|ER1=4.2|", True)

        Using New User("frmNotActivated", "btnOK")
            ' Application.Run blocks until the form closes, while the User above presses OK on
            ' frmNotActivated.
            Application.Run(New frmSiExcelEngine)
        End Using

        Assert.Equal(ResetResult, Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub MissingSetupIsReportedAndStillSendsTheResetResult()
        Clipboard.SetDataObject(New DataObject)

        ' With no button named, the first User closes the message box.
        Using message As New User("MessageBoxForm"), notActivated As New User("frmNotActivated", "btnOK")
            Application.Run(New frmSiExcelEngine)
        End Using

        Assert.Equal(ResetResult, Clipboard.GetText())
    End Sub

End Class
