''' <summary>
''' Asks, on its own thread, how to hide the Smart Panel (frmController's close): always (the
''' toolbar is turned off and WantTB saved), only on this site (the site goes on urlHideList) or
''' for this session (the panel stops until a new browser window opens). result is OK when the
''' panel is to be hidden.
''' </summary>
Public Class ThreadCloseIEController

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>The site (what is left of the macro file name).</summary>
    Public url As String
    Public result As DialogResult = DialogResult.Cancel

    Public Sub Launch()
        Try
            Using dlg As New CloseDialog
                result = dlg.ShowDialog()
                If result <> DialogResult.OK Then Exit Sub

                Dim messaggio As String
                If dlg.rbAlways.Checked Then
                    main.configMnk.WantTB = False
                    main.configMnk.SaveCryptoXML()
                    If Not main.ShellWindowsHandler Is Nothing Then main.ShellWindowsHandler.DisableToolbar()
                    messaggio = main.str_HideMsgAll
                ElseIf dlg.rbSite.Checked Then
                    TBUtility.AddToUrlList("Hidelist.dat", TBUtility.FileNametoURL(url))
                    messaggio = main.str_HideMsgSite
                Else
                    TBUtility.ToolbarEnable = False
                    messaggio = main.str_HideMsgSession
                End If
                MessageBox.Show(messaggio.Replace("[Belleno]", main.strProductName), main.str_ClosingTitle)
            End Using
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            result = DialogResult.Cancel
        End Try
    End Sub

    ''' <summary>The question: str_ClosingMessage with the three choices, OK and Cancel.</summary>
    Private Class CloseDialog
        Inherits Form

        Friend rbSite As New RadioButton
        Friend rbAlways As New RadioButton
        Friend rbSession As New RadioButton

        Public Sub New()
            Dim lbl As New Label
            Dim btnOk As New Button
            Dim btnCancel As New Button
            Me.Text = main.str_ClosingTitle
            Me.Icon = main.icoForm
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.TopMost = True
            Me.ClientSize = New Size(300, 160)

            lbl.Text = main.str_ClosingMessage
            lbl.SetBounds(12, 12, 276, 20)
            rbSite.Text = main.str_OnlyThisSite
            rbSite.SetBounds(24, 36, 264, 22)
            rbSite.Checked = True
            rbAlways.Text = main.str_HideAlways
            rbAlways.SetBounds(24, 60, 264, 22)
            rbSession.Text = main.str_ThisSession
            rbSession.SetBounds(24, 84, 264, 22)
            btnOk.Text = "OK"
            btnOk.SetBounds(132, 124, 75, 23)
            btnOk.DialogResult = DialogResult.OK
            btnCancel.Text = main.str_Cancella
            btnCancel.SetBounds(213, 124, 75, 23)
            btnCancel.DialogResult = DialogResult.Cancel
            Me.AcceptButton = btnOk
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {lbl, rbSite, rbAlways, rbSession, btnOk, btnCancel})
        End Sub
    End Class

End Class
