'**************************************************************************************************************
' IE Events handling
'**************************************************************************************************************
Imports SHDocVw
Imports mshtml
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading


''' <summary>
''' Event sink for one Internet Explorer instance. It records which documents carry a login form,
''' fills them when a page completes, and offers to save credentials when a form is posted.
''' </summary>
Public Class BrowserListener
    Implements SHDocVw.DWebBrowserEvents2
    Private ReadOnly log As log4net.ILog = _
        log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ' required for transform from DWebBrowserEvents2 to DWebBrowserEvents
    Public HWND As Integer = 0
    Public TabHandle As IntPtr = IntPtr.Zero
    Public macroDIR As String

    ''' <summary>
    ''' Holds the browser objects (pDisp) of documents found with a password input and a form. It is
    ''' cleared on a change of macro file, after an autofill, after any form post, and on quit.
    ''' </summary>
    Private mappa As ArrayList = New ArrayList()

    Public nomeFileMacro As String
    ''' <summary>
    ''' Shared by every listener and reset to "" on each NavigateComplete2. While it equals the
    ''' active macro file name, findForminMapByPostdata saves nothing.
    ''' </summary>
    Public Shared justSaved As String   ' serve ad evitare ripetizione del salvataggio dei post autogenerati da belleno

    Private icp As UCOMIConnectionPoint
    Private BrowIcp As UCOMIConnectionPoint
    ''' <summary>
    ''' -1 means no sink is advised on that connection point.
    ''' </summary>
    Private Cookie As Integer = -1
    Private BrowCookie As Integer = -1

    Private lastUrlVisited As String
    Private docComplete As Boolean
    ' conta il numero di autofill sullo stesso file - uno ogni OnNavigateComplete 
    Private LastFormAutoFillCount As Integer
    Private hasForm As Boolean
    Private controllerAllow As Boolean
    Private HistoryChache As CHistoryUrl
    Private browserurl As String

    ''' <summary>
    ''' Vedi la grande documentazione su MSDN "Accessible Object Support in Internet Explorer".
    ''' </summary>
    <DllImport("oleacc.dll", PreserveSig:=False)> _
