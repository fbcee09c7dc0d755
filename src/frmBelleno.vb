Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

''' <summary>
''' La finestra principale dell'agente, aperta modale da CBelleno.ShowMain su una delle due viste:
''' NodeToOpen "Belleno" mostra il database degli accessi, "Identita-Digitale" l'identità digitale.
''' 
''' Database degli accessi: l'albero di GenericInfo.dat così come lo rende MdlXmlManage.LoadMacro,
''' che rigenera le macro di main.macros sotto il nodo con descr NODO_MACRO. Le cartelle si creano
''' sotto Database-Accessi o sotto un'altra cartella modificabile (AddFolder), si rinominano
''' (ModFolderName) e si eliminano (DelFolder). Ogni nodo ha Text = descr (le funzioni del modulo
''' cercano il nodo XML da TreeNode.Text, CMacroCollection.Remove la macro dal nome), Name = nome
''' dell'elemento XML, Tag = l'elemento XML. Senza GenericInfo.dat leggibile l'albero mostra solo
''' le macro, sotto un Database-Accessi fatto in memoria, e non si creano cartelle.
''' 
''' Identità digitale: le tabelle di identita.mdat nella cartella delle macro dell'utente (CIdentita).
''' Le colonne sono posizionali (Column1, Column2...), nell'ordine dei campi definiti in
''' DefinisciTabelle; la prima è il nome della voce.
''' </summary>
Partial Public Class frmBelleno
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ' Elemento di GenericInfo.dat che raccoglie le cartelle (AddFolder lo accetta anche se non è
    ' modificabile).
    Private Const NODO_ACCESSI As String = "Database-Accessi"
    ' descr del nodo sotto cui LoadMacro rigenera le macro. Non è modificabile e non è
    ' Database-Accessi, così AddFolder non vi crea cartelle che LoadMacro cancellerebbe.
    Private Const NODO_MACRO As String = "Belleno"
    Private Const VISTA_IDENTITA As String = "Identita-Digitale"
    ' Numero massimo di voci per tabella dell'identità (CIdentita non ne fissa uno).
    Private Const MAX_VOCI As Integer = 20
    ' Dimensioni delle icone: extra piccole, piccole, medie, grandi, extra grandi.
    Private ReadOnly DIMENSIONI As Integer() = {16, 24, 32, 48, 64}

    Public NodeToOpen As String = "Belleno"

    Private m_agent As CBelleno
    Private m_guida, m_news, m_intro As Boolean
    Private m_caricamento As Boolean = False
    Private m_vistaIdentita As Boolean = False

    ' Database degli accessi
    Private m_doc As XmlDocument
    Private m_genericInfo As Boolean = False
    Private m_nuovaCartella As TreeNode
    Private m_macro As CMacro
    Private m_noteModificate As Boolean = False

    ' Identità digitale
    Private m_identita As CIdentita
    Private m_dati As DataSet
    Private m_tabelle As List(Of Tabella)
    Private m_tabella As Tabella
    Private m_indiceVoce As Integer = -1
    Private m_voceModificata As Boolean = False
    Private ReadOnly m_campi As New List(Of Control)

#Region " Tabelle dell'identità "

    Private Enum TIPO_CAMPO
        TESTO
        DATA
        MESE_ANNO
        IMPORTO
        EMAIL
        SCELTA
        SEZIONE
    End Enum

    Private Class Campo
        Public Etichetta As String
        Public Tipo As TIPO_CAMPO
        Public Scelte As String()
    End Class

    Private Class Tabella
        Public Nome As String
        Public Titolo As String
        Public Lista As String
        Public Campi As New List(Of Campo)
        ''' <summary>Le colonne della tabella: i campi, senza le intestazioni di sezione.</summary>
        Public Function NumeroColonne() As Integer
            Return Campi.FindAll(Function(c) c.Tipo <> TIPO_CAMPO.SEZIONE).Count
        End Function
    End Class

    Private Shared Function DefTabella(ByVal nome As String, ByVal titolo As String, ByVal lista As String, ByVal ParamArray campi() As Campo) As Tabella
        Dim t As New Tabella
        t.Nome = nome
        t.Titolo = titolo
        t.Lista = lista
        t.Campi.AddRange(campi)
        Return t
    End Function

    Private Shared Function DefCampo(ByVal etichetta As String, Optional ByVal tipo As TIPO_CAMPO = TIPO_CAMPO.TESTO, Optional ByVal scelte() As String = Nothing) As Campo
        Dim c As New Campo
        c.Etichetta = etichetta
        c.Tipo = tipo
        c.Scelte = scelte
        Return c
    End Function

    ''' <summary>
    ''' Le tabelle di identita.mdat. L'ordine dei campi è l'ordine delle colonne nel file: un campo
    ''' nuovo va aggiunto in fondo alla sua tabella, una tabella nuova in fondo all'elenco.
    ''' </summary>
    Private Shared Function DefinisciTabelle() As List(Of Tabella)
        Dim titoli() As String = {frm_ProfiloPersonale_Sig, frm_ProfiloPersonale_SigRa, frm_ProfiloPersonale_SigNa, frm_ProfiloPersonale_Dr, frm_ProfiloPersonale_Prof, frm_ProfiloPersonale_Ing, frm_ProfiloPersonale_Lic}
        Dim sessi() As String = {frm_ProfiloPersonale_SexM, frm_ProfiloPersonale_SexF}
        Dim conti() As String = {frm_ProfiloPersonale_ContoCorrente, frm_ProfiloPersonale_ContoRisparmio}
        Dim lista As New List(Of Tabella)

        lista.Add(DefTabella("Persona", frm_ProfiloPersonale_Persona, frm_ProfiloPersonale_ListaNomiPersone, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Titolo, TIPO_CAMPO.SCELTA, titoli), _
            DefCampo(frm_ProfiloPersonale_Nome), DefCampo(frm_ProfiloPersonale_SecondoNome), DefCampo(frm_ProfiloPersonale_Cognome), _
            DefCampo(frm_ProfiloPersonale_Sesso, TIPO_CAMPO.SCELTA, sessi), DefCampo(frm_ProfiloPersonale_DataNascita, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_LuogoNascita), DefCampo(frm_ProfiloPersonale_CodiceFiscale), DefCampo(frm_ProfiloPersonale_Qualifica), _
            DefCampo(frm_ProfiloPersonale_Reddito, TIPO_CAMPO.IMPORTO), DefCampo(frm_ProfiloPersonale_DomandaControlloPassword), _
            DefCampo(frm_ProfiloPersonale_Risposta), DefCampo(frm_ProfiloPersonale_TelefonoAbitazione), DefCampo(frm_ProfiloPersonale_Cellulare), _
            DefCampo(frm_ProfiloPersonale_PIN), DefCampo(frm_ProfiloPersonale_PUK), DefCampo(frm_ProfiloPersonale_CercaPersone), _
            DefCampo(frm_ProfiloPersonale_MSNID, TIPO_CAMPO.EMAIL), DefCampo(frm_ProfiloPersonale_YahooID), DefCampo(frm_ProfiloPersonale_UtenteAOL)))

        lista.Add(DefTabella("Indirizzi", frm_ProfiloPersonale_Indirizzi, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Indirizzo), DefCampo(frm_ProfiloPersonale_Citta), _
            DefCampo(frm_ProfiloPersonale_Provincia), DefCampo(frm_ProfiloPersonale_Nazione), DefCampo(frm_ProfiloPersonale_Telefono)))

        lista.Add(DefTabella("Business", frm_ProfiloPersonale_Business, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Azienda), DefCampo(frm_ProfiloPersonale_Divisione), _
            DefCampo(frm_ProfiloPersonale_Qualifica), DefCampo(frm_ProfiloPersonale_Indirizzo), DefCampo(frm_ProfiloPersonale_Citta), _
            DefCampo(frm_ProfiloPersonale_Provincia), DefCampo(frm_ProfiloPersonale_Nazione), DefCampo(frm_ProfiloPersonale_Telefono), _
            DefCampo(frm_ProfiloPersonale_NumeroVerde), DefCampo(frm_ProfiloPersonale_SitoWeb), DefCampo(frm_ProfiloPersonale_PartitaIVA), _
            DefCampo(frm_ProfiloPersonale_IDContributoAziendale), DefCampo(frm_ProfiloPersonale_NumeroRegistrazioneAziendale), _
            DefCampo(frm_ProfiloPersonale_LocalitaRegistrazioneAziendale), DefCampo(frm_ProfiloPersonale_SimboloBorsa)))

        lista.Add(DefTabella("ContoBancario", frm_ProfiloPersonale_ContoBancario, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Banca), DefCampo(frm_ProfiloPersonale_Filiale), _
            DefCampo(frm_ProfiloPersonale_Tipologia, TIPO_CAMPO.SCELTA, conti), DefCampo(frm_ProfiloPersonale_Conto), _
            DefCampo(frm_ProfiloPersonale_TitolareConto), DefCampo(frm_ProfiloPersonale_TassoInteresse), _
            DefCampo(frm_ProfiloPersonale_BankPINCode), DefCampo(frm_ProfiloPersonale_TelefonoServiziUtenti)))

        lista.Add(DefTabella("CartaCredito", frm_ProfiloPersonale_CartaCredito, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Carta), DefCampo(frm_ProfiloPersonale_Numero), _
            DefCampo(frm_ProfiloPersonale_NomeSullaCarta), DefCampo(frm_ProfiloPersonale_ValidaDal, TIPO_CAMPO.MESE_ANNO), _
            DefCampo(frm_ProfiloPersonale_ValidaFinoAl, TIPO_CAMPO.MESE_ANNO), DefCampo(frm_ProfiloPersonale_CodiceValidazione), _
            DefCampo(frm_ProfiloPersonale_PIN), DefCampo(frm_ProfiloPersonale_LimiteCredito, TIPO_CAMPO.IMPORTO), _
            DefCampo(frm_ProfiloPersonale_Banca), DefCampo(frm_ProfiloPersonale_TelefonoServiziUtenti)))

        lista.Add(DefTabella("AutoMoto", frm_ProfiloPersonale_AutoMoto, frm_ProfiloPersonale_ListaAutoMoto, _
            DefCampo(frm_ProfiloPersonale_NomeVeicolo), DefCampo(frm_ProfiloPersonale_Veicolo), DefCampo(frm_ProfiloPersonale_Marca), _
            DefCampo(frm_ProfiloPersonale_Modello), DefCampo(frm_ProfiloPersonale_Telaio), DefCampo(frm_ProfiloPersonale_DataAcquisto, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_ImportoAcquisto, TIPO_CAMPO.IMPORTO), DefCampo(frm_ProfiloPersonale_Leasing), _
            DefCampo(frm_ProfiloPersonale_Assicurazione, TIPO_CAMPO.SEZIONE), _
            DefCampo(frm_ProfiloPersonale_Compagnia), DefCampo(frm_ProfiloPersonale_Agente), DefCampo(frm_ProfiloPersonale_Polizza), _
            DefCampo(frm_ProfiloPersonale_DataSottoscrizione, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_Scadenza, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_ImportoAnnuale, TIPO_CAMPO.IMPORTO), _
            DefCampo(frm_ProfiloPersonale_Manutenzione, TIPO_CAMPO.SEZIONE), _
            DefCampo(frm_ProfiloPersonale_Officina), DefCampo(frm_ProfiloPersonale_lDataUltimoTagliando, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_KmUltimoTagliando), DefCampo(frm_ProfiloPersonale_DataUltimoIntervento, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_TasseBolli, TIPO_CAMPO.SEZIONE), _
            DefCampo(frm_ProfiloPersonale_TassaCircolazione, TIPO_CAMPO.IMPORTO), DefCampo(frm_ProfiloPersonale_Scadenza, TIPO_CAMPO.DATA)))

        lista.Add(DefTabella("Casa", frm_ProfiloPersonale_Casa, frm_ProfiloPersonale_ListaCase, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Indirizzo), DefCampo(frm_ProfiloPersonale_Citta), _
            DefCampo(frm_ProfiloPersonale_Provincia), DefCampo(frm_ProfiloPersonale_Nazione), _
            DefCampo(frm_ProfiloPersonale_DataAcquisto, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_ImportoAcquisto, TIPO_CAMPO.IMPORTO), _
            DefCampo(frm_ProfiloPersonale_Notaio), DefCampo(frm_ProfiloPersonale_NumeroAtto), DefCampo(frm_ProfiloPersonale_Identificativi), _
            DefCampo(frm_ProfiloPersonale_MutuoAffitto, TIPO_CAMPO.IMPORTO), DefCampo(frm_ProfiloPersonale_TassaCasa, TIPO_CAMPO.IMPORTO), _
            DefCampo(frm_ProfiloPersonale_SpeseCondominiali, TIPO_CAMPO.IMPORTO), DefCampo(frm_ProfiloPersonale_RataCondominio, TIPO_CAMPO.IMPORTO), _
            DefCampo(frm_ProfiloPersonale_Scadenza, TIPO_CAMPO.DATA)))

        lista.Add(DefTabella("Assicurazioni", frm_ProfiloPersonale_Assicurazioni, frm_ProfiloPersonale_ListaNomiAssicurazioni, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Compagnia), DefCampo(frm_ProfiloPersonale_Agente), _
            DefCampo(frm_ProfiloPersonale_Polizza), DefCampo(frm_ProfiloPersonale_DataSottoscrizione, TIPO_CAMPO.DATA), _
            DefCampo(frm_ProfiloPersonale_Scadenza, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_ImportoAnnuale, TIPO_CAMPO.IMPORTO)))

        lista.Add(DefTabella("Amministratori", frm_ProfiloPersonale_Amministratori, frm_ProfiloPersonale_ListaAmministratori, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_lNomeSocieta), DefCampo(frm_ProfiloPersonale_Amministratore), _
            DefCampo(frm_ProfiloPersonale_Indirizzo), DefCampo(frm_ProfiloPersonale_Citta), DefCampo(frm_ProfiloPersonale_Telefono), _
            DefCampo(frm_ProfiloPersonale_Cellulare)))

        lista.Add(DefTabella("CartaIdentita", frm_ProfiloPersonale_CartaIdentita, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_IDNumeroCarta), _
            DefCampo(frm_ProfiloPersonale_DataEmissione, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_DataScadenza, TIPO_CAMPO.DATA)))

        lista.Add(DefTabella("Passaporto", frm_ProfiloPersonale_Passaporto, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Numero), _
            DefCampo(frm_ProfiloPersonale_DataEmissione, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_DataScadenza, TIPO_CAMPO.DATA)))

        lista.Add(DefTabella("Patente", frm_ProfiloPersonale_Patente, frm_ProfiloPersonale_ListaNomiRegistrati, _
            DefCampo(frm_ProfiloPersonale_Mnemonico), DefCampo(frm_ProfiloPersonale_Numero), _
            DefCampo(frm_ProfiloPersonale_DataEmissione, TIPO_CAMPO.DATA), DefCampo(frm_ProfiloPersonale_DataScadenza, TIPO_CAMPO.DATA)))

        Return lista
    End Function

#End Region

#Region " Costruttore e caricamento "

    Public Sub New(ByVal agent As CBelleno, ByVal guida As Boolean, ByVal news As Boolean, ByVal intro As Boolean)
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        m_agent = agent
        m_guida = guida
        m_news = news
        m_intro = intro
    End Sub

    Private Sub frmBelleno_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = icoForm
            Me.Text = strProductName
            Localize()
            ApplicaLayout()
            CaricaAlbero()
            MostraVista(NodeToOpen = VISTA_IDENTITA)
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub Localize()
        mnuVisualizza.Text = frm_belleno_mn_visualizza
        mnuToolbar.Text = frm_belleno_mn_toolbar
        mnuTreeView.Text = frm_belleno_mn_treeview
        mnuListView.Text = frm_belleno_mn_listview
        mnuTestiToolbar.Text = frm_belleno_mn_visualizzatestitoolbar
        mnuAiuto.Text = frm_Agent_mnu_Help
        mnuGuida.Text = frm_belleno_hlp_StartGuide
        mnuNews.Text = frm_Agent_mnu_DisplayNews.Replace("[Belleno]", strProductName)
        mnuIntro.Text = frm_Agent_mnu_DisplayIntro
        ' Come nel menu della tray, le voci di aiuto che l'agente non mostra restano nascoste.
        mnuGuida.Visible = m_guida
        mnuNews.Visible = m_news
        mnuIntro.Visible = m_intro
        mnuAiuto.Visible = m_guida Or m_news Or m_intro

        tsbDatabaseAccessi.Text = frm_belleno_tb_databaseaccessi
        tsbIdentitaDigitale.Text = frm_belleno_tb_identitadigitale
        tsbNuovo.Text = frm_belleno_tb_nuovo
        tsbModifica.Text = frm_belleno_tb_modifica
        tsbSalva.Text = frm_belleno_tb_salva
        tsbCancella.Text = frm_belleno_tb_cancella

        grpMacro.Text = frm_belleno_panel_macro_gpdatimacro
        lblNomeMacro.Text = frm_belleno_panel_macro_nomemacro
        lblNomeApp.Text = frm_belleno_panel_macro_nomemapp
        lblIndInternet.Text = frm_belleno_panel_macro_indinternet
        lblDataReg.Text = frm_belleno_panel_macro_datareg
        lblOraReg.Text = frm_belleno_panel_macro_orareg
        chkVisualizzaPwd.Text = frm_belleno_panel_macro_visualizzapwd
        lblNote.Text = frm_belleno_panel_macro_note

        ' Le voci delle dimensioni delle icone, uguali per barra, albero ed elenco.
        Dim testi() As String = {frm_belleno_mn_iconeextrapiccole, frm_belleno_mn_iconepiccole, frm_belleno_mn_iconemedie, frm_belleno_mn_iconelarghe, frm_belleno_mn_iconeextralarghe}
        For Each menu As ToolStripMenuItem In New ToolStripMenuItem() {mnuToolbar, mnuTreeView, mnuListView}
            menu.DropDownItems.Clear()
            For i As Integer = 0 To DIMENSIONI.Length - 1
                Dim voce As New ToolStripMenuItem(testi(i))
                voce.Tag = DIMENSIONI(i)
                AddHandler voce.Click, AddressOf mnuDimensione_Click
                menu.DropDownItems.Add(voce)
            Next
        Next
        mnuToolbar.DropDownItems.Add(New ToolStripSeparator())
        mnuToolbar.DropDownItems.Add(mnuTestiToolbar)
    End Sub

#End Region

#Region " Layout (impostazioni di CConfig) "

    ' Un valore di CConfig in pixel, o il predefinito se non è un numero accettabile.
    Private Shared Function Pixel(ByVal valore As String, ByVal predefinito As Integer, Optional ByVal massimo As Integer = 128) As Integer
        Dim n As Integer
        If Integer.TryParse(valore, n) AndAlso n >= 8 AndAlso n <= massimo Then Return n
        Return predefinito
    End Function

    ' Un'immagine del tema di CConfig.IconStyle, o quella "default" (le immagini sono segnaposto).
    Private Function Immagine(ByVal nome As String, ByVal px As Integer) As Image
        Dim img As Image = Nothing
        Try
            img = CType(CImage.GetResource(nome & "_" & px & "_" & configMnk.IconStyle), Image)
            If img Is Nothing Then img = CType(CImage.GetResource("default"), Image)
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        If img Is Nothing Then img = imgForm
        If img Is Nothing Then img = New Bitmap(px, px)
        Return img
    End Function

    Private Sub RiempiImmagini(ByVal il As ImageList, ByVal px As Integer, ByVal ParamArray nomi() As String)
        il.Images.Clear()
        il.ImageSize = New Size(px, px)
        For Each nome As String In nomi
            il.Images.Add(nome, Immagine(nome, px))
        Next
    End Sub

    ''' <summary>
    ''' Applica IconTbSize, TbText ("3": immagine e testo, come ToolStripItemDisplayStyle), IconTvSize,
    ''' IconLvSize e SplitDistance di main.configMnk.
    ''' </summary>
    Private Sub ApplicaLayout()
        Dim tb As Integer = Pixel(configMnk.IconTbSize, 48)
        Dim tv As Integer = Pixel(configMnk.IconTvSize, 32)
        Dim lv As Integer = Pixel(configMnk.IconLvSize, 48)
        Dim conTesto As Boolean = configMnk.TbText = "3" OrElse configMnk.TbText = "1"

        tsMain.ImageScalingSize = New Size(tb, tb)
        tsbDatabaseAccessi.Image = Immagine("database", tb)
        tsbIdentitaDigitale.Image = Immagine("identita", tb)
        tsbNuovo.Image = Immagine("nuovo", tb)
        tsbModifica.Image = Immagine("modifica", tb)
        tsbSalva.Image = Immagine("salva", tb)
        tsbCancella.Image = Immagine("cancella", tb)
        For Each voce As ToolStripItem In tsMain.Items
            If TypeOf voce Is ToolStripButton Then
                voce.DisplayStyle = If(conTesto, ToolStripItemDisplayStyle.ImageAndText, ToolStripItemDisplayStyle.Image)
            End If
        Next
        mnuTestiToolbar.Checked = conTesto

        RiempiImmagini(ilAlbero, tv, NODO_ACCESSI, "cartella", "macro")
        RiempiImmagini(ilTabelle, lv, "tabella")
        lvTabelle.View = If(lv >= 32, View.LargeIcon, View.SmallIcon)

        SpuntaDimensione(mnuToolbar, tb)
        SpuntaDimensione(mnuTreeView, tv)
        SpuntaDimensione(mnuListView, lv)

        Dim distanza As Integer = Pixel(configMnk.SplitDistance, 279, 2000)
        If distanza < scMain.Width - scMain.Panel2MinSize Then scMain.SplitterDistance = distanza
    End Sub

    Private Shared Sub SpuntaDimensione(ByVal menu As ToolStripMenuItem, ByVal px As Integer)
        For Each voce As ToolStripItem In menu.DropDownItems
            If TypeOf voce Is ToolStripMenuItem AndAlso voce.Tag IsNot Nothing Then CType(voce, ToolStripMenuItem).Checked = (CInt(voce.Tag) = px)
        Next
    End Sub

    ''' <summary>Salva le impostazioni della finestra in CConfig (SetTreeConfig chiama SaveCryptoXML).</summary>
    Private Sub SalvaLayout()
        Try
            MdlXmlManage.SetTreeConfig(New Object() {scMain.SplitterDistance.ToString(), configMnk.IconTvSize, configMnk.IconLvSize, configMnk.IconTbSize, configMnk.TbText})
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub mnuDimensione_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim voce As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim px As String = CStr(voce.Tag)
        If voce.OwnerItem Is mnuToolbar Then
            configMnk.IconTbSize = px
        ElseIf voce.OwnerItem Is mnuTreeView Then
            configMnk.IconTvSize = px
        Else
            configMnk.IconLvSize = px
        End If
        ApplicaLayout()
        SalvaLayout()
    End Sub

    Private Sub mnuTestiToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTestiToolbar.Click
        configMnk.TbText = If(mnuTestiToolbar.Checked, "2", "3")
        ApplicaLayout()
        SalvaLayout()
    End Sub

    Private Sub mnuVoceAiuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGuida.Click, mnuNews.Click, mnuIntro.Click
        Try
            If sender Is mnuGuida Then
                Help.ShowGuida(False)
            ElseIf sender Is mnuNews Then
                Help.ShowNews()
            Else
                Help.ShowIntro()
            End If
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region " Viste e comandi "

    Private Sub MostraVista(ByVal identita As Boolean)
        If identita <> m_vistaIdentita AndAlso Not ConfermaAbbandono() Then Return
        m_vistaIdentita = identita
        tsbDatabaseAccessi.Checked = Not identita
        tsbIdentitaDigitale.Checked = identita
        tvAccessi.Visible = Not identita
        grpMacro.Visible = Not identita AndAlso m_macro IsNot Nothing
        lvTabelle.Visible = identita
        pnlIdentita.Visible = identita
        If identita Then
            CaricaIdentita()
            If lvTabelle.SelectedItems.Count = 0 AndAlso lvTabelle.Items.Count > 0 Then lvTabelle.Items(0).Selected = True
        End If
        AggiornaComandi()
    End Sub

    Private Sub tsbVista_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDatabaseAccessi.Click, tsbIdentitaDigitale.Click
        MostraVista(sender Is tsbIdentitaDigitale)
    End Sub

    Private Sub AggiornaComandi()
        If m_vistaIdentita Then
            Dim pronta As Boolean = m_dati IsNot Nothing AndAlso m_tabella IsNot Nothing
            tsbNuovo.Enabled = pronta
            tsbModifica.Enabled = False
            tsbSalva.Enabled = pronta
            tsbCancella.Enabled = pronta
        Else
            Dim tipo As String = TipoNodo(tvAccessi.SelectedNode)
            Dim cartella As Boolean = m_genericInfo AndAlso tipo = "cartella" AndAlso Modificabile(tvAccessi.SelectedNode)
            tsbNuovo.Enabled = m_genericInfo AndAlso (tipo = NODO_ACCESSI OrElse cartella)
            tsbModifica.Enabled = cartella OrElse tipo = "macro"
            tsbSalva.Enabled = tipo = "macro" AndAlso m_noteModificate
            tsbCancella.Enabled = cartella OrElse tipo = "macro"
        End If
    End Sub

    Private Sub tsbNuovo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbNuovo.Click
        If m_vistaIdentita Then NuovaVoce() Else NuovaCartella()
    End Sub

    Private Sub tsbModifica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbModifica.Click
        ModificaSelezionato()
    End Sub

    Private Sub tsbSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbSalva.Click
        If m_vistaIdentita Then SalvaVoce() Else SalvaNote()
    End Sub

    Private Sub tsbCancella_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCancella.Click
        If m_vistaIdentita Then EliminaVoce() Else EliminaSelezionato()
    End Sub

    Private Function Chiedi(ByVal testo As String, ByVal pulsanti As MessageBoxButtons) As DialogResult
        Return MessageBox.Show(Me, testo, strProductName, pulsanti, MessageBoxIcon.Question)
    End Function

    Private Sub Avvisa(ByVal testo As String, ByVal titolo As String, ByVal icona As MessageBoxIcon)
        MessageBox.Show(Me, testo, titolo, MessageBoxButtons.OK, icona)
    End Sub

    ''' <summary>
    ''' Prima di lasciare le note di una macro o una voce dell'identità non salvate: True se si può
    ''' proseguire (salvate o lasciate), False se l'utente annulla.
    ''' </summary>
    Private Function ConfermaAbbandono() As Boolean
        If m_noteModificate Then
            Select Case Chiedi(msg_tv_save, MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not SalvaNote() Then Return False
                Case DialogResult.No
                    m_noteModificate = False
                Case Else
                    Return False
            End Select
        End If
        If m_voceModificata Then
            Select Case Chiedi(frm_ProfiloPersonale_ToSave, MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not SalvaVoce() Then Return False
                Case DialogResult.No
                    m_voceModificata = False
                Case Else
                    Return False
            End Select
        End If
        Return True
    End Function

    Private Sub frmBelleno_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If m_voceModificata Then
                Select Case Chiedi(frm_ProfiloPersonale_SaveMsg, MessageBoxButtons.YesNoCancel)
                    Case DialogResult.Yes
                        If Not SalvaVoce() Then e.Cancel = True
                    Case DialogResult.No
                        m_voceModificata = False
                    Case DialogResult.Cancel
                        e.Cancel = True
                End Select
            End If
            If Not e.Cancel AndAlso Not ConfermaAbbandono() Then e.Cancel = True
            If Not e.Cancel Then SalvaLayout()
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region " Database degli accessi "

    ''' <summary>
    ''' Ricostruisce l'albero da GenericInfo.dat (LoadMacro vi rigenera le macro di main.macros) e
    ''' seleziona il nodo con il descr dato, o quello selezionato prima.
    ''' </summary>
    Private Sub CaricaAlbero(Optional ByVal daSelezionare As String = Nothing)
        Try
            If daSelezionare Is Nothing AndAlso tvAccessi.SelectedNode IsNot Nothing Then daSelezionare = tvAccessi.SelectedNode.Text
            m_doc = Nothing
            If File.Exists(main.GENERIC_INFO_XML) Then m_doc = MdlXmlManage.LoadMacro(NODO_MACRO)
            m_genericInfo = m_doc IsNot Nothing
            If Not m_genericInfo Then m_doc = AlberoInMemoria()

            m_caricamento = True
            tvAccessi.BeginUpdate()
            tvAccessi.Nodes.Clear()
            AggiungiNodi(tvAccessi.Nodes, m_doc.DocumentElement)
            tvAccessi.EndUpdate()
            m_caricamento = False

            Dim tn As TreeNode = Nothing
            If daSelezionare IsNot Nothing Then tn = CercaNodo(tvAccessi.Nodes, daSelezionare)
            If tn Is Nothing AndAlso tvAccessi.Nodes.Count > 0 Then tn = tvAccessi.Nodes(0)
            m_noteModificate = False
            tvAccessi.SelectedNode = tn
            MostraMacro(tn)
        Catch ex As Exception
            m_caricamento = False
            log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>Senza GenericInfo.dat: le macro sotto un Database-Accessi che non si salva.</summary>
    Private Function AlberoInMemoria() As XmlDocument
        Dim doc As New XmlDocument
        Dim radice As XmlElement = CType(doc.AppendChild(doc.CreateElement("items")), XmlElement)
        Dim accessi As XmlElement = CType(radice.AppendChild(doc.CreateElement(NODO_ACCESSI)), XmlElement)
        accessi.SetAttribute("descr", frm_belleno_tb_databaseaccessi)
        accessi.SetAttribute("editable", "False")
        accessi.SetAttribute("type", "cartella")
        accessi.SetAttribute("isexpanded", "True")
        For i As Integer = 0 To If(main.macros Is Nothing, 0, main.macros.NumeroMacro) - 1
            Dim el As XmlElement = CType(accessi.AppendChild(doc.CreateElement("Macro")), XmlElement)
            el.SetAttribute("descr", main.macros.ListaMacro(i).MacroName)
            el.SetAttribute("editable", "True")
            el.SetAttribute("type", "macro")
        Next
        Return doc
    End Function

    Private Sub AggiungiNodi(ByVal nodi As TreeNodeCollection, ByVal padre As XmlNode)
        For Each figlio As XmlNode In padre.ChildNodes
            Dim el As XmlElement = TryCast(figlio, XmlElement)
            If el Is Nothing OrElse Not el.HasAttribute("descr") Then Continue For
            Dim tn As TreeNode = nodi.Add(el.Name, el.GetAttribute("descr"))
            tn.Tag = el
            Select Case TipoNodo(tn)
                Case NODO_ACCESSI
                    tn.ImageKey = NODO_ACCESSI
                Case "macro"
                    tn.ImageKey = "macro"
                Case Else
                    tn.ImageKey = "cartella"
            End Select
            tn.SelectedImageKey = tn.ImageKey
            AggiungiNodi(tn.Nodes, el)
            If el.GetAttribute("isexpanded") = "True" Then tn.Expand()
        Next
    End Sub

    Friend Shared Function CercaNodo(ByVal nodi As TreeNodeCollection, ByVal testo As String) As TreeNode
        For Each tn As TreeNode In nodi
            If tn.Text = testo Then Return tn
            Dim trovato As TreeNode = CercaNodo(tn.Nodes, testo)
            If trovato IsNot Nothing Then Return trovato
        Next
        Return Nothing
    End Function

    ''' <summary>"Database-Accessi", il type dell'elemento ("cartella", "macro") o "".</summary>
    Private Shared Function TipoNodo(ByVal tn As TreeNode) As String
        If tn Is Nothing OrElse Not TypeOf tn.Tag Is XmlElement Then Return ""
        If tn.Name = NODO_ACCESSI Then Return NODO_ACCESSI
        If Not CType(tn.Tag, XmlElement).HasAttribute("type") Then Return ""
        Return MdlXmlManage.GetItemType(CType(tn.Tag, XmlNode))
    End Function

    Private Shared Function Modificabile(ByVal tn As TreeNode) As Boolean
        Return CType(tn.Tag, XmlElement).HasAttribute("editable") AndAlso MdlXmlManage.IsEditable(CType(tn.Tag, XmlNode))
    End Function

    ' La macro di main.macros mostrata da un nodo: il nome della macro è il testo del nodo.
    Private Shared Function MacroDelNodo(ByVal tn As TreeNode) As CMacro
        If TipoNodo(tn) <> "macro" OrElse main.macros Is Nothing Then Return Nothing
        For i As Integer = 0 To main.macros.NumeroMacro - 1
            If main.macros.ListaMacro(i).MacroName = tn.Text Then Return main.macros.ListaMacro(i)
        Next
        Return Nothing
    End Function

    Private Sub MostraMacro(ByVal tn As TreeNode)
        m_macro = MacroDelNodo(tn)
        grpMacro.Visible = m_macro IsNot Nothing AndAlso Not m_vistaIdentita
        If m_macro IsNot Nothing Then
            m_caricamento = True
            txtNomeMacro.Text = m_macro.MacroName
            txtNomeApp.Text = m_macro.ApplicationName
            txtIndInternet.Text = m_macro.URL
            If IsDate(m_macro.MacroTime) Then
                txtDataReg.Text = CDate(m_macro.MacroTime).ToShortDateString()
                txtOraReg.Text = CDate(m_macro.MacroTime).ToLongTimeString()
            Else
                txtDataReg.Text = m_macro.MacroTime
                txtOraReg.Text = ""
            End If
            ' CMacroCollection non conserva la password: c'è solo se la macro l'ha in memoria.
            txtPassword.Text = m_macro.Password
            chkVisualizzaPwd.Checked = False
            chkVisualizzaPwd.Enabled = m_macro.Password <> ""
            txtNote.Text = m_macro.Notes
            m_caricamento = False
        End If
        m_noteModificate = False
        AggiornaComandi()
    End Sub

    Private Sub tvAccessi_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAccessi.BeforeSelect
        If Not m_caricamento AndAlso Not ConfermaAbbandono() Then e.Cancel = True
    End Sub

    Private Sub tvAccessi_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAccessi.AfterSelect
        If Not m_caricamento Then MostraMacro(e.Node)
    End Sub

    Private Sub tvAccessi_AfterExpandCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAccessi.AfterExpand, tvAccessi.AfterCollapse
        ' Si salva solo per i nodi che hanno lng e isexpanded: AddFolder non li dà alle cartelle.
        Dim el As XmlElement = TryCast(e.Node.Tag, XmlElement)
        If m_caricamento OrElse Not m_genericInfo OrElse el Is Nothing OrElse Not el.HasAttribute("lng") OrElse Not el.HasAttribute("isexpanded") Then Return
        Try
            MdlXmlManage.SetPropertyIsExpanded(el.GetAttribute("lng"), e.Node.IsExpanded.ToString())
            el.SetAttribute("isexpanded", e.Node.IsExpanded.ToString())
        Catch ex As Exception
            log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub txtNote_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNote.TextChanged
        If m_caricamento OrElse m_macro Is Nothing Then Return
        m_noteModificate = txtNote.Text <> m_macro.Notes
        AggiornaComandi()
    End Sub

    Private Sub chkVisualizzaPwd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisualizzaPwd.CheckedChanged
        txtPassword.UseSystemPasswordChar = Not chkVisualizzaPwd.Checked
    End Sub

    ' Nuova cartella: un nodo in modifica sotto il selezionato; il nome si conferma in
    ' AfterLabelEdit.
    Private Sub NuovaCartella()
        Dim padre As TreeNode = tvAccessi.SelectedNode
        If padre Is Nothing OrElse Not tsbNuovo.Enabled Then Return
        m_nuovaCartella = padre.Nodes.Add(frm_belleno_tb_nuovo)
        m_nuovaCartella.ImageKey = "cartella"
        m_nuovaCartella.SelectedImageKey = "cartella"
        padre.Expand()
        tvAccessi.SelectedNode = m_nuovaCartella
        m_nuovaCartella.BeginEdit()
    End Sub

    Private Sub tvAccessi_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvAccessi.BeforeLabelEdit
        ' Si modifica il nome solo della cartella nuova o di una cartella modificabile.
        If e.Node IsNot m_nuovaCartella AndAlso Not (m_genericInfo AndAlso TipoNodo(e.Node) = "cartella" AndAlso Modificabile(e.Node)) Then e.CancelEdit = True
    End Sub

    Private Sub tvAccessi_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvAccessi.AfterLabelEdit
        ' Il testo del nodo non cambia qui: l'albero si ricostruisce da GenericInfo.dat appena
        ' finito l'evento.
        e.CancelEdit = True
        Dim tn As TreeNode = e.Node
        Dim nome As String = If(e.Label Is Nothing, Nothing, e.Label.Trim())
        If tn Is m_nuovaCartella Then
            ' Confermato senza cambiarlo, vale il nome proposto.
            If e.Label Is Nothing Then nome = tn.Text
            m_nuovaCartella = Nothing
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 Dim padre As TreeNode = tn.Parent
                                                 tn.Remove()
                                                 If Not String.IsNullOrEmpty(nome) Then AggiungiCartella(padre, nome)
                                             End Sub))
        ElseIf Not String.IsNullOrEmpty(nome) AndAlso nome <> tn.Text Then
            Me.BeginInvoke(New MethodInvoker(Sub() RinominaCartella(tn, nome)))
        End If
    End Sub

    ' Un nome di cartella diventa nome di elemento XML (spazi in "-") e descr: entrambi unici,
    ' perché MdlXmlManage prende il primo elemento con quel nome.
    Private Function NomeCartellaValido(ByVal nome As String, ByVal nuovoElemento As Boolean) As Boolean
        If String.IsNullOrEmpty(nome) Then Return False
        For Each el As XmlElement In m_doc.GetElementsByTagName("*")
            If el.GetAttribute("descr") = nome Then Return False
        Next
        If nuovoElemento Then
            Try
                XmlConvert.VerifyName(nome.Replace(" ", "-"))
            Catch ex As XmlException
                Return False
            End Try
            If m_doc.GetElementsByTagName(nome.Replace(" ", "-")).Count > 0 Then Return False
        End If
        Return True
    End Function

    ''' <summary>Crea la cartella nome sotto padre in GenericInfo.dat. True se creata.</summary>
    Friend Function AggiungiCartella(ByVal padre As TreeNode, ByVal nome As String) As Boolean
        Try
            If Not m_genericInfo OrElse Not NomeCartellaValido(nome, True) Then Return False
            ' AddFolder aggiunge il nodo a padre.Nodes solo dopo aver salvato il file.
            Dim prima As Integer = padre.Nodes.Count
            MdlXmlManage.AddFolder(padre, nome)
            Dim creata As Boolean = padre.Nodes.Count > prima
            CaricaAlbero(If(creata, nome, padre.Text))
            Return creata
        Catch ex As Exception
            log.Error("#8# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>Dà il nome nuovo (descr) alla cartella del nodo. True se rinominata.</summary>
    Friend Function RinominaCartella(ByVal tn As TreeNode, ByVal nome As String) As Boolean
        Try
            If Not NomeCartellaValido(nome, False) Then Return False
            ' ModFolderName cerca la cartella dal testo attuale del nodo.
            MdlXmlManage.ModFolderName(tn, nome)
            CaricaAlbero(nome)
            Return tvAccessi.SelectedNode IsNot Nothing AndAlso tvAccessi.SelectedNode.Text = nome
        Catch ex As Exception
            log.Error("#9# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>Modifica il nodo selezionato: rinomina la cartella, o la macro con frmEditMacro.</summary>
    Friend Sub ModificaSelezionato()
        Dim tn As TreeNode = tvAccessi.SelectedNode
        If Not tsbModifica.Enabled OrElse tn Is Nothing Then Return
        If TipoNodo(tn) = "macro" Then
            ModificaMacro(tn)
        Else
            tn.BeginEdit()
        End If
    End Sub

    Private Sub ModificaMacro(ByVal tn As TreeNode)
        Try
            Dim macro As CMacro = MacroDelNodo(tn)
            If macro Is Nothing Then Return
            Dim toolbar As Boolean = CBool(macro.IsToolBarMacro)
            Dim frm As New frmEditMacro(macro.MacroName, toolbar)
            ' La scelta dell'accesso automatico delle macro della toolbar sta nel loro file
            ' (TBMacroFile) e CMacroCollection.Modify non la riceve: la casella resta disattivata.
            frm.AutoFill = 2
            frm.ShowDialog(Me)
            Dim nome As String = frm.RenameMacro
            frm.Dispose()
            ' Per la toolbar frmEditMacro mostra solo la parte dopo "·": il sito resta.
            If toolbar AndAlso macro.MacroName.IndexOf("·") >= 0 Then
                nome = macro.MacroName.Substring(0, macro.MacroName.IndexOf("·") + 1) & " " & nome
            End If
            ' Annulla lascia il nome com'era.
            If String.IsNullOrEmpty(nome) OrElse nome = macro.MacroName Then Return
            If main.macros.IsPresent(nome) Then
                Avvisa(frm_Agent_msg_NomeMacroPresente1 & nome & frm_Agent_msg_NomeMacroPresente2, strProductName, MessageBoxIcon.Warning)
                Return
            End If
            If SalvaMacro(macro, nome, txtNote.Text) Then CaricaAlbero(nome)
        Catch ex As Exception
            log.Error("#10# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ' CMacroCollection.Modify con il nome e le note dati; riscrive macro.dat.
    Private Function SalvaMacro(ByVal macro As CMacro, ByVal nome As String, ByVal note As String) As Boolean
        Dim nuova As New CMacro
        nuova.ApplicationName = macro.ApplicationName
        nuova.FileName = macro.FileName
        nuova.MacroFileName = macro.MacroFileName
        nuova.URL = macro.URL
        nuova.MacroTime = macro.MacroTime
        nuova.MacroName = nome
        nuova.Notes = note
        If main.macros.Modify(macro, nuova) = 1 Then
            m_noteModificate = False
            Return True
        End If
        log.Warn("Modifica della macro " & macro.MacroName & " non riuscita")
        Return False
    End Function

    Private Function SalvaNote() As Boolean
        If m_macro Is Nothing OrElse Not m_noteModificate Then Return True
        If Not SalvaMacro(m_macro, m_macro.MacroName, txtNote.Text) Then Return False
        CaricaAlbero(m_macro.MacroName)
        Return True
    End Function

    ''' <summary>Elimina, dopo conferma, la cartella o la macro selezionata.</summary>
    Friend Sub EliminaSelezionato()
        Dim tn As TreeNode = tvAccessi.SelectedNode
        If Not tsbCancella.Enabled OrElse tn Is Nothing Then Return
        Try
            If TipoNodo(tn) = "macro" Then
                Dim macro As CMacro = MacroDelNodo(tn)
                If macro Is Nothing OrElse Chiedi(msg_delete_node, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                m_noteModificate = False
                ' Remove cerca la macro (e per la toolbar la versione) dal testo del nodo.
                Dim eliminata As Boolean = main.macros.Remove(tn, CBool(macro.IsToolBarMacro)) = 1
                CaricaAlbero(If(tn.Parent Is Nothing, Nothing, tn.Parent.Text))
                If Not eliminata Then Avvisa(msg_delete_node_fail, strProductName, MessageBoxIcon.Warning)
            Else
                If Chiedi(msg_tv_delete_node, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
                Dim elemento As String = tn.Name
                MdlXmlManage.DelFolder(tn, tn.Text)
                CaricaAlbero(If(tn.Parent Is Nothing, Nothing, tn.Parent.Text))
                If m_doc.GetElementsByTagName(elemento).Count > 0 Then Avvisa(msg_delete_node_fail, strProductName, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            log.Error("#11# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

#End Region

#Region " Identità digitale "

    ''' <summary>
    ''' Legge identita.mdat dalla cartella delle macro dell'utente (CBelleno.PathMacro, cioè
    ''' main.macroFilePath più il seriale del certificato), o lo crea con tutte le tabelle.
    ''' </summary>
    Private Sub CaricaIdentita()
        If m_identita IsNot Nothing Then Return
        Try
            m_tabelle = DefinisciTabelle()
            lvTabelle.Items.Clear()
            For Each t As Tabella In m_tabelle
                lvTabelle.Items.Add(t.Nome, t.Titolo, "tabella")
            Next

            Dim cartella As String = If(m_agent IsNot Nothing, m_agent.PathMacro, main.macroFilePath & main.mnkCertificato(""))
            ' CIdentita toglie l'ultimo carattere del percorso prima di aggiungere il file.
            m_identita = New CIdentita(cartella & "\")
            Dim nomi As New ArrayList
            Dim dimensioni As New ArrayList
            If m_identita.LeggiDati() Then
                m_dati = m_identita.Dati
                ' Le tabelle che un file più vecchio non ha.
                For Each t As Tabella In m_tabelle
                    If Not m_dati.Tables.Contains(t.Nome) Then
                        nomi.Add(t.Nome)
                        dimensioni.Add(t.NumeroColonne())
                    End If
                Next
                If nomi.Count > 0 Then m_identita.CreateFileXml(nomi, dimensioni)
            ElseIf Not File.Exists(m_identita.PathDAT) Then
                For Each t As Tabella In m_tabelle
                    nomi.Add(t.Nome)
                    dimensioni.Add(t.NumeroColonne())
                Next
                m_dati = m_identita.CreateFileXml(nomi, dimensioni)
            Else
                ' Il file c'è ma non si decifra: non lo si sovrascrive.
                m_dati = Nothing
                Avvisa(frm_ProfiloPersonale_Error, strProductName, MessageBoxIcon.Error)
                Return
            End If
            ' I campi aggiunti in fondo a una tabella.
            For Each t As Tabella In m_tabelle
                While m_dati.Tables(t.Nome).Columns.Count < t.NumeroColonne()
                    m_dati.Tables(t.Nome).Columns.Add()
                End While
            Next
        Catch ex As Exception
            m_dati = Nothing
            log.Error("#12# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub lvTabelle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTabelle.SelectedIndexChanged
        If m_caricamento OrElse lvTabelle.SelectedIndices.Count = 0 Then Return
        Dim t As Tabella = m_tabelle(lvTabelle.SelectedIndices(0))
        If t Is m_tabella Then Return
        If Not ConfermaAbbandono() Then
            m_caricamento = True
            lvTabelle.Items(m_tabelle.IndexOf(m_tabella)).Selected = True
            m_caricamento = False
            Return
        End If
        MostraTabella(t)
    End Sub

    Private Sub MostraTabella(ByVal t As Tabella)
        m_tabella = t
        lblVoci.Text = t.Lista
        lblCampi.Text = t.Titolo
        CostruisciCampi(t)
        If m_dati IsNot Nothing Then MostraVoce(0) Else AggiornaComandi()
    End Sub

    ' Un'etichetta e un controllo per campo (con "..." per date e importi), nell'ordine delle
    ' colonne; le sezioni sono solo intestazioni.
    Private Sub CostruisciCampi(ByVal t As Tabella)
        pnlCampi.SuspendLayout()
        pnlCampi.Controls.Clear()
        m_campi.Clear()
        Dim y As Integer = 6
        For Each c As Campo In t.Campi
            Dim lbl As New Label
            lbl.Text = c.Etichetta
            lbl.Location = New Point(8, y + 3)
            lbl.Size = New Size(180, 16)
            pnlCampi.Controls.Add(lbl)
            If c.Tipo = TIPO_CAMPO.SEZIONE Then
                lbl.Font = New Font(Me.Font, FontStyle.Bold)
                lbl.Location = New Point(4, y + 6)
                y += 26
                Continue For
            End If
            Dim ctl As Control
            If c.Tipo = TIPO_CAMPO.SCELTA Then
                Dim cb As New ComboBox
                cb.Items.AddRange(c.Scelte)
                ctl = cb
            Else
                ctl = New TextBox
            End If
            ctl.Location = New Point(190, y)
            ctl.Size = New Size(220, 20)
            ctl.Tag = c
            AddHandler ctl.TextChanged, AddressOf Campo_TextChanged
            pnlCampi.Controls.Add(ctl)
            If c.Tipo = TIPO_CAMPO.DATA OrElse c.Tipo = TIPO_CAMPO.MESE_ANNO OrElse c.Tipo = TIPO_CAMPO.IMPORTO Then
                Dim btn As New Button
                btn.Text = "..."
                btn.Location = New Point(414, y - 1)
                btn.Size = New Size(28, 22)
                btn.Tag = ctl
                AddHandler btn.Click, AddressOf Campo_Scegli
                pnlCampi.Controls.Add(btn)
            End If
            m_campi.Add(ctl)
            y += 26
        Next
        pnlCampi.ResumeLayout()
    End Sub

    ''' <summary>I controlli dei campi della voce mostrata, nell'ordine delle colonne.</summary>
    Friend ReadOnly Property Campi() As List(Of Control)
        Get
            Return m_campi
        End Get
    End Property

    Private Function Valore(ByVal riga As DataRow, ByVal colonna As Integer) As String
        If colonna >= riga.Table.Columns.Count OrElse IsDBNull(riga(colonna)) Then Return ""
        Return CStr(riga(colonna))
    End Function

    Private Sub RiempiVoci()
        m_caricamento = True
        lstVoci.Items.Clear()
        For Each riga As DataRow In m_dati.Tables(m_tabella.Nome).Rows
            Dim nome As String = Valore(riga, 0)
            lstVoci.Items.Add(If(nome = "", frm_ProfiloPersonale_NotPresent, nome))
        Next
        m_caricamento = False
    End Sub

    ' Mostra la voce indice della tabella; -1 è una voce nuova, non ancora salvata.
    Private Sub MostraVoce(ByVal indice As Integer)
        RiempiVoci()
        Dim righe As DataRowCollection = m_dati.Tables(m_tabella.Nome).Rows
        If indice >= righe.Count Then indice = righe.Count - 1
        m_indiceVoce = indice
        m_caricamento = True
        lstVoci.SelectedIndex = indice
        For j As Integer = 0 To m_campi.Count - 1
            m_campi(j).Text = If(indice >= 0, Valore(righe(indice), j), "")
        Next
        m_caricamento = False
        m_voceModificata = False
        AggiornaComandi()
    End Sub

    Private Sub lstVoci_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstVoci.SelectedIndexChanged
        If m_caricamento OrElse lstVoci.SelectedIndex < 0 OrElse lstVoci.SelectedIndex = m_indiceVoce Then Return
        Dim indice As Integer = lstVoci.SelectedIndex
        If Not ConfermaAbbandono() Then
            m_caricamento = True
            lstVoci.SelectedIndex = m_indiceVoce
            m_caricamento = False
            Return
        End If
        MostraVoce(indice)
    End Sub

    Private Sub Campo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not m_caricamento Then m_voceModificata = True
    End Sub

    ' "..." di un campo: la data con frmDate (solo mese e anno per le validità), l'importo con frmMoney.
    Private Sub Campo_Scegli(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctl As Control = CType(CType(sender, Button).Tag, Control)
            Dim c As Campo = CType(ctl.Tag, Campo)
            If c.Tipo = TIPO_CAMPO.IMPORTO Then
                Dim frm As New frmMoney
                If frm.ShowDialog(Me) = DialogResult.OK Then ctl.Text = frm.Money.ToString("N2")
                frm.Dispose()
            Else
                Dim modo As frmDate.VISUALIZZA = If(c.Tipo = TIPO_CAMPO.MESE_ANNO, frmDate.VISUALIZZA.MA, frmDate.VISUALIZZA.GMA)
                Dim frm As New frmDate(modo, ctl.Text)
                If frm.ShowDialog(Me) = DialogResult.OK Then ctl.Text = frm.DataImpostata.ToShortDateString()
                frm.Dispose()
            End If
        Catch ex As Exception
            log.Error("#13# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Shared Function EmailValida(ByVal testo As String) As Boolean
        Return Regex.IsMatch(testo, "^[^@\s]+@[^@\s]+\.[^@\s]+$")
    End Function

    Private Function VoceVuota(ByVal riga As DataRow) As Boolean
        For j As Integer = 0 To riga.Table.Columns.Count - 1
            If Valore(riga, j) <> "" Then Return False
        Next
        Return True
    End Function

    ''' <summary>Prepara una voce nuova; si scrive in identita.mdat con Salva.</summary>
    Friend Sub NuovaVoce()
        If m_dati Is Nothing OrElse m_tabella Is Nothing OrElse Not ConfermaAbbandono() Then Return
        Dim righe As DataRowCollection = m_dati.Tables(m_tabella.Nome).Rows
        ' CreateFileXml lascia in ogni tabella una riga vuota: è la prima voce da compilare.
        Dim vuota As Boolean = righe.Count = 1 AndAlso VoceVuota(righe(0))
        If Not vuota AndAlso righe.Count >= MAX_VOCI Then
            Avvisa(frm_ProfiloPersonale_MaxItem, frm_ProfiloPersonale_Error, MessageBoxIcon.Warning)
            Return
        End If
        If Chiedi(frm_ProfiloPersonale_NewMsg, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
        MostraVoce(If(vuota, 0, -1))
        If m_campi.Count > 0 Then m_campi(0).Focus()
    End Sub

    ''' <summary>Scrive la voce mostrata in identita.mdat (CIdentita.InserisciDati). True se salvata.</summary>
    Friend Function SalvaVoce() As Boolean
        Try
            If m_dati Is Nothing OrElse m_tabella Is Nothing Then Return False
            If m_campi(0).Text.Trim() = "" Then
                Avvisa(frm_ProfiloPersonale_InsertName, frm_ProfiloPersonale_Error, MessageBoxIcon.Warning)
                m_campi(0).Focus()
                Return False
            End If
            For Each ctl As Control In m_campi
                If CType(ctl.Tag, Campo).Tipo = TIPO_CAMPO.EMAIL AndAlso ctl.Text.Trim() <> "" AndAlso Not EmailValida(ctl.Text.Trim()) Then
                    Avvisa(frm_ProfiloPersonale_WrongEmail, frm_ProfiloPersonale_Error, MessageBoxIcon.Warning)
                    ctl.Focus()
                    Return False
                End If
            Next
            Dim tabella As DataTable = m_dati.Tables(m_tabella.Nome)
            If m_indiceVoce < 0 AndAlso tabella.Rows.Count >= MAX_VOCI Then
                Avvisa(frm_ProfiloPersonale_MaxItem, frm_ProfiloPersonale_Error, MessageBoxIcon.Warning)
                Return False
            End If
            Dim riga As DataRow = tabella.NewRow()
            For j As Integer = 0 To tabella.Columns.Count - 1
                If j < m_campi.Count Then
                    riga(j) = m_campi(j).Text.Trim()
                Else
                    riga(j) = If(m_indiceVoce >= 0, Valore(tabella.Rows(m_indiceVoce), j), "")
                End If
            Next
            Dim indice As Integer = m_indiceVoce
            If indice < 0 Then
                indice = tabella.Rows.Count
                m_identita.InserisciDati(m_dati, m_tabella.Nome, riga, indice)
            Else
                m_identita.InserisciDati(m_dati, m_tabella.Nome, riga, indice, True)
            End If
            m_voceModificata = False
            MostraVoce(indice)
            Avvisa(frm_ProfiloPersonale_SaveOk, strProductName, MessageBoxIcon.Information)
            Return True
        Catch ex As Exception
            log.Error("#14# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Avvisa(frm_ProfiloPersonale_Error, strProductName, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Elimina, dopo conferma, la voce mostrata (CIdentita.EliminaDati). L'ultima voce di una
    ''' tabella resta: una tabella senza righe non si scriverebbe in identita.mdat.
    ''' </summary>
    Friend Sub EliminaVoce()
        Try
            If m_dati Is Nothing OrElse m_tabella Is Nothing Then Return
            If m_indiceVoce < 0 Then
                m_voceModificata = False
                MostraVoce(0)
                Return
            End If
            If m_dati.Tables(m_tabella.Nome).Rows.Count <= 1 Then
                Avvisa(frm_ProfiloPersonale_ImpossibleDeleteMsg, frm_ProfiloPersonale_Error, MessageBoxIcon.Warning)
                Return
            End If
            If Chiedi(frm_ProfiloPersonale_DeleteMsg, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            m_identita.EliminaDati(m_dati, m_tabella.Nome, m_indiceVoce)
            m_voceModificata = False
            MostraVoce(Math.Max(0, m_indiceVoce - 1))
        Catch ex As Exception
            log.Error("#15# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
