''' <summary>
''' Shows or hides the shared toolbar controller while holding the add-in toolbar's lock, and keeps
''' that toolbar's iIconVisible flag in step with it. In fixed mode the controller is loaded as
''' "Locked", positioned and shown; otherwise only the flag changes, based on the saved last-click
''' setting. The other members flip blockTbPopup, save the config, or do nothing.
''' </summary>
Public Class DiagManager
    Public ichaddin As CBellenoAddInIE
    Public Sub new (addin as CBellenoAddInIE)
        ichaddin = addin
    End sub

    Sub pToggleVisible()
        log.Debug("pToggleVisible---------")
        SyncLock(ichaddin.oUIToolBar)
            Try                       
                If ToolBarController.Visible Then
                    ichaddin.oUIToolBar.iIconVisible = False
                    ToolBarController.Visible = false
                Else
                    ' A set flag with the controller hidden makes the call do nothing.
                    If ichaddin.oUIToolBar.iIconVisible Then GoTo Uscita
                    Dim primitiva as Boolean   
                    primitiva= (CBelleno.configMnk.LastClick = "click")
                    If CBelleno.configMnk.isFixed Then
                        ToolBarController.macrofilename = "Locked"
                        ToolBarController.LoadMe()
                        If ToolBarController.IsDisposed Then GoTo uscita
                        ' If the controller is disposed or cannot be positioned, it stays hidden
                        ' and the flag stays unchanged.
                        If Not ToolBarController.SetControllerPosition() Then GoTo Uscita
                        ichaddin.oUIToolBar.iIconVisible = True
                        ToolBarController.Show()
                    Else
                        ' Example: WantTB True and LastClick "timer" gives False; any other value
                        ' except "click" gives True, and the next call then gives False.
                        ichaddin.oUIToolBar.iIconVisible = _
                            CBelleno.configMnk.WantTB And Not (Primitiva Or (CBelleno.configMnk.LastClick = "timer"))
                        CBelleno.configMnk.LastClick = "click"
                    End If
                End If
                GoTo Uscita
            Catch
                ' Any failure leaves the controller hidden and the flag cleared.
                ichaddin.oUIToolBar.iIconVisible = False
                ToolBarController.Visible = false
            End Try
uscita:
        End SyncLock
        log.Debug("pToggleVisible---------")
    End Sub

    Sub pToggleVisibleRecorder() 
        log.Debug("pToggleVisibleRecorder------------")
    End Sub

    Sub pToggleDisable()
        blockTbPopup = Not blockTbPopup
    End Sub

    Sub pToggleTimer()
    End Sub

    Public Sub pToggleFixed()
        CBelleno.saveConfig()
    End Sub

    Public Sub pAPIDisconnect()
    End Sub

End Class
