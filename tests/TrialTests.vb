Imports Microsoft.Win32
Imports Xunit

Public Class TrialTests

    ' The trial expiry as CheckScadenza keeps it; the test puts back what it found.
    Private Shared Function TrialKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("SOFTWARE\Velbebex\belleno")
    End Function

    <Fact>
    Public Sub TrialCountsItsDaysAndExpiredTrialDisablesContinue()
        Dim key As RegistryKey = TrialKey()
        Dim saved As Object = key.GetValue("expiration")
        Try
            Dim trial As New CTrial()
            Dim days As Long = trial.CheckScadenza()
            If saved Is Nothing Then Assert.InRange(days, 30, 31)
            Assert.InRange(days, -1, 31)
            Assert.Equal(days, trial.CheckScadenza())

            Dim expired As String = Now.AddDays(-2).ToString
            Assert.Equal(0, Belleno.Cryptography.Utility.EncryptString(expired, "<TRIAL_ENCRYPTION_KEY>"))
            TrialKey().SetValue("expiration", expired)
            Dim left As Long = trial.CheckScadenza()
            Assert.Equal(-1, left)

            main.configMnk = New CConfig(System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat"))
            CLocalizzazione.LoadLanguage("english", False)
            Using frm As New frmTrial()
                frm.DayLeft = CInt(left)
                frm.Show()
                Assert.False(frm.btnContinua.Enabled)
                Assert.Contains(": 0.", frm.lblBody2.Text)
            End Using
        Finally
            If saved Is Nothing Then TrialKey().DeleteValue("expiration", False) Else TrialKey().SetValue("expiration", saved)
        End Try
    End Sub

End Class