Public Shared Function ObjectFromLresult( _
        ByVal lResult As System.UIntPtr, _
        <[In](), MarshalAs(UnmanagedType.LPStruct)> ByVal refiid As Guid, _
        ByVal wParam As IntPtr) As <MarshalAs(UnmanagedType.Interface)> Object
    End Function
 
    ''' <summary>
    ''' Il costruttore permette la gestione degli eventi ingologandosi agli eventi della specifica
    ''' istanza di IE associata.
    ''' </summary>
    ''' <param name="IE">Istanza di IE</param>
    ''' <param name="macroFilePath">Percorso del file macro</param>
    ''' <remarks></remarks>
    Sub New(ByVal IE As SHDocVw.InternetExplorer, ByVal macroFilePath As String, _
            ByRef frm As frmController)
        Dim ssc As System.Runtime.InteropServices.UCOMIConnectionPointContainer
        ssc = CType(IE, System.Runtime.InteropServices.UCOMIConnectionPointContainer)
        ssc.FindConnectionPoint(GetType(SHDocVw.DWebBrowserEvents2).GUID, icp)
        ' The cookie is kept for the Unadvise in OnQuit, which detaches this sink from the
        ' browser.
        icp.Advise(Me, Cookie)   ' aggancia questo oggetto all'interfaccia sink, default per FindConnectionPoint
        macroDIR = macroFilePath
        TBUtility.ToolbarEnable = True
        ' A thread name can be set only once and assigning it again throws, so it is set only
        ' while still empty.
        If Thread.CurrentThread.Name Is Nothing Then Thread.CurrentThread.Name = "BrowserListener"
        HistoryChache = New CHistoryUrl

    End Sub

    ''' <summary>
    ''' recuperla l'handle dell'istanza di IE. ritorna Zero in caso di errore per l'handle di IE
    ''' </summary>
    ''' <param name="ParentHandle">Handle della Main window</param>
    ''' <returns>IntPtr or IntPtr.zero</returns>
    Private Function GetIEinstanceFromPTR(ByVal ParentHandle As IntPtr) As IntPtr
        ' Tabbed windows nest TabWindowClass, then Shell DocObject View, then Internet
        ' Explorer_Server; without tabs the first level is absent. FindWindowEx returns the first
        ' matching child, so with several tabs the first TabWindowClass child is used. A missing
        ' level at any depth yields IntPtr.Zero.
        Dim hWnd As IntPtr = IntPtr.Zero

        hWnd = Win32.WindowsManagement.FindWindowEx(ParentHandle, IntPtr.Zero, "TabWindowClass", IntPtr.Zero)
        If Not hWnd.Equals(IntPtr.Zero) Then
            hWnd = Win32.WindowsManagement.FindWindowEx(hWnd, IntPtr.Zero, "Shell DocObject View", IntPtr.Zero)
            If Not hWnd.Equals(IntPtr.Zero) Then
                hWnd = Win32.WindowsManagement.FindWindowEx(hWnd, IntPtr.Zero, "Internet Explorer_Server", IntPtr.Zero)
                If Not hWnd.Equals(IntPtr.Zero) Then
                    'massimo ritorno possibile: 
                    Return hWnd
                End If
            End If
        Else
            hWnd = Win32.WindowsManagement.FindWindowEx(ParentHandle, IntPtr.Zero, "Shell DocObject View", IntPtr.Zero)
            If Not hWnd.Equals(IntPtr.Zero) Then
                hWnd = Win32.WindowsManagement.FindWindowEx(hWnd, IntPtr.Zero, "Internet Explorer_Server", IntPtr.Zero)
                If Not hWnd.Equals(IntPtr.Zero) Then
                    'massimo ritorno possibile:
                    Return hWnd
                End If
            Else
            End If
        End If

        Return IntPtr.Zero

    End Function
    ''' <summary>
    ''' Returns the first TabWindowClass child, or the handle itself when the window has no tabs.
    ''' </summary>
    Public Shared Function getFocusedTab(ByVal ParentHandle As IntPtr) As IntPtr
        Dim hWnd As IntPtr = IntPtr.Zero
        hWnd = Win32.WindowsManagement.FindWindowEx(ParentHandle, IntPtr.Zero, "TabWindowClass", IntPtr.Zero)
        If Not hWnd.Equals(IntPtr.Zero) Then
            Return hWnd
        Else
            Return ParentHandle
        End If

    End Function

    ''' <summary>
    ''' Recupera l'oggetto documento dalla Main window
    ''' </summary>
    ''' <param name="hWnd">Handle della Main window</param>
    ''' <returns>IHTMLDocument2</returns>
    Private Function GetIEDocumentFromWindowHandle(ByVal hWnd As IntPtr) As mshtml.IHTMLDocument2

        Dim ieDoc As mshtml.IHTMLDocument2 = Nothing
        Dim lRes As UIntPtr

        ' The registered WM_HTML_GETOBJECT message makes the server window return an LRESULT,
        ' which ObjectFromLresult turns into the document. SMTO_ABORTIFHUNG with a 1000 ms limit
        ' keeps a hung page from blocking this thread. A zero return, from failure or timeout,
        ' gives Nothing.
        Dim RegisteredMessage As UInt32 = _
            Win32.WindowsManagement.RegisterWindowMessage("WM_HTML_GETOBJECT")

        If Win32.WindowsManagement.SendMessageTimeout(hWnd, _
                                                      RegisteredMessage, _
                                                      UIntPtr.Zero, _
                                                      IntPtr.Zero, _
                                                      Win32.WindowsManagement.SendMessageTimeoutFlags.SMTO_ABORTIFHUNG, _
                                                      1000, _
                                                      lRes).Equals(IntPtr.Zero) Then

            Return Nothing
        Else
            ieDoc = CType(ObjectFromLresult(lRes, GetType(mshtml.IHTMLDocument2).GUID, IntPtr.Zero), mshtml.IHTMLDocument2)
        End If

        Return ieDoc

    End Function

    ''' <remarks>non richiamata</remarks>
    Public Sub Distruggi()
        Me.Finalize()
    End Sub


    Public Sub Uninstall()
        Me.Finalize()
        ' Detaches both sinks from the browser, as OnQuit does.
        If Cookie <> -1 Then icp.Unadvise(Cookie)
        If BrowCookie <> -1 Then BrowIcp.Unadvise(BrowCookie)
        Cookie = -1
        BrowCookie = -1

    End Sub

    ''' <summary>
    ''' Fires before DocumentComplete for the same navigation and resets the per-page state for it.
    ''' The prefix check lets both http and https through.
    ''' </summary>
    Public Sub NavigateComplete2(ByVal pDisp As Object, ByRef URL As Object) Implements SHDocVw.DWebBrowserEvents2.NavigateComplete2


        'evita di rifermi a tutti gli elementi statici che non devono essere trattati (immagini,css,..)
        If Not CType(URL,String).ToLower.StartsWith("http") Then Exit Sub

        Try

            ' GetFileName returns "" on failure, and the rest of the handler still runs with that
            ' value.
            nomeFileMacro = Me.GetFileName()

            browserurl = TBUtility.FileNametoURL(nomeFileMacro)

            If main.urlHideList.ThereIsUrl(browserurl) >= 0 Then
                controllerAllow = False
            Else
                controllerAllow = True
            End If
            'la prima volta che si naviga in un nuovo dominio..
            If IsNothing(lastUrlVisited) Then lastUrlVisited = nomeFileMacro

            ' lastUrlVisited is seeded on first use, so the first page does not count as a change
            ' of macro file.
            If nomeFileMacro <> lastUrlVisited Or LastFormAutoFillCount > 0 Then mappa.Clear()

            ' On a change of macro file, the previous URL is marked as no longer in the browser
            ' and the autofill counter starts again.
            If nomeFileMacro <> lastUrlVisited Then
                HistoryChache.SetInBrowser(TBUtility.FileNametoURL(lastUrlVisited), False)
                LastFormAutoFillCount = 0
                lastUrlVisited = nomeFileMacro
                hasForm = False
            End If

            ' DocumentComplete advises a new document sink each time and keeps only the latest
            ' cookie. That sink is released here before the next document arrives.
            If BrowCookie <> -1 Then
                BrowIcp.Unadvise(BrowCookie)
                BrowCookie = -1
            End If
            BrowserListener.justSaved = ""
        Catch ex As Exception
            log.Info("#NavigateComplete2 Error# : " + ex.ToString())
        End Try

    End Sub


    ''' <summary>
    ''' Gestione evento DocumentComplete: viene inseguito agli eventi del documento ed interviene alla fine dell'analisi
    ''' del documento html da parte di IE. Durante l'analisi della pagina , infatti, vengono scaturiti diversi
    ''' eventi non solo di DocumentComplete ma anche diversi "onclick","onblur" specie su campi "visible". Durante
    ''' si cerca disperatamente la sorg. ma non si trova nessuno HTMLDocumentEvent di CbeforeFormSubmit!
    ''' </summary>
    ''' <param name="pDisp"></param>
    ''' <param name="URL"></param>
    ''' <remarks></remarks>
    Public Sub DocumentComplete(ByVal pDisp As Object, ByRef URL As Object) Implements SHDocVw.DWebBrowserEvents2.DocumentComplete
        ' Each completed document gets its own IEHTMLDocumentEvents sink. Documents that are not
        ' HTML, such as images or style sheets, fail the cast and end in the InvalidCastException
        ' handler without logging.
        Try
            'in questo momento IE si propone di effettuare il  SUBMIT. Potrei semplicemente intervenire sull'ultimo comando del form se in modo silenzioso
            docComplete = True
            Dim doc As mshtml.HTMLDocument = CType(CType(pDisp, SHDocVw.IWebBrowser2).Document, mshtml.HTMLDocument)
            Dim ssc As System.Runtime.InteropServices.UCOMIConnectionPointContainer
            Dim eve As IEHTMLDocumentEvents
            ssc = CType(doc, System.Runtime.InteropServices.UCOMIConnectionPointContainer)
            ssc.FindConnectionPoint(GetType(mshtml.HTMLDocumentEvents2).GUID, BrowIcp)
            eve = New IEHTMLDocumentEvents(doc, nomeFileMacro, HWND, TabHandle)
            BrowIcp.Advise(eve, BrowCookie)
            Dim waitfocuschange As mshtml.HTMLDocumentEvents2_Event

            waitfocuschange = CType(doc, mshtml.HTMLDocumentEvents2_Event)

            ' A document counts only if it has at least one password input and at least one form.
            ' The input need not be inside a form.
            If TBUtility.ToolbarEnable AndAlso ThereIsAForm(doc, Me) _
                Then
                mappa.Add(pDisp)
                ' One history entry per URL; later loads of the same URL reuse it.
                If HistoryChache.Find((browserurl)) < 0 Then HistoryChache.Add(browserurl, False, True)
                hasForm = True
                ShellWindowsListener.ToolBarController.macrofilename = nomeFileMacro
                ShellWindowsListener.ToolBarController.MappaPtr = mappa
                ShellWindowsListener.ToolBarController.LoadMe()
                ' No fill happens when canAutoFill refuses the URL, when the macro file does not
                ' exist, or when this domain has already been filled.
                Dim ritFILL As Boolean = False
                Dim frm As mshtml.HTMLFormElement = Nothing
                ' se devo fare autofill su quella url e se il file esiste e..
                If canAutoFill(browserurl) And _
                    (File.Exists(nomeFileMacro)) Then
                    ' riconosco quale form inserire su quali input
                    Dim Filler As AutoFiller = New AutoFiller(nomeFileMacro, CType(doc, mshtml.HTMLDocumentClass))
                    ' posso fare autofill una sola volta ad ogni refresh per ogni file indipendentemente dalla mappa
                    If LastFormAutoFillCount < 1 Then
                        ritFILL = Filler.Fill(frm, True, 0)

                        ' -------- FORCED FILL --------
                        'in caso non sia autofillato vedere se è un campo EMail
                        If Not Filler.Autofilled Then
                            ' ForceAutofill also increments LastFormAutoFillCount when it fills,
                            ' so a forced fill raises the counter by two. Only zero versus
                            ' non-zero is ever tested.
                            ritFILL = ForceAutofill(doc, Filler, frm)
                        End If
                        ' -------- FORCED FILL --------
                        If Filler.Autofilled Then
                            ' Marks the URL as accessed. With ExpireIE set, this stops canAutoFill
                            ' from filling it again.
                            HistoryChache.SetAccessoEffettuato(browserurl, True)
                            LastFormAutoFillCount += 1
                        End If
                        ' faccio il submit automaticamente se attivo e se ho fatto l'autofill
                        If ritFILL And Filler.Autofilled Then
                            'devono ritornare dopo la prima istanza
                            hasForm = False
                            ' The form is submitted only when Fill reported success and fields
                            ' were actually filled. hasForm is cleared first, so getfocus does not
                            ' show the toolbar for a page being submitted.
                            Dim tb As New TBUtility
                            tb.DoSubmit(frm)
                        End If

                    End If
                    Filler = Nothing
                End If
            End If

            ' This applies only to the tab the toolbar tracks. When this tab is not in the
            ' foreground, the handler ends here, first refocusing the foreground window's tab
            ' unless the toolbar itself holds the foreground. When the tab is in the foreground,
            ' getfocus decides about the toolbar.
            If TabHandle.Equals(ShellWindowsListener.ToolBarController.handleFocused) Then
                If Not TabHandle.ToInt32 = Win32.WindowsManagement.GetForegroundWindow Then
                    If Not ShellWindowsListener.ToolBarController.Handle.Equals(Win32.WindowsManagement.GetForegroundWindow) Then
                        'se la finestra di IE è attiva allora non faccio nulla.. ci penserà la onactivate a bloccarlo..

                        'altrimenti rimetto il focus su la controller se non è IE
                        Dim hwndmain As New IntPtr(Win32.WindowsManagement.GetForegroundWindow)

                        Win32.WindowsManagement.SetForegroundWindow(getFocusedTab(hwndmain))
                    End If


                    Exit Sub
                Else
                    getfocus()
                End If
            End If


        Catch ex1 As InvalidCastException
            'docomplete scatenato dalla prima apertura dei documenti statici (img,htm,css)
        Catch ex As Exception
            log.Debug("#DocumentComplete Error# : " + ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Only form posts carry PostData; plain navigations skip the save check.
    ''' </summary>
    Public Sub BeforeNavigate2(ByVal pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object, ByRef Cancel As Boolean) Implements SHDocVw.DWebBrowserEvents2.BeforeNavigate2

        Dim IEwb As SHDocVw.WebBrowser
        Dim ssdomain, formPosted As String                          'variabile per verificare la presenz e  memorizzare il post su una pagina con più form

        Try
            IEwb = pDisp
            Try
                ' A non-HTML document fails the cast, leaving the domain as "".
                ssdomain = (CType(CType(IEwb, SHDocVw.IWebBrowser2).Document, mshtml.HTMLDocumentClass)).domain
            Catch ex As Exception
                ssdomain = ""
            End Try
            formPosted = ""

            'gestisce solo i form in submit
            If Not IsNothing(PostData) AndAlso TBUtility.saveonsbumbitEnable(nomeFileMacro) Then

                'entra sempre in questo evento, ma chiede il file solo se è un submit, deve prendere la mappa SOLO se presente post (posizione 11
                ' in flags) e se ToolbarEnable e se vuole salvare il Form in Base al ForAcessPoint
                If TBUtility.ToolbarEnable Then
                    ' Decoded as UTF-8, leaving out the final byte of the buffer.
                    formPosted = System.Text.Encoding.UTF8.GetString(CType(PostData, Byte()), 0, CType(PostData, Byte()).Length - 1)
                    'Se trova il form ravelevante lo metto a tbSaveonSubmit, altrimenti lo salva non relevant
                    Me.findForminMapByPostdata(formPosted, mappa, nomeFileMacro, ssdomain)
                End If

                'In ogni caso sul navigate ferma il controllo dell'iterazione e svuoto la mappa..
                hasForm = False
                ' After any post, whether or not anything was saved, the recorded documents are
                ' dropped so they are not matched against a later post.
                mappa.Clear()
            End If

            ' With fewer than two recorded documents, hasForm is cleared on every navigation.
            If mappa.Count <= 1 Then hasForm = False

            docComplete = False

        Catch ex As Exception
            log.Info("#BeforeNavigate2 Error# : " + ex.ToString())
        End Try

    End Sub

    Public Sub OnQuit() Implements SHDocVw.DWebBrowserEvents2.OnQuit
        ' Releases both sinks and returns both cookies to -1. The document sink is live only
        ' between a DocumentComplete and the next NavigateComplete2.
        icp.Unadvise(Cookie)
        If BrowCookie <> -1 Then BrowIcp.Unadvise(BrowCookie)
        Cookie = -1
        BrowCookie = -1
        mappa.Clear()
        If ShellWindowsListener.ToolBarController.Visible Then ShellWindowsListener.ToolBarController.Hide()

    End Sub

    Public Sub CommandStateChange(ByVal Command As Integer, ByVal Enable As Boolean) Implements SHDocVw.DWebBrowserEvents2.CommandStateChange
    End Sub

    Public Sub ProgressChange(ByVal Progress As Integer, ByVal ProgressMax As Integer) Implements SHDocVw.DWebBrowserEvents2.ProgressChange
    End Sub

    Public Sub StatusTextChange(ByVal Text As String) Implements SHDocVw.DWebBrowserEvents2.StatusTextChange
    End Sub

    Public Sub DownloadBegin() Implements SHDocVw.DWebBrowserEvents2.DownloadBegin
    End Sub

    ''' <remarks>se non presente Cancel=false potrebbe risultare undefined </remarks>
    Public Sub NewWindow2(ByRef ppDisp As Object, ByRef Cancel As Boolean) Implements SHDocVw.DWebBrowserEvents2.NewWindow2
        Dim primo As Integer = 0
    End Sub

    Public Sub TitleChange(ByVal Text As String) Implements SHDocVw.DWebBrowserEvents2.TitleChange
    End Sub

    Public Sub DownloadComplete() Implements SHDocVw.DWebBrowserEvents2.DownloadComplete
    End Sub

#Region "not implemented"
    Public Sub PropertyChange(ByVal szProperty As String) Implements SHDocVw.DWebBrowserEvents2.PropertyChange
    End Sub

    Public Sub OnMenuBar(ByVal MenuBar As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnMenuBar
    End Sub

    Public Sub OnToolBar(ByVal ToolBar As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnToolBar
    End Sub

    Public Sub OnVisible(ByVal Visible As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnVisible
    End Sub

    Public Sub OnStatusBar(ByVal StatusBar As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnStatusBar
    End Sub

    Public Sub OnTheaterMode(ByVal TheaterMode As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnTheaterMode
    End Sub

    Public Sub OnFullScreen(ByVal FullScreen As Boolean) Implements SHDocVw.DWebBrowserEvents2.OnFullScreen
    End Sub
#End Region

    ''' <summary>
    ''' Funzione richiamata ogni volta che un nuovo document è completamente caricato.
    ''' </summary>
    ''' <returns>Il path completo del file in cui salvare la macro</returns>
    ''' <remarks>non è sempre vero che il document sia html (es. immagine: fa la download prima di aprirlo</remarks>
    Public Function GetFileName() As String
        'Prende il nome del domaino e ritorna il path completo + nomefile+".xml.mmnk"

        Dim doc As mshtml.IHTMLDocument2
        Try
            'devo fare la getIEDocument xkè la gestione del fileName deve essere permanente e quindi non legata
            '                                     in questo momento all'evento che invoca questa funzione
            doc = Me.GetIEDocumentFromWindowHandle(Me.GetIEinstanceFromPTR(New IntPtr(HWND)))

            Return macroDIR & doc.domain & ".xml.mmnk"

        Catch ex As Exception
            'gestione errori si spera solo di primo avvio o se non è so di cosa
            log.Info("Getfilename error : " + ex.ToString())

            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Trova sul Document il form per indicare l'inizio di una Macro di Belleno
    ''' </summary>
    ''' <param name="htc">istanza attiva</param>
    ''' <param name="bl">istanza attiva</param> 
    ''' <returns>true - se riscontra almeno un PasswordImput e almeno 1 form </returns>
    ''' <remarks>Viene chiamato dal DocumentComplete, quindi mentre la pagina si è finita di caricare</remarks>
    Public Function ThereIsAForm(ByVal htc As mshtml.HTMLDocumentClass, ByRef bl As BrowserListener) As Boolean
        ' Password inputs and forms are checked across the whole document, and the type comparison
        ' ignores case.
        Dim formfound As Boolean = False
        Dim passinputFound As Boolean = False

        For Each element As Object In htc.getElementsByTagName("INPUT")
            Dim elem As IHTMLElement = CType(element, IHTMLElement)
            If elem.getAttribute("type", 0).ToString.ToUpper.Equals("PASSWORD") Then
                passinputFound = True
            End If
        Next

        If passinputFound And htc.forms.length > 0 Then formfound = True

        ThereIsAForm = formfound

    End Function

    ''' <summary>
    ''' Il metodo analizza i post nella pagina fino a che non trova il form relativo alla POST data. In quel
    ''' caso memorizza le modifiche sul file relativo.
    ''' </summary>
    ''' <param name="strpostdata">Dati della post di IE</param>
    ''' <param name="mappa">Mappa dei Form presenti in Document</param>
    ''' <param name="macrofilename">Nome del file macro attivo</param>
    ''' <param name="PostedDomain">il dominio della pagina cambia a seconda del post fatto! (viene dato prima)</param>
    ''' <returns></returns>
    ''' <remarks>tbsavesubmit</remarks>
    Public Function findForminMapByPostdata(ByVal strpostdata As String, ByVal mappa As ArrayList, ByVal macrofilename As String, ByVal PostedDomain As String) As Boolean
        'Inizializzo l'array dei post alla fine dell'ultimo/unico post postato (COMUNQUE ALLA FINE!)
        Dim arrPosted() As String
        ' Splits the post into name=value pairs and checks every form of every recorded document.
        ' The first form whose posted password is non-empty and not yet registered opens the save
        ' dialog and returns True; nothing else is saved for this post.
        Dim dtForm As DataTable
        Dim tb As TBUtility

        'ancora staccati: pulisce al cambio di pagina ma quando è uno stesso file mantiene i valori doppi!!
        If (justSaved = macrofilename) Then Return False

        'pago in tempo senza fare un classe apposta
        arrPosted = (strpostdata).Split("&"c)
        For i As Integer = 0 To mappa.Count - 1

            Try

                'recupero l'oggetto webbrowser associato al singolo Form
                Dim webbro As Object = Nothing

                ' The browser object is used as it is: the round trip through its IDispatch pointer
                ' (GetIDispatchForObject + GetTypedObjectForIUnknown) gives the same object on Windows and
                ' overflows the stack under Mono.
                webbro = mappa.Item(i)

                Dim doc As mshtml.HTMLDocument = CType(CType(webbro, SHDocVw.IWebBrowser2).Document, _
                    mshtml.HTMLDocument)

                ' Each document is parsed again at post time, so the tables reflect the field
                ' values being sent.
                Dim htmlparser As New HTMLParser(CType(doc, HTMLDocumentClass))
                htmlparser.parseDocument()

                Try

                    ' postdatafound writes the posted values into the rows of dtForm as it matches
                    ' them.
                    For Each dtForm In htmlparser.dsPage.Tables


                        ' tolto... poi controllerà se è stato fatto anche se stesso file stesso utente, quindi per tranquillità non li toglie (3/25/2009 10:09:50 PM)
                        'salvo con stesso utente e password ma solo una volta per sessione di IE (macrofile)
                        If postdatafound(arrPosted, dtForm) Then
                            'SAVE SOLO SE CAMBIANO I DATI! AVVISARE CHE NON è MISSION CRITICAL SE NON AUTOSUMBIT
                            If IsANewPassword(arrPosted, macrofilename, dtForm.TableName) Then


                                'nasconde la controller
                                CBelleno.bCanHideController = False
                                ShellWindowsListener.ToolBarController.Hide()
                                Application.EnableVisualStyles()
                                Application.DoEvents()
                                tb = New TBUtility
                                Dim urlWeb As String = Nothing
                                Dim punto As Short
                                Dim Prefisso As String = Nothing

                                Dim ts As New ThreadSaveForm()

                                If Not tb.AutoSubmitEnable(dtForm) Then
                                    ts.autofillValue = 3
                                End If

                                Prefisso = CType(doc, mshtml.DispHTMLDocument).url.Substring(0, CType(doc, mshtml.DispHTMLDocument).url.IndexOf("://"))
                                punto = CType(doc, mshtml.DispHTMLDocument).url.IndexOf("?")
                                ' The save thread gets a copy of the table at FormInSubmit.
                                ts.dataToSave = htmlparser.dsPage.Tables(htmlparser.FormInSubmit).Copy
                                If punto >= 0 Then
                                    ts.url = CType(doc, mshtml.DispHTMLDocument).url.Substring(0, punto)
                                Else
                                    ts.url = CType(doc, mshtml.DispHTMLDocument).url
                                End If
                                ts.filename = macrofilename

                                ' The dialog runs on its own thread while this thread pumps
                                ' messages every 100 ms. Navigation waits in BeforeNavigate2 until
                                ' the dialog thread ends.
                                Dim t As New System.Threading.Thread(AddressOf ts.Launch)
                                t.Name = "tbSaveForm"
                                t.Start()
                                Do
                                    Application.DoEvents()
                                    Thread.Sleep(100)
                                Loop While (t.IsAlive)
                                'mostra la controller
                                CBelleno.bCanHideController = True
                                Return True

                            End If
                        End If

                    Next

                Catch seh As SEHException
                    'Winforms usa le eccezioni SEH persino per l'InvalidCastException!
                    log.Info("#SEHE - findForminMapByPostdata Error# 1: " & seh.ToString())
                    CBelleno.bCanHideController = True
                Catch ex As Exception
                    log.Info("#findForminMapByPostdata Error# 1a: " & ex.ToString())
                    CBelleno.bCanHideController = True
                End Try

            Catch ex1 As Exception
                log.Info("#findForminMapByPostdata Error# 2: " & ex1.ToString())
                CBelleno.bCanHideController = True
            End Try

        Next

        Return False

    End Function

    ''' <summary>
    ''' Verifica se il post trovato sulle pagine attive del browser corrisponde ad una delle pagine salvate
    ''' </summary>
    ''' <param name="arrPostData">PostData da confrontare con l'elenco salvato</param>
    ''' <param name="dtForm">la DataTable del form direttamente preso dalla visibile attiva</param>
    ''' <returns></returns>
    ''' <remarks>potrebbe aver cambiato solo lo username, la password o tutti e due...</remarks>
    Public Function postdatafound(ByVal arrPostData() As String, ByRef dtForm As DataTable) As Boolean

        '0 non trovato, 1 trovato senza password, 2 trovato con password
        Dim ritorno As Boolean = False
        ' Each pair must contain "="; a pair without one throws, and the caller's handler ends
        ' that document's check. UrlDecode turns "a%40b+c" into "a@b c". Returns True if any pair
        ' set a non-empty password field; other matched pairs still change dtForm.
        For j As Integer = 0 To arrPostData.Length - 1

            'recupero il singolo post
            Dim arrPost() As String = arrPostData(j).Split("="c)

            Select Case SearchAndModify(System.Web.HttpUtility.UrlDecode(arrPost(0)), System.Web.HttpUtility.UrlDecode(arrPost(1)), dtForm)
                'non c'è niente da cambiare
                Case 0
                    'modificato normalmente, ma senza password
                Case 1
                    'modificato con password
                Case 2 : ritorno = True

            End Select

        Next

        Return ritorno

    End Function

    ''' <summary>
    ''' Cerca e modifica il singolo post nel DataTable
    ''' </summary>
    ''' <param name="name">campo name della coppia element</param>
    ''' <param name="value">campo value della coppia element</param>
    ''' <param name="dtSource">Il datatable con il form ove cercare i parametri assegnati</param>
    ''' <returns></returns>
    Public Function SearchAndModify(ByVal name As String, ByVal value As String, ByRef dtSource As DataTable) As Integer
        'ritorna 0 se non trovato, 1 se trovato ma non è password, 2 se è passowrd

        For j As Integer = 0 To dtSource.Rows.Count - 1

            ' Only the first row with this name is handled. Radio and checkbox rows become True
            ' only when subvalue equals the posted value, yet still return 1. Example: "pass=abc"
            ' on a password row stores "abc" and returns 2, while "pass=" returns 1.
            If (dtSource.Rows(j)("name") = name) Then
                Select Case dtSource.Rows(j)("type")
                    Case ("radio"), ("checkbox")
                        If (dtSource.Rows(j)("subvalue") = value) Then
                            'trova il caso di radio e checkbox dove il nome (name) è uno stesso campo e il value cambia
                            ' forse è banalmente un caso non trattabile
                            dtSource.Rows(j)("value") = True
                        End If
                    Case Else
                        dtSource.Rows(j)("value") = value
                        'l'aggiornamento è tale che la password inserita non sia vuota
                        If dtSource.Rows(j)("type") = "password" And Not value = "" Then
                            Return 2
                        End If
                End Select
                Return 1

            End If

        Next

        'non l'ha trovato... neanche il salvataggio semplificato può far nulla
        Return 0

    End Function

    Public Function IsANewPassword(ByVal arrPostData() As String, ByVal nomeFileMacro As String, ByVal formname As String) As Boolean
        ' With no macro file, every post counts as new.
        If Not File.Exists(nomeFileMacro) Then Return True

        Dim tbm As New TBMacroFile(nomeFileMacro, "", "", "", 0)
        Dim doc As New XmlDocument
        doc = tbm.Load()
        ' True from checkVersionRegistered means these credentials are already stored, so no save
        ' is offered.
        If tbm.checkVersionRegistered(arrPostData, formname) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Mostra o nasconde la controller in base al form presente nella pagina attiva
    ''' </summary>
    ''' <remarks>
    ''' la gestione del focus è molto ostica da risolvere. Non si riesce ad avere un focusLost
    ''' attendibile.
    ''' 2 casi : 1- tab: ha scavato sull'evento di tabStrip che in effetti manda un segnale forte
    '''         : 2- click sempre tab ma anche botton della croce che porta in un altro tab o chiude
    '''         : 3- click su finestra del programma con due instanze di IE: questo fa modificare il focus e nessun msg è inviato su altre instanze di IE
    ''' </remarks>
    Public Function getfocus() As Boolean

        ' With the toolbar disabled, it is hidden and False is returned.
        If Not TBUtility.ToolbarEnable Then
            ShellWindowsListener.ToolBarController.Hide()
            Return False
        End If

        ' If Ie window can be operated: I have a Sheetbar
        If Not IsNothing(ShellWindowsListener.ToolBarController) Then

            ' Showing the toolbar needs a recorded login document, a macro file name and a
            ' non-empty mappa, plus WantTB and a URL not on urlHideList (controllerAllow). An
            ' already visible toolbar is left as is and False is returned, as on every path
            ' without an explicit Return.
            If hasForm AndAlso (Not nomeFileMacro = "") AndAlso (mappa.Count > 0) Then


                ShellWindowsListener.ToolBarController.macrofilename = nomeFileMacro
                ShellWindowsListener.ToolBarController.MappaPtr = mappa
                ShellWindowsListener.ToolBarController.LoadMe()
                If main.configMnk.WantTB AndAlso Me.controllerAllow Then
                    If Not ShellWindowsListener.ToolBarController.Visible Then
                        ShellWindowsListener.ToolBarController.TopMost = True
                        ShellWindowsListener.ToolBarController.Show()
                        Return True
                    Else
                    End If
                Else
                End If

            Else
                ' No login form on this page, so a visible toolbar is hidden.
                If ShellWindowsListener.ToolBarController.Visible Then
                    ShellWindowsListener.ToolBarController.Hide()
                    Return False
                End If
            End If

        End If

    End Function
    Private Function canAutoFill(ByVal url As String) As Boolean

        ' Refuses only when ExpireIE is set and this URL was already filled, as recorded by
        ' SetAccessoEffettuato in DocumentComplete.
        If configMnk.ExpireIE Then
            If HistoryChache.GetAccessoEffettuato(url) Then
                Return False
            End If
        End If
        Return True
    End Function
    Private Function EsisteInMappa(ByVal url As String) As Boolean
        For i As Integer = 0 To mappa.Count - 1
            Dim webbro As Object = Nothing

            ' The browser object is used as it is: the round trip through its IDispatch pointer
            ' (GetIDispatchForObject + GetTypedObjectForIUnknown) gives the same object on Windows and
            ' overflows the stack under Mono.
            webbro = mappa.Item(i)

            Dim doc As mshtml.HTMLDocument = CType(CType(webbro, SHDocVw.IWebBrowser2).Document, mshtml.HTMLDocument)
            ' The comparison ignores case and must match the whole document URL, query string
            ' included.
            If CType(doc, mshtml.DispHTMLDocument).url.ToLower = url.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function ForceAutofill(ByVal doc As mshtml.HTMLDocument, _
                                  ByRef autoF As AutoFiller, _
                                  ByRef formHandle As HTMLFormElement) As Boolean

        'forced fill: se è abilitato
        If autoF.CanAutoFill Then
            ' facio una prima prova se l'url dichiara l'uso di un AutoForce
            If main.urlForceList.ThereIsUrl(doc.domain) >= 0 Then
                ' Reached only when the filler allows a forced fill. A domain on urlForceList is
                ' filled directly in mode 1.
                Dim ritFILL As Boolean = autoF.Fill(formHandle, False, 1)
                If autoF.Autofilled Then
                    LastFormAutoFillCount += 1
                End If
                Return ritFILL
                '   se non trovo nulla ed è solo uno è un email se ho solo un pass come campo insiste
            ElseIf Me.HowManyPass(doc) = 1 Then

                ' With exactly one password input, the user is asked. After OK the method calls
                ' itself and repeats both checks, so it fills only if the domain is on
                ' urlForceList by then; otherwise the dialog appears again.
                Dim FrmAlert As New frmAlertAutoFill
                FrmAlert.strUrl = doc.domain
                FrmAlert.ShowDialog()

                If FrmAlert.DialogResult = DialogResult.OK Then
                    FrmAlert.Dispose()
                    Return Me.ForceAutofill(doc, autoF, formHandle)

                End If
            End If

        End If
        Return False
    End Function
    Private Function HowManyPass(ByVal htc As mshtml.HTMLDocument) As Integer
        Dim infound As Integer = 0

        For Each element As Object In htc.getElementsByTagName("INPUT")
            Dim elem As IHTMLElement = CType(element, IHTMLElement)
            ' The type comparison ignores case, as in ThereIsAForm.
            If elem.getAttribute("type", 0).ToString.ToUpper.Equals("PASSWORD") Then
                infound += 1
            End If
        Next
        Return infound
    End Function

    Public Sub ClientToHostWindow(ByRef CX As Integer, ByRef CY As Integer) Implements SHDocVw.DWebBrowserEvents2.ClientToHostWindow
    End Sub

    Public Sub FileDownload(ByVal ActiveDocument As Boolean, ByRef Cancel As Boolean) Implements SHDocVw.DWebBrowserEvents2.FileDownload
    End Sub

    Public Sub NavigateError(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean) Implements SHDocVw.DWebBrowserEvents2.NavigateError
    End Sub

    Public Sub NewWindow3(ByRef ppDisp As Object, ByRef Cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String) Implements SHDocVw.DWebBrowserEvents2.NewWindow3
    End Sub

    Public Sub PrintTemplateInstantiation(ByVal pDisp As Object) Implements SHDocVw.DWebBrowserEvents2.PrintTemplateInstantiation
    End Sub

    Public Sub PrintTemplateTeardown(ByVal pDisp As Object) Implements SHDocVw.DWebBrowserEvents2.PrintTemplateTeardown
    End Sub

    Public Sub PrivacyImpactedStateChange(ByVal bImpacted As Boolean) Implements SHDocVw.DWebBrowserEvents2.PrivacyImpactedStateChange
    End Sub

    Public Sub SetPhishingFilterStatus(ByVal PhishingFilterStatus As Integer) Implements SHDocVw.DWebBrowserEvents2.SetPhishingFilterStatus
    End Sub

    Public Sub SetSecureLockIcon(ByVal SecureLockIcon As Integer) Implements SHDocVw.DWebBrowserEvents2.SetSecureLockIcon
    End Sub

    Public Sub UpdatePageStatus(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object) Implements SHDocVw.DWebBrowserEvents2.UpdatePageStatus
    End Sub

    Public Sub WindowClosing(ByVal IsChildWindow As Boolean, ByRef Cancel As Boolean) Implements SHDocVw.DWebBrowserEvents2.WindowClosing
    End Sub

    Public Sub WindowSetHeight(ByVal Height As Integer) Implements SHDocVw.DWebBrowserEvents2.WindowSetHeight
    End Sub

    Public Sub WindowSetLeft(ByVal Left As Integer) Implements SHDocVw.DWebBrowserEvents2.WindowSetLeft
    End Sub

    Public Sub WindowSetResizable(ByVal Resizable As Boolean) Implements SHDocVw.DWebBrowserEvents2.WindowSetResizable
    End Sub

    Public Sub WindowSetTop(ByVal Top As Integer) Implements SHDocVw.DWebBrowserEvents2.WindowSetTop
    End Sub

    Public Sub WindowSetWidth(ByVal Width As Integer) Implements SHDocVw.DWebBrowserEvents2.WindowSetWidth
    End Sub

    Public Sub WindowStateChanged(ByVal dwWindowStateFlags As UInteger, ByVal dwValidFlagsMask As UInteger) Implements SHDocVw.DWebBrowserEvents2.WindowStateChanged
    End Sub
End Class
