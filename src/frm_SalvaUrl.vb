Option Explicit On


Public Class frm_SalvaUrl
    ' Variables
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The caller must set these four fields before the form loads. Load reads filename, url,
    ''' autofillValue and dataToSave.TableName, and Save passes them on to the macro file and the
    ''' macro list.
    ''' </summary>
    Public dataToSave As DataTable
    Public url As String
    Public filename As String
    ''' <summary>
    ''' Autofill code: 1 means auto submit is on, 2 means it is off, and 3 disables the checkbox.
    ''' Load may replace the caller's value with the one stored for a matching form, and the
    ''' checkbox handler rewrites it.
    ''' </summary>
    Public autofillValue As Integer

    ''' <summary>
    ''' Save is enabled only while both text boxes are non-empty. The MacroName handler repeats the
    ''' same test, so editing either box keeps the button state current.
    ''' </summary>
    Private Sub txt_URL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_URL.TextChanged
        If txt_URL.Text <> "" And txt_MacroName.Text <> "" Then
            btn_Salva.Enabled = True
        Else
            btn_Salva.Enabled = False
        End If
    End Sub

    Private Sub txt_MacroName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_MacroName.TextChanged
        If txt_URL.Text <> "" And txt_MacroName.Text <> "" Then
            btn_Salva.Enabled = True
        Else
            btn_Salva.Enabled = False
        End If
    End Sub

    Private Sub btn_Salva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Salva.Click
        ' The toolbar that Load disabled is re-enabled first, so it comes back even if the PIN
        ' check fails or the save exits early.
        TBUtility.ToolbarEnable = True
        Try
            Dim intEsito As Short = 0

            ThreadSaveForm.askFocus = False


            ' CheckPin returns 0 to go ahead with the save, and -100 to close through
            ' main.CloseMnk. Any other result does nothing and leaves the dialog open.
            intEsito = main.myCPin.CheckPin("")
            Select Case intEsito
                Case 0

                    Try
                        ' verifica se la macro con nome macroname esiste già...
                        If main.macros.IsPresent(txt_URL.Text & " · " & txt_MacroName.Text) Then
                            MessageBox.Show(main.frm_Salvaurl_macroEsiste, main.strProductName)
                            Exit Sub
                        End If

                        ' salva la macro e/o aggiorna nome
                        Dim tbm As New TBMacroFile(Me.filename, Me.url, txt_MacroName.Text, txt_URL.Text, autofillValue)
                        If tbm.esiste = False Then
                            tbm.SaveNew(Me.dataToSave, False)
                        Else
                            tbm.Update(Me.dataToSave, False)
                        End If

                        ' ************************************************************
                        Dim m As New CMacro()
                        m.ApplicationName = "iexplorer"
                        m.FileName = Me.filename
                        m.FileSize = 0
                        m.MD5 = ""
                        m.WindowsClassName = ""
                        m.WindowCaption = ""
                        m.WindowXPosition = 0
                        m.WindowYPosition = 0
                        m.URL = Me.url
                        m.MacroFileName = Me.filename
                        m.WindowXDim = 0
                        m.WindowYDim = 0
                        m.WindowStatus = 0
                        m.FrameName = ""
                        m.FrameUrl = ""
                        m.MacroName = txt_URL.Text & " · " & txt_MacroName.Text
                        ' The fixed pattern uses a 24-hour clock, for example "2024-03-05
                        ' 14:07:09".
                        m.MacroTime = Now.ToString("yyyy-MM-dd HH:mm:ss")
                        m.IEToolbarSize = 0
                        m.Notes = ""


                        Dim ii As Integer = main.macros.Add(m)
                        m = Nothing
                        ' The dialog closes with OK only after both the file write and the list
                        ' add succeed. An exception is logged and the dialog stays open.
                        DialogResult = DialogResult.OK
                    Catch ex As Exception
                        log.Error("btn_Salva_Click #1#:" & ex.ToString)
                    End Try

                Case -100
                    main.CloseMnk(-100)
            End Select
        Catch ex As Exception
            log.Error("btn_Salva_Click #2#:" & ex.ToString)
        End Try
    End Sub

    Private Sub btn_Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annulla.Click
        DialogResult = DialogResult.Cancel
        TBUtility.ToolbarEnable = True
    End Sub

    Private Sub frm_SalvaUrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The toolbar stays disabled while this dialog is open. Both the Save and Cancel
            ' handlers turn it back on.
            TBUtility.ToolbarEnable = False
            Me.Icon = main.icoForm
            ThreadSaveForm.askFocus = True

            lbl_MacroName.Text = main.str_Descrizione
            lbl_URL.Text = main.str_NomeSito
            Me.Text = main.str_TBTitle
            btn_Salva.Text = main.str_Salva
            btn_Annulla.Text = main.frm_Edit_Macro_btn_Annulla


            txt_URL.Text = ""
            txt_MacroName.Text = ""
            txt_URL.Enabled = True
            chk_AutoSubmit.CheckState = CheckState.Unchecked

            ' A caller-supplied value of 3 marks auto submit as unsupported, so the checkbox is
            ' disabled and shows the matching label.
            If Me.autofillValue <> 3 Then
                chk_AutoSubmit.Enabled = True
                chk_AutoSubmit.Text = main.str_AccessoAutomatico
            Else
                chk_AutoSubmit.Enabled = False
                chk_AutoSubmit.Text = main.str_AccessoAutomaticoNotSupp
            End If

            ' takes data about the url if exists
            Dim reader As New System.Xml.XmlDocument
            ' Empty names are passed because this instance is used only to read the forms already
            ' stored for this filename and url.
            Dim tbm As New TBMacroFile(Me.filename, Me.url, "", "", autofillValue)
            reader = tbm.Load()

            ' seek the URL, populate the url name 
            If tbm.Forms.Length > 0 Then
                For i As Integer = 0 To tbm.Forms.Length - 1
                    ' The first stored form whose name matches the table name prefills the site,
                    ' locks that box and adopts the stored autofill code. For stored 0 or 2 the
                    ' box stays unchecked and no change event fires, so the code stays as stored.
                    If tbm.Forms(i).formname = dataToSave.TableName Then
                        txt_URL.Text = tbm.Forms(i).formdescription
                        txt_URL.Enabled = False
                        autofillValue = tbm.Forms(i).FormAutoFillValue
                        Select Case tbm.Forms(i).FormAutoFillValue
                            Case 0, 2
                                chk_AutoSubmit.CheckState = CheckState.Unchecked
                                chk_AutoSubmit.Enabled = False
                            Case 1
                                chk_AutoSubmit.CheckState = CheckState.Checked
                                chk_AutoSubmit.Enabled = False
                            Case 3
                                chk_AutoSubmit.Enabled = False
                        End Select
                        Exit For
                    End If
                Next
            End If

            ' Pulls the dialog in front of other windows.
            Utility.ForceForegroundWindow(Me.Handle)
        Catch ex As Exception
            log.Error("frm_SalvaUrl_Load :" & ex.ToString)
        End Try
    End Sub


    Private Sub chk_AutoSubmit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_AutoSubmit.CheckedChanged
        ' Checked maps to 1 and unchecked to 2. This also runs when Load checks the box for a
        ' stored value of 1, which again gives 1.
        If chk_AutoSubmit.CheckState = CheckState.Checked Then
            autofillValue = 1
        Else
            autofillValue = 2
        End If
    End Sub

    Private Function bShowAlert() As Boolean
        ' Returns the auto-submit alert setting from the shared configuration.
        Return main.configMnk.ShowAutoSubmitAlert
    End Function
End Class
