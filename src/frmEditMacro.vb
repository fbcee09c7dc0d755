' Dialog for renaming a macro and, for one kind of macro, setting an auto-fill flag through a
' check box. The two-argument constructor stores the starting name, and the Load handler reads
' AutoFill, so AutoFill must be set before the form is shown. On load the captions are localized,
' and the AutoFill value picks the check box state: 0 unchecked, 1 checked, 2 disabled. OK writes
' the typed name and the check box state back into the fields behind RenameMacro and AutoFill.
Partial Public Class frmEditMacro

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

    Private m_autofill As Integer
    Private m_renamemacro As String
    Property RenameMacro() As String
        Get
            Return m_renamemacro
        End Get
        Set(ByVal value As String)
            m_renamemacro = value
        End Set
    End Property

    Property AutoFill() As Integer
        Get
            Return m_autofill
        End Get
        Set(ByVal value As Integer)
            m_autofill = value
        End Set
    End Property


    Private m_macroName As String

    Sub New(ByVal nomeMacro As String, ByVal tbMacro As Boolean)

        Me.New()

        chkFill.Visible = False
        If tbMacro = True Then
            ' IndexOf returns -1 when there is no "·", so Substring(0) keeps the whole name. For
            ' example, "X · Nome" becomes "Nome".
            nomeMacro = nomeMacro.Substring(nomeMacro.IndexOf("·") + 1).Trim()
            chkFill.Visible = True
        End If

        m_renamemacro = nomeMacro
        m_macroName = nomeMacro


    End Sub

    Sub localize()
        chkFill.Text = frm_AutoSubmit_chkfill
        Me.Text = frm_Edit_Macro_txt_EditNomeMacro
        lbl_MacroName.Text = frm_Edit_Macro_lbl_EditMacroName
        btnAnnulla.Text = frm_Edit_Macro_btn_Annulla
        btnOK.Text = frm_Edit_Macro_btn_OK
        txtNomeMacro.Text = m_macroName
    End Sub

    Private Sub frmEditMacro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm

        localize()
        ' Puts the caret after the last character of the name instead of at the start.
        txtNomeMacro.SelectionStart = Len(m_macroName)

        Select Case m_autofill
            Case 0
                chkFill.CheckState = CheckState.Unchecked
                Exit Select
            Case 1
                chkFill.CheckState = CheckState.Checked
                Exit Select
            Case 2
                ' With value 2 the check box is disabled, so OK leaves AutoFill at 2. Any value
                ' other than 0, 1 or 2 leaves the designer's default state.
                chkFill.Enabled = False
                Exit Select
        End Select

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' An empty text box keeps the previous name, which starts as the name given to the
        ' constructor.
        If txtNomeMacro.Text.Equals("") Then
            m_renamemacro = m_renamemacro
        Else
            m_renamemacro = txtNomeMacro.Text
        End If

        If chkFill.Enabled Then
            If chkFill.Checked Then
                m_autofill = 1
            Else
                m_autofill = 0
            End If
        End If
        Close()
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Cancel only takes the text box value when no name is stored yet. Otherwise it returns
        ' the name unchanged.
        If m_renamemacro = "" Then
            m_renamemacro = txtNomeMacro.Text
        End If

        Close()
    End Sub

    Private Sub txtNomeMacro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomeMacro.LostFocus
        ' Leaving the box empty disables OK and pulls focus back, so the user cannot click OK with
        ' an empty name.
        If txtNomeMacro.Text <> "" Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
            txtNomeMacro.Focus()
        End If
    End Sub
End Class
