''' <summary>
''' Il contratto di licenza, dal file Licenza.txt accanto a Belleno.exe.
''' </summary>
Public Class frmLicenza
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Sub frmLicenza_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = str_ViewLicenza
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
        Try
            txtLicenza.Text = System.IO.File.ReadAllText(Application.StartupPath & "\Licenza.txt").Replace("[Belleno]", strProductName)
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

End Class
