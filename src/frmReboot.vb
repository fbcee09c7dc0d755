' A dialog that asks whether to reboot: on load it fills its captions from localized strings, and
' the OK button turns the radio choice into the form's DialogResult, which the caller reads to
' decide.
Partial Public Class frmReboot

    Private ReadOnly log As log4net.ILog
    Sub New()
        MyBase.New()

        ' The logger is keyed to the declaring type, frmReboot.
        log = log4net.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmReboot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        localize()
    End Sub

    Private Sub localize()
        Me.Text = frm_Reboot_Title
        Me.lblText.Text = frm_Reboot_lblText
        Me.lblText.Font = New Font("Verdana", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.rbReboot.Text = frm_Reboot_rbReboot
        Me.rbNoReboot.Text = frm_Reboot_rbNoReboot
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Any state other than rbReboot being checked gives Cancel, including neither option
            ' selected.
            If rbReboot.Checked = True Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            ' A failure is only logged, and the DialogResult is left as it was.
            log.Error("#1# Catturata eccezione: " & ex.Message & ControlChars.CrLf & _
                "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
End Class
