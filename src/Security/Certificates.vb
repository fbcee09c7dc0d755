Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.Web.Services2.Security.X509
Imports System.Security.Principal

Imports Belleno.IO
Imports Belleno.Win32
Imports Belleno.Win32.Certificate

Namespace Security

    ''' <summary>
    ''' Contiene tutte le funzionalita' inerenti al processo di Certification 
    ''' come il caricamento del Certificate Authority Belleno per IE e FF, 
    ''' Importazione ed esportazioen di PKSCS#12 (.pfx , .p12)
    '''	
    ''' </summary>
    Public Class Certificates
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        Private Const STORAGE As String = "ROOT"
        Private Const NOME_CERTIFICATE As String = "VelbebexRootCA.cer" ' Nome del certificato di Root CA
        Private Const PKCS_7_ASN_ENCODING As Integer = 65536
        Private Const X509_ASN_ENCODING As Integer = 1
        ''' <summary>
        ''' HRESULT codes have their top bit set, so as signed Integers they are negative.
        ''' </summary>
        Private Const CRYPT_E_EXISTS As Integer = -2146885627 ' Messaggio Microsoft: il certificato esiste gia'
        Private Const E_INVALIDARG As Integer = -2147024809 ' Messaggio Microsoft: Uno o piu' argomenti sono incorretti
        Private Const ERROR_ACCESS_DENIED As Integer = 5 ' Messaggio Microsoft: accesso negato

        Private Const CERT_STORE_ADD_NEW As Integer = 1
        Private Const CERT_STORE_ADD_USE_EXISTING As Integer = 2
        Private Const CERT_STORE_PROV_SYSTEM_A As Integer = 9 'CERT_STORE_PROV_SYSTEM versione ANSI
        Private Const CERT_SYSTEM_STORE_LOCAL_MACHINE_ID As Integer = 2
        Private Const CERT_SYSTEM_STORE_LOCATION_SHIFT As Integer = 16
        ''' <summary>
        ''' 2 shifted left by 16 gives 131072 (0x20000), which opens the machine-wide store rather
        ''' than the current user's.
        ''' </summary>
        Private Const CERT_SYSTEM_STORE_LOCAL_MACHINE As Integer = (CERT_SYSTEM_STORE_LOCAL_MACHINE_ID << CERT_SYSTEM_STORE_LOCATION_SHIFT)

        Private Const CA_STRING_OLD1 As String = "CN=hyperca, DC=velbebex, DC=net"
        Private Const CA_STRING_OLD2 As String = "DC=net, DC=velbebex, CN=hyperca"
        Private Const HYPERCA_STRING As String = "C=IT, O=Velbebex, OU=(c) 2006 Velbebex - For authorized use only, CN=Velbebex Belleno Individual Subscriber CA"
        Private Const HYPER_ROOT As String = "Velbebex Root CA"
        Private Const HYPER_SUB As String = "Velbebex Belleno Individual Subscriber CA"

        ''' <summary>
        ''' Mette in fiducia RootCA che firma i certificati PKCS#12
        ''' </summary>
        ''' <returns>Restituisce TRUE se va tutto bene, FALSE altrimenti</returns>
        Public Shared Function LoadCertRootCA(Optional ByRef exception As String = "") As Boolean
            Try

                Dim hStore As IntPtr = IntPtr.Zero
                Dim storeLoc As String = STORAGE
                ' The provider is passed by number as a pointer-sized value rather than as a name
                ' string. 9 selects the system store provider.
                Dim openStoreType As New IntPtr(CERT_STORE_PROV_SYSTEM_A)
                'Le impostazioni di default sono: storeName = "ROOT" e storeLocation 2 = (CERT_SYSTEM_STORE_LOCAL_MACHINE)
                hStore = CertOpenStore(openStoreType, PKCS_7_ASN_ENCODING Or X509_ASN_ENCODING, Nothing, CERT_SYSTEM_STORE_LOCAL_MACHINE, storeLoc)

                ' Se Vista non entra dentro il ciclo.
                If Not hStore.Equals(IntPtr.Zero) AndAlso Not Sistema.Utility.VersioneWindows().Equals("Vista") Then
                End If


                If Not hStore.Equals(IntPtr.Zero) Then

                    ' The root certificate file must be in the application's startup folder. A
                    ' missing file throws and ends in the catch below.
                    Dim rawData As Byte() = IO.File.FileToByte(Application.StartupPath & "\" & NOME_CERTIFICATE)

                    ' Mette in pCertContext un certificato. 
                    Dim certLength As Integer = rawData.Length
                    Dim buff As IntPtr = Marshal.AllocHGlobal(certLength)
                    Marshal.Copy(rawData, 0, buff, certLength)

                    Dim pCertContext As IntPtr = CertCreateCertificateContext(PKCS_7_ASN_ENCODING Or X509_ASN_ENCODING, buff, certLength)
                    ' The buffer is released right after the context is created, whatever the
                    ' result.
                    Marshal.FreeHGlobal(buff)

                    If pCertContext.Equals(IntPtr.Zero) Then
                        ' Impossibile creare il certificato
                        LoadCertRootCA = False
                    Else

                        ' With CERT_STORE_ADD_USE_EXISTING, a root already in the store is reused
                        ' rather than added again, so repeated calls do not create copies.
                        Dim i As Integer = CertAddCertificateContextToStore(hStore, pCertContext, CERT_STORE_ADD_USE_EXISTING, IntPtr.Zero)

                        ' Zero means failure. The error code is read straight away, before another
                        ' call can overwrite it.
                        If i = 0 Then
                            ' Errore
                            i = Marshal.GetLastWin32Error()

                            ' Every failure, including an existing certificate, leaves the
                            ' function returning False. The cases differ only in what they log.
                            Select Case i
                                Case CRYPT_E_EXISTS
                                    log.Debug("Il certificato esiste già")
                                Case E_INVALIDARG
                                    log.Error("Errore importazione certificato RootCA: E_INVALIDARG")
                                Case ERROR_ACCESS_DENIED
                                    log.Error("Errore importazione certificato RootCA: ERROR_ACCESS_DENIED")
                                Case Else
                                    log.Error("Errore importazione certificato RootCA: " & i.ToString)
                            End Select

                            LoadCertRootCA = False
                        Else
                            LoadCertRootCA = True
                        End If
                    End If

                    ' The context is freed on both the success and failure paths, before the store
                    ' is closed.
                    If Not pCertContext.Equals(IntPtr.Zero) Then
                        ' Liberare il certificato allocato
                        CertFreeCertificateContext(pCertContext)
                    End If
                Else
                    LoadCertRootCA = False
                End If

                If Not hStore.Equals(IntPtr.Zero) Then
                    CertCloseStore(hStore, 0)
                End If

            Catch ex As Exception
                ' On any exception the result is False and the message goes back through the ByRef
                ' parameter. On success that parameter is left as passed in.
                LoadCertRootCA = False
                exception = ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Metodo di importazione del certificato PFX.
        ''' Il metodo ora e' stato leggermente modificato.
        ''' </summary>
        ''' <param name="nomePFX">Percorso completo del certificato</param>
        ''' <param name="pwdPFX">Password per decodificare il certificato</param>
        ''' <param name="pinPFX">Pin del certificato (non utilizzato)</param>
        ''' <returns>Esito dell'importazione del certificato.</returns>
        ''' <remarks>
        ''' Questa funzione, al momento, carica il certificato direttamente sul 
        ''' Internet Explorer tramite la libreria InstallCertDLL di Belleno.
        ''' Null'altro. ^^
        ''' </remarks>
        Public Shared Function ImportaCertificato(ByVal nomePFX As String, ByVal pwdPFX As String, ByVal pinPFX As String) As Integer

            Dim esito As Integer
            Dim bytePFX() As Byte
            Dim frmWaiting1 As frmWaiting
            Try
                ' The waiting window is shown before the file is read, and each branch disposes it
                ' before returning.
                frmWaiting1 = New frmWaiting(main.frm_Agent_Thread_Waiting.Replace("[Belleno]", main.strProductName), -1)
                frmWaiting1.Show()


                bytePFX = File.FileToByte(nomePFX)

                ' Controlla la versione del certificato prima di caricarlo su Internet Explorer
                Select Case main.mnkCertificato.VersioneBelleno

                    ' Only 0, 32 and 130 are passed through; every other code becomes -10, so
                    ' callers of this branch see just those values.
                    Case Certificato.VERSIONE_BELLENO.OFFICE
                        esito = BellenoUtility.ImportCertificate.ImportCertFromMemory(bytePFX, bytePFX.Length, pwdPFX, pinPFX)

                        frmWaiting1.Dispose()
                        frmWaiting1 = Nothing

                        Select Case esito
                            Case 0, 32, 130
                                Return esito

                            Case Else
                                Return -10
                        End Select

                    ' This branch returns the import result unchanged. Only 1 counts as success,
                    ' and the PFX is saved only after that success.
                    Case Certificato.VERSIONE_BELLENO.MOBILE

                        esito = InvioCertificatoDLL(bytePFX, pwdPFX.ToCharArray)
                        If esito = 1 Then
                            log.Info("Certificato caricato con successo.")
                            ' Il certificato è stato caricato con successo.
                            ' Salvo il PFX su disco.
                            CMobile.SalvaNuovoPFX(bytePFX, nomePFX, pwdPFX)
                        End If
                        frmWaiting1.Dispose()
                        frmWaiting1 = Nothing
                        Return esito

                    Case Else
                        frmWaiting1.Dispose()
                        frmWaiting1 = Nothing
                        Return False
                End Select

            Catch ex As Exception
                ' -1 here also covers exceptions from reading the file. InvioCertificatoDLL
                ' returns -1 for its own exceptions, so -1 has more than one source.
                log.Error("#1# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Any exception, including one caused by a Nothing array, is logged and returned as -1.
        ''' </summary>
        Public Shared Function InvioCertificatoDLL(ByVal byteCert() As Byte, ByVal pwd() As Char) As Integer

            Try

                ' The library reads the password up to a NUL (it has no length for it), and a Char()
                ' is passed without one: it is added here.
                Return BellenoUtility.ImportCertificate.ImportPerCertBlob(byteCert, byteCert.Length, (New String(pwd) & ControlChars.NullChar).ToCharArray())

            Catch ex As Exception
                log.Error("#2# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
                Return -1
            End Try


        End Function

        ''' <summary>
        ''' Controlla se esiste taluni certificati nello storage del certificato
        ''' </summary>
        ''' <param name="mySerialNumber">Numero di serie del certificato da cercare nello store</param>
        ''' <returns>Restituisce un codice d'errore:
        ''' 0 = Tutto va bene
        ''' -1 = Certificato non presente nello store { Certificato non caricato su Internet Explorer }
        ''' -2 = Numeri di serie diversi</returns> 
        ''' <remarks>
        ''' Questo metodo assume molta importanza poiche' il controllo 
        ''' viene eseguito all'avvio dell'applicazione e ad intervalli 
        ''' regolari di tempo per verificare come mai è stato revocato, scaduto
        ''' o rimosso.
        ''' Versione 2.0.RD.004 della DLL Bloccasito.
        ''' </remarks>
        Public Shared Function VerificaCertificato(ByVal mySerialNumber As String) As Integer

            Dim strSerialNumber As String = "" ' Ci andrà il numero di serie del certificato installato

            Dim u As Integer ' Dimensione della lista certificati
            Dim i As Integer ' Counter
            Dim trovatoCertificate As Boolean = False

            Try

                Dim store As New X509CertificateStore(X509CertificateStore.StoreProvider.System, PKCS_7_ASN_ENCODING, "MY")
                store.OpenRead()
                Dim certs As X509CertificateCollection = store.Certificates

                u = certs.Count
                i = 0

                ' The loop stops at the first certificate that qualifies. Only that certificate's
                ' serial is compared below, and any later matching certificates are ignored.
                While trovatoCertificate = False AndAlso i < u

                    ' #----------------------------------------#
                    ' # Codice riscritto per la lettura        #
                    ' # partendo dallo storage di sistema      #
                    ' # grazie alla libreria di Microsoft ->   #
                    ' # CERT_STORE_PROV_SYSTEM                 #
                    ' # Verifica certificato: Auth 2.0.2.1.x   #
                    ' # Aree di rischio: Murphy               #
                    ' # Peso del T.I.C.: ---                   #
                    ' # Lavoro handcraft.                      #
                    ' #----------------------------------------#

                    ' Il seriale arriva con numeri invertiti quindi li riordino con il corrispettivo intero.
                    ' e.g. 2C00000 -> 00000C2
                    strSerialNumber = SerialNumberOrdinato(certs.Item(i).GetSerialNumberString)

                    ' Issuers are matched by exact string equality. Both orderings of the old name
                    ' are listed because the issuer name can come in either component order.
                    If (certs.Item(i).GetIssuerName.Equals(CA_STRING_OLD1) OrElse _
                        certs.Item(i).GetIssuerName.Equals(CA_STRING_OLD2)) _
                    OrElse _
                        certs.Item(i).GetIssuerName.Equals(HYPERCA_STRING) Then
                        ' A certificate counts only if it has a non-empty alternative name and its
                        ' reordered serial is non-empty.
                        If Not certs.Item(i).SubjectAlternativeName.Equals("") AndAlso Not strSerialNumber.Equals("") Then trovatoCertificate = True
                    End If
                    i += 1
                End While

                If trovatoCertificate Then

                    ' The comparison is exact and case-sensitive, so mySerialNumber must already
                    ' be in the form SerialNumberOrdinato produces.
                    If strSerialNumber.Equals(mySerialNumber) Then
                        Return 0
                    Else
                        Return -2
                    End If
                Else
                    ' The same -1 comes back when no certificate qualifies and when an exception
                    ' occurs, so callers cannot tell the two apart.
                    Return (-1)
                End If

            Catch ex As Exception
                log.Error("#3# Catturata eccezione:" & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Ritorna la collezione di certificati Belleno nel momento stesso in cui
        ''' si richiede.
        ''' </summary>
        ''' <returns>X509CertificateCollection</returns>
        ''' <remarks></remarks>
        Public Shared Function GetBellenoCertificates() As X509CertificateCollection
            Try

                ' #--------------------------------------------------------------------#
                ' # Recupera tutti i certificati Belleno nel rispetto dei requisiti. #
                ' # Valore restituito: X509CertificateCollection certificates          #
                ' #--------------------------------------------------------------------#

                Dim store As New X509CertificateStore(X509CertificateStore.StoreProvider.System, PKCS_7_ASN_ENCODING, "MY")
                store.OpenRead()
                Dim certs As X509CertificateCollection = store.Certificates

                Dim col As New X509CertificateCollection()

                ' A certificate is kept only if its issuer is one of the listed names and both its
                ' alternative name and raw serial are non-empty.
                For Each cert As X509Certificate In certs
                    If ((cert.GetIssuerName.Equals(CA_STRING_OLD1) OrElse _
                         cert.GetIssuerName.Equals(CA_STRING_OLD2)) OrElse cert.GetIssuerName.Equals(HYPERCA_STRING)) _
                         AndAlso Not cert.SubjectAlternativeName.Equals("") AndAlso Not cert.GetSerialNumberString.Equals("") Then
                        col.Add(cert)
                    End If
                Next

                Return col

            Catch ex As Exception
                ' After an exception the function ends without a Return and yields Nothing, so
                ' callers must handle Nothing as well as an empty collection.
                log.Error("#5# Catturata eccezione:" & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
            End Try
        End Function

        ''' <summary>
        ''' La regola di GetBellenoCertificates per un certificato solo.
        ''' </summary>
        Public Shared Function IsCertificatoBelleno(ByVal cert As X509Certificate) As Boolean
            Return (cert.GetIssuerName.Equals(CA_STRING_OLD1) OrElse cert.GetIssuerName.Equals(CA_STRING_OLD2) OrElse cert.GetIssuerName.Equals(HYPERCA_STRING)) _
                AndAlso Not cert.SubjectAlternativeName.Equals("") AndAlso Not cert.GetSerialNumberString.Equals("")
        End Function


        ''' <summary>
        ''' Ritorna la colezione dei certificati caricati nel PKCS#12 di Internet Exploprer indipendentemente
        ''' dallo issuer e dal subject.
        ''' </summary>
        ''' <returns>X509CertificateCollection</returns>
        ''' <remarks>Versione light di GetBellenoCertificates</remarks>
        Public Shared Function GetAllCertificates() As X509CertificateCollection
            Try
                ' #--------------------------------------------------------------------#
                ' # Recupera tutti i certificati del PKCS12.                           #
                ' # Valore restituito: X509CertificateCollection certificates          #
                ' #--------------------------------------------------------------------#

                Dim store As New X509CertificateStore(X509CertificateStore.StoreProvider.System, PKCS_7_ASN_ENCODING, "MY")
                store.OpenRead()
                Dim certs As X509CertificateCollection = store.Certificates
                Dim certBelleno As New X509CertificateCollection()

                For Each cert As X509Certificate In certs
                    ' Only the two names in HYPER_ROOT and HYPER_SUB are excluded. Every other
                    ' certificate is kept, whatever its issuer or subject.
                    If Not cert.FriendlyDisplayName.Equals(Certificates.HYPER_ROOT) AndAlso Not cert.FriendlyDisplayName.Equals(Certificates.HYPER_SUB) Then
                        certBelleno.Add(cert)
                    End If
                Next



                Return certBelleno

            Catch ex As Exception
                ' As in GetBellenoCertificates, an exception leads to Nothing being returned.
                log.Error("#5# Catturata eccezione:" & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
            End Try
        End Function


        ''' <summary>
        ''' Controlla lo storage per verificare l'autenticità del 
        ''' certificato.
        ''' </summary>
        ''' <param name="strSerialNumberToVerify">Numero di serie
        ''' da confrontare.</param>
        ''' <returns>Restituisce TRUE se trova il Serial Number, FALSE altrimenti</returns>
        ''' <remarks>Funzione eseguita all'avvio dell'applicazione per
        ''' verificare la corretta autenticità del certificato</remarks>
        Public Shared Function CheckSerialNumber(ByVal strSerialNumberToVerify As String) As Boolean
            Dim strSerialNumber As String = "" ' Ci andrà il numero di serie del 
            ' certificato installato
            Try

                ' #--------------------------------------------------------------------#
                ' # Recupera il serial number del certificato Belleno. [BUG HANDCRAFT] #
                ' #--------------------------------------------------------------------#
                ' # Verifica certificato: Auth 2.0.2.1.x   #
                ' # Aree di rischio: Murphy                #
                ' # Peso del T.I.C.: ---                   #
                ' # Lavoro handcraft.                      #
                ' #----------------------------------------#

                Dim u As Integer ' Dimensione della lista certificati
                Dim i As Integer ' Counter
                Dim strSubjectAlternativeName As String

                Dim store As New X509CertificateStore(X509CertificateStore.StoreProvider.System, PKCS_7_ASN_ENCODING, "MY")
                store.OpenRead()
                Dim certs As X509CertificateCollection = store.Certificates

                u = certs.Count
                Dim trovatoCertificate As Boolean = False
                i = 0
                Dim strIssuer As String
                ' The And here does not short-circuit, so both conditions are evaluated on every
                ' pass.
                While i < u And trovatoCertificate = False

                    ' Il seriale arriva con numeri invertiti quindi li riordino con il corrispettivo intero.
                    ' e.g. 2C00000 -> 00000C2
                    strSerialNumber = SerialNumberOrdinato(certs.Item(i).GetSerialNumberString)
                    strIssuer = certs.Item(i).GetIssuerName
                    strSubjectAlternativeName = certs.Item(i).SubjectAlternativeName

                    If (strIssuer.Equals(CA_STRING_OLD1) OrElse _
                        strIssuer.Equals(CA_STRING_OLD2)) _
                    OrElse _
                        strIssuer.Equals(HYPERCA_STRING) Then
                        ' This uses the same qualifying rule as VerificaCertificato: a listed
                        ' issuer, a non-empty alternative name and a non-empty reordered serial.
                        If Not strSubjectAlternativeName.Equals("") AndAlso Not strSerialNumber.Equals("") Then trovatoCertificate = True

                    End If
                    i += 1
                End While

            Catch ex As Exception
                log.Error("#6# Catturata eccezione:" & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
            End Try

            ' This comparison runs even after an exception, using whatever serial the loop read
            ' last.
            If strSerialNumber = strSerialNumberToVerify Then Return True Else Return False

        End Function

        ''' <summary>
        ''' Ordina i numeri seriali filtrati dallo storage. Produce una stringa ordinata.
        ''' Esempio: C200002 -> 00002C2
        ''' Oppure: 11 22 33 44 55 66 -> 665544332211
        ''' </summary>
        ''' <param name="serialNumber">Numero di serie</param>
        ''' <param name="strDiv">Carattere di divisione all'interno della stringa. (opzionale)</param>
        ''' <returns>Ritorna una stringa rovesciata dei valori numerici</returns>
        ''' <remarks> ___NON TOCCARE___ </remarks>
        Public Shared Function SerialNumberOrdinato(ByVal serialNumber As String, Optional ByVal strDiv As String = "") As String
            Try

                ' Inizializzo ArrayList con il contenuto del numero di serie.
                ' Questa lista partendo da 4C000022 deve produrre una stringa uguale così: 00002C2
                ' .. e così via.
                Dim al As New ArrayList
                Dim i As Integer = 0
                ' The serial is cut into two-character pairs. An odd length makes the last
                ' Substring throw, and an empty serial makes al(0) throw, so both cases return ""
                ' from the catch.
                While i < serialNumber.Length
                    al.Add(serialNumber.Substring(i, 2))
                    i += 2
                End While

                Dim strSalt As String

                ' Pairs are reversed only when the running runtime reports version 1.1. On any
                ' other runtime they are joined in their original order, so "112233" comes back as
                ' "112233" (or "11 22 33" with strDiv " "), and as "332211" only under 1.1.
                If System.Environment.Version.Major = 1 AndAlso System.Environment.Version.Minor = 1 Then
                    ' DOT NET 1.1
                    strSalt = CStr(al(al.Count - 1))
                    For i = al.Count - 2 To 0 Step -1
                        ' Callers compare this output with stored serials by exact string match,
                        ' so any change to pair order or separator changes the results of
                        ' VerificaCertificato and CheckSerialNumber.
                        strSalt &= strDiv & al(i)
                    Next
                Else
                    ' DOT NET 2.0
                    strSalt = CStr(al(0))
                    For i = 1 To al.Count - 1 Step 1
                        strSalt &= strDiv & al(i)
                    Next
                End If

                Return strSalt

            Catch ex As Exception
                log.Error("#4# Catturata eccezione:" & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
                Return ""
            End Try

        End Function


    End Class


End Namespace
