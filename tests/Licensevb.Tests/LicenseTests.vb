Imports License.vb
Imports Microsoft.Win32
Imports Xunit

Public Class LicenseTests
    <Fact>
    Public Sub TrialCountsDaysFromTheStoredStartAndEndsAfterThirty()
        Dim daysLeft As Integer
        ' Ten days into the thirty-day trial leaves 30 - 10 = 20, and the call returns False while
        ' days remain.
        StoreTrialStart(Now.AddDays(-10))
        Assert.False(New Key().GDS_RemainingTime(daysLeft, False))
        Assert.Equal(20, daysLeft)

        ' Thirty-one days back gives 30 - 31 = -1, which the count reports as 0.
        StoreTrialStart(Now.AddDays(-31))
        Call New Key().GDS_RemainingTime(daysLeft, False)
        Assert.Equal(0, daysLeft)
    End Sub

    <Fact>
    Public Sub RegisterDialogRefusesAKeyThatIsNotValid()
        StoreTrialStart(Now)
        ' The answerer takes the failure message box, and a refused key leaves the title
        ' unactivated and writes no registry key.
        Using dlg As New dlgRegister, answers As New ModalAnswerer
            dlg.Show()
            Assert.Contains("*Not Activated*", dlg.Text)
            dlg.txtActivateKey.Text = "1234-5678-9ABC-DEF0"
            dlg.btnActivate.PerformClick()
            Assert.Contains(answers.Seen, Function(s) s.StartsWith("Activation Failed"))
            Assert.Contains("*Not Activated*", dlg.Text)
            Assert.Null(Registry.ClassesRoot.OpenSubKey("MelviNex"))
        End Using
    End Sub
End Class
