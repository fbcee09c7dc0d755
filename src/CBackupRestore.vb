''' <summary>
''' Backs up and restores the user's macro files, either through a transaction on the
''' wsMacro.FileSyn web service or as files in a folder the user picks, and also keeps a trial copy
''' under the startup folder. The public Backup and Restore methods first call GetSupport to choose
''' the destination. For the web service they then call GetInfo and show frmBackupRestore before
''' calling BackupServer or RestoreServer; for a folder they call GetDirectory before BackupPath or
''' RestorePath. Files move between two encryptions: locally they are protected with
''' mnkCertificato.EncryptedKey(myCPin.PIN), and in a backup with myCPin.PIN alone, so every copy
''' decrypts with one key and re-encrypts with the other. Restores other than RestoreTrial write
''' into the staging folder m_restoreFilePath and replace the live folder only while the result is
''' still 0, and the staging folder is deleted in Finally. Every method returns a RESULT whose
''' iEsito is 0 on success and a negative code otherwise.
''' </summary>
Public Class CBackupRestore

#Region " Variable Definition "
    ''' <summary>
    ''' Logger for this class, used mostly by the web-service methods to trace transaction IDs,
    ''' per-macro results and server error codes.
    ''' </summary>
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Name of the backup folder. GetDirectory creates it inside any folder chosen for a backup,
    ''' and it accepts a restore folder only if the folder has exactly this name.
    ''' </summary>
    Private Const DIR_BACKUP As String = "Backup Belleno"
    ''' <summary>
    ''' Appended directly to Application.StartupPath, so the leading backslash is what separates the
    ''' two parts; BackupTrial writes here and RestoreTrial reads from here.
    ''' </summary>
    Private Const DIR_BACKUP_TRIAL As String = "\macros\backup"
    ''' <summary>
    ''' Live macro folder, kept with a trailing backslash by the constructor, because file names are
    ''' appended to it with no separator.
    ''' </summary>
    Private m_pathBackupRestore As String
    ''' <summary>
    ''' Staging folder for restores, always the live folder plus "RESTORE\". RestoreServer and
    ''' RestorePath create it and delete it recursively in Finally, so it must never hold anything
    ''' that has to survive.
    ''' </summary>
    Private m_restoreFilePath As String
    ''' <summary>
    ''' Outcome record returned by every method here. A fresh RESULT has iEsito 0 and Nothing
    ''' strings, so a method that sets no code reports success. The three strings are filled only in
    ''' Catch blocks, with the name of the method that caught the exception.
    ''' </summary>
    Public Structure RESULT
        Dim iEsito As Integer
        Dim strNomeFunzione As String
        Dim strExceptionMsg As String
        Dim strExceptionStack As String
    End Structure
    ''' <summary>
    ''' The value comes from frmChoiceMethod.typeDestination. VELBEBEX selects the sync web service
    ''' and PERSONAL_PATH a folder chosen by the user.
    ''' </summary>
    Private Enum SUPPORT
        VELBEBEX = 0
        PERSONAL_PATH = 1
    End Enum
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Normalises the macro folder so it ends in a backslash and derives the staging path from it.
    ''' Example: "C:\m" gives "C:\m\" and "C:\m\RESTORE\", while "C:\m\" is kept as it is. A Nothing
    ''' argument throws on LastIndexOf, which is logged, and both fields stay Nothing. An empty
    ''' string has its last backslash at -1, which equals Length - 1, so it stays empty and the
    ''' staging path becomes the relative "RESTORE\".
    ''' </summary>
    Public Sub New(ByVal macroPath As String)
        Try
            ' True when the last backslash is not the final character, including when there is no
            ' backslash at all (-1 against Length - 1).
            If Not macroPath.LastIndexOf("\").Equals(macroPath.Length - 1) Then
                Me.m_pathBackupRestore = macroPath & "\"
            Else
                Me.m_pathBackupRestore = macroPath
            End If
            Me.m_restoreFilePath = Me.m_pathBackupRestore & "RESTORE\"
        Catch ex As Exception
            log.Error("#1# Catturata Eccezione: " & ex.Message & vbCrLf & _
                        "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region " Private Methods "
    '----------------------------------------------------------------------
    ' Funzione che effettua il backup sul server
    '----------------------------------------------------------------------
    Private Function BackupServer(ByRef pb As System.Windows.Forms.ProgressBar) As RESULT
        ' Sends every macro of the shared macros collection to the server in one transaction, then
        ' the identity file, then closes with StopBackup. Codes: -6 when the transaction cannot
        ' start; -7 when a macro payload is empty; -8 when a put query fails; -9, -10, -11 or -12
        ' on fatal put errors; -13 or -14 from StopBackup; -15 when some macros were rejected; -1
        ' on any exception.
        Dim res As New RESULT()
        'Dichiaro una istanza della classe del WebService sync file
        Dim syncService As New wsMacro.FileSyn()
        ' A single CampiMacro is reused for every macro; each field is reassigned on each pass, so
        ' no value carries over from the previous macro.
        Dim camposServer As New wsMacro.CampiMacro
        Dim encByte() As Byte = Nothing
        Try
            log.Info("## Avvio Procedura Backup ##")

            'Dichiaro una stringa per la gestione della transazione e la passo per riferimento
            'alla funzione di avvio.
            Dim IdTrans As String
            IdTrans = ""
            Dim startTrans As Boolean
            ' IdTrans is filled through its ByRef argument and must be passed to every later
            ' PutMacro, PutIdentita and StopBackup call of this backup.
            startTrans = syncService.StartTransaction(mnkCertificato("-"), mnkCertificato.Email, _
                                                        IdTrans)
            If Not startTrans Then
                log.Error("Query fallita o certificato non valido")
                res.iEsito = -6
            Else
                'Ottengo l'ID della transazione
                log.Debug("Transazione iniziata - ID: " & IdTrans)
                Dim resPutMacro As Integer
                Dim strPathMacro As String

                Dim ris As Integer
                ' The progress bar runs from 0 to the number of macros and moves one step for each
                ' macro whose put result is handled without aborting.
                log.Info("Presenti n° " & macros.NumeroMacro & " da backappare...")

                With pb
                    .Minimum = 0
                    .Maximum = macros.NumeroMacro
                    .Value = 0
                    .Visible = True
                    .Refresh()
                End With
                ' Collects the MacroName of each macro the server rejected with -5, so the user
                ' can be shown which ones were not saved.
                Dim macroInError As New ArrayList
                macroInError.Clear()
                ' Counts only puts that returned a positive value. StopBackup receives this count,
                ' and its return of 2 is mapped below to -14.
                Dim macroPutted As Integer = 0
                ' Cleared by any fatal put code. It gates only the identity upload and StopBackup:
                ' the For loop itself still goes through every macro.
                Dim continueSending As Boolean = True
                Dim i As Integer
                Dim encNotes As Byte() = Nothing
                Dim notes As String
                Dim strTmp As String
                Dim risMacro As Integer
                For i = 0 To macros.NumeroMacro - 1

                    camposServer.AppName = macros.ListaMacro(i).ApplicationName
                    camposServer.FileName = macros.ListaMacro(i).FileName
                    camposServer.FileSize = macros.ListaMacro(i).FileSize
                    camposServer.MD5 = macros.ListaMacro(i).MD5
                    camposServer.WindowClassName = macros.ListaMacro(i).WindowsClassName
                    camposServer.WindowCaption = macros.ListaMacro(i).WindowCaption
                    camposServer.WindowXPosition = macros.ListaMacro(i).WindowXPosition
                    camposServer.WindowYPosition = macros.ListaMacro(i).WindowYPosition
                    camposServer.URL = macros.ListaMacro(i).URL
                    camposServer.MacroFileName = macros.ListaMacro(i).MacroFileName
                    camposServer.WindowXDim = macros.ListaMacro(i).WindowXDim
                    camposServer.WindowYDim = macros.ListaMacro(i).WindowYDim
                    camposServer.WindowStatus = macros.ListaMacro(i).WindowStatus
                    camposServer.MacroName = macros.ListaMacro(i).MacroName
                    ' MacroTime is stored as a string and parsed with the current culture; a
                    ' string that does not parse throws, and the whole backup ends in the Catch
                    ' with -1.
                    camposServer.MacroTime = Date.Parse(macros.ListaMacro(i).MacroTime)
                    camposServer.FrameName = macros.ListaMacro(i).FrameName
                    camposServer.FrameURL = macros.ListaMacro(i).FrameUrl
                    camposServer.IEToolbarSize = macros.ListaMacro(i).IEToolbarSize

                    'recupero le note decifrate
                    notes = macros.ListaMacro(i).Notes
                    ' Notes are PIN-encrypted only when non-empty. Leaving encNotes as Nothing
                    ' selects the PutMacro overload that takes no notes argument.
                    encNotes = Nothing
                    If notes <> "" Then
                        Cryptography.Utility.EncStrToByte(macros.ListaMacro(i).Notes, encNotes, myCPin.PIN)
                    Else
                        encNotes = Nothing
                    End If
                    encByte = Nothing
                    ' Macros whose application is "iexplorer" (in any letter case) are stored as
                    ' strings, so they are decrypted to text with the local key and re-encrypted
                    ' as bytes with the PIN; the path passed here is MacroFileName as it stands.
                    If macros.ListaMacro(i).ApplicationName.ToLower.Equals("iexplorer") Then
                        'Caricamento file macro XML se la macro è relativa alla Toolbar di IExporer
                        strTmp = ""
                        risMacro = Cryptography.Utility.DecFileInString(strTmp, macros.ListaMacro(i).MacroFileName, mnkCertificato.EncryptedKey(myCPin.PIN))
                        risMacro = Cryptography.Utility.EncStrToByte(strTmp, encByte, myCPin.PIN)

                    Else
                        ' All other macros are read as bytes from the live folder with the local
                        ' key, and the bytes then go through Cryptography.Aes.Encrypt with the PIN
                        ' before sending.
                        risMacro = Cryptography.Utility.DecFileInByte(encByte, m_pathBackupRestore & macros.ListaMacro(i).MacroFileName, mnkCertificato.EncryptedKey(myCPin.PIN))
                        risMacro = Cryptography.Aes.Encrypt(encByte, myCPin.PIN)
                    End If
                    ' An empty payload is not sent and does not advance the progress bar; the code
                    ' -7 is recorded and the loop moves on to the next macro.
                    If encByte.Length = 0 Then
                        res.iEsito = -7
                    Else
                        log.Info("Invio macro n° " & i)

                        'Invio macro
                        If encNotes Is Nothing Then
                            resPutMacro = syncService.PutMacro(IdTrans, camposServer, encByte)
                        Else
                            resPutMacro = syncService.PutMacro(IdTrans, camposServer, encByte, encNotes)
                        End If
                        log.Debug("Risultato invio macro(" & i.ToString & "): " & resPutMacro.ToString())

                        ' Groups the outcomes after which sending goes on: a positive value means
                        ' the macro was stored, -1 a failed query (-8), and -5 a rejection that is
                        ' only listed for the user.
                        Select Case resPutMacro
                            Case -5, -1, Is > 0
                                If resPutMacro > 0 Then
                                    'inserimento riuscito
                                    macroPutted += 1
                                ElseIf resPutMacro = -1 Then
                                    'Query fallita
                                    log.Error("Query fallita")
                                    res.iEsito = -8
                                ElseIf resPutMacro = -5 Then
                                    'C'è stato qualche problema, la macro non è stata inserita
                                    'ma continuo comunque con il prossimo inserimento
                                    log.Error("C'è stato un problema nel backup della macro(" & i.ToString & ")")
                                    macroInError.Add(camposServer.MacroName)
                                End If
                                pb.Value = pb.Value + 1
                                pb.Refresh()
                            ' From here on every code is fatal for the transaction: the result is
                            ' set and continueSending is cleared, so neither the identity nor
                            ' StopBackup is sent.
                            Case -4
                                'Errore: La transazione non è stata inizializzata
                                log.Error("La transazione non è stata inizializzata")
                                res.iEsito = -11
                                continueSending = False
                            Case -3
                                'Errore: Il Serial Number del certificato NON è valido
                                log.Error("Il Serial Number del certificato NON è valido")
                                res.iEsito = -10
                                continueSending = False
                            Case -2
                                'Errore: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro
                                log.Error("Il cliente NON ha acquistato il servizio di sincronizzazione delle macro")
                                res.iEsito = -9
                                continueSending = False
                            Case Else
                                'Errore: Eccezione generica
                                log.Error("Eccezione non gestita")
                                res.iEsito = -12
                                continueSending = False
                        End Select
                    End If
                Next
                ' Reached only when no put returned a fatal code. The identity upload and the
                ' closing call both reuse the same IdTrans.
                If continueSending Then
                    'Backup Identità
                    strPathMacro = m_pathBackupRestore
                    Dim identita As String
                    ' identita.mdat in the live folder holds the identity encrypted with the local
                    ' key. It is sent PIN-encrypted, and afterwards the .xml and .bck files next
                    ' to it are deleted whatever the upload returned. File.Delete does not throw
                    ' when those files are absent.
                    identita = strPathMacro & "identita.mdat"
                    Dim identitapk7 As String = strPathMacro & "identita.xml"
                    Dim identitabk As String = strPathMacro & "identita.bck"

                    Dim identitaByte() As Byte = Nothing

                    If System.IO.File.Exists(identita) Then
                        Dim identitaStr As String = ""
                        Dim risIdentita As Integer
                        risIdentita = Cryptography.Utility.DecFileInString(identitaStr, identita, mnkCertificato.EncryptedKey(myCPin.PIN))
                        risIdentita = Cryptography.Utility.EncStrToByte(identitaStr, identitaByte, myCPin.PIN)
                        ' PutIdentita's codes are only logged; none of them changes res.iEsito, so
                        ' a failed identity upload does not fail the backup.
                        Select Case syncService.PutIdentita(IdTrans, identitaByte)
                            Case -5
                                'Errore: Eccezione generica
                                log.Error("Backup Identità fallita: Eccezione non gestita")
                            Case -4
                                'Errore: Il Serial Number del certificato NON è valido
                                log.Error("Backup Identità fallita: Il Serial Number del certificato NON è valido")
                            Case -3
                                'Errore: La transazione non è stata inizializzata
                                log.Error("Backup Identità fallita: La transazione non è stata inizializzata")
                            Case -2
                                'Errore: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro
                                log.Error("Backup Identità fallita: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro")
                            Case -1
                                'Errore: Query fallita
                                log.Error("Backup Identità fallita: Query fallita")
                            Case 0
                                ' Richiesta eseguita con successo
                        End Select

                        System.IO.File.Delete(identitapk7)
                        System.IO.File.Delete(identitabk)
                    End If


                    Dim configFile As String = Application.StartupPath & "\config.dat"
                    Dim infoFile As String = Application.StartupPath & "\GenericInfo.dat"

                    Dim resConfig() As Byte = Nothing
                    Dim resInfo() As Byte = Nothing

                    'Dichiaro una variabile per la gestione della funzione di chiusura della transazione
                    ris = syncService.StopBackup(IdTrans, macroPutted)
                    log.Info("Termine transazione Backup - con risultato: " + ris.ToString)

                    ' StopBackup returns 0 on success, 1 for an unknown transaction ID and 2 for a
                    ' mismatched macro count. On success the bar is filled, and the result is 0
                    ' unless some macros were rejected with -5.
                    Select Case ris
                        Case 0
                            pb.Value = pb.Maximum
                            pb.Refresh()
                            log.Debug("Backup terminato con successo, return 0")
                            If macroInError.Count = 0 Then
                                res.iEsito = 0
                            Else
                                ' Builds the message from the frm_backup_MacrosNotSaved text
                                ' followed by a numbered line for each rejected macro. For
                                ' example, rejects "A" and "B" give the header, then "1. A", then
                                ' "2. B".
                                Dim strE As String = frm_backup_MacrosNotSaved
                                Dim iTmp As Integer
                                For iTmp = 1 To macroInError.Count
                                    strE &= vbCrLf & iTmp.ToString & ". " & macroInError.Item(iTmp - 1)
                                Next
                                MsgBox(strE, MsgBoxStyle.OkOnly)
                                res.iEsito = -15
                            End If
                        Case 1
                            log.Error("IdTransazione non valido")
                            res.iEsito = -13
                        Case 2
                            log.Error("Il numero di macro inserite non corrisponde a quello indicato")
                            res.iEsito = -14
                        Case Else
                            log.Error("Eccezione non gestita")
                            res.iEsito = -12
                    End Select
                End If
            End If
        Catch generalEx As Exception
            ' Any exception ends the whole backup with -1; values already placed in res before the
            ' exception, such as earlier codes, are overwritten.
            res.iEsito = -1
            res.strNomeFunzione = "BackupServer"
            res.strExceptionMsg = generalEx.Message
            res.strExceptionStack = generalEx.StackTrace
        Finally
            ' Assigning the function name in Finally makes the caller receive res on both the
            ' normal and the exception path.
            BackupServer = res
        End Try
    End Function

    '----------------------------------------------------------------------
    ' Funzione che effettua il backup su un supporto personale
    '----------------------------------------------------------------------
    Private Function BackupPath(ByVal strPathDest As String, ByRef pb As System.Windows.Forms.ProgressBar) As RESULT
        ' Copies every file of the live folder into strPathDest, which GetDirectory has already
        ' created and emptied. .mmnk and .mdat text and .mrec bytes are decrypted with the local
        ' key and written PIN-encrypted; .dat files are copied unchanged; any other extension is
        ' not copied but still counts on the progress bar. Each file is processed in its own Try,
        ' so one failure does not stop the rest. The result is 0, -15 when some files failed, -5
        ' for access denied and -1 otherwise.
        Dim res As New RESULT()
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim macroInError As New ArrayList
            macroInError.Clear()
            ' Both folders are only wrapped here; the source listing happens in GetFiles below, so
            ' a missing live folder throws there and falls to the outer Catch.
            Dim dirSource As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(m_pathBackupRestore)
            Dim dirDest As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strPathDest)
            Dim fInfo As System.IO.FileInfo
            Dim fileSource As String
            Dim fileDest As String
            Dim encByte() As Byte = Nothing
            Dim encString As String
            Dim strTmp As String


            With pb
                .Minimum = 0
                ' The bar's maximum is the count of all files in the live folder, including files
                ' whose extension is not copied.
                .Maximum = dirSource.GetFiles.Length
                .Value = 0
                .Visible = True
                .Refresh()
            End With
            Dim continueBackup As Boolean = True
            For Each fInfo In dirSource.GetFiles
                Try
                    fileSource = fInfo.FullName
                    ' DirectoryInfo.FullName carries no trailing backslash for a folder path, so
                    ' one is added before the file name.
                    fileDest = dirDest.FullName & "\" & fInfo.Name
                    ' The extension is compared in lower case, so ".MREC" and ".mrec" take the
                    ' same branch.
                    Select Case fInfo.Extension.ToLower
                        Case ".mmnk"
                            'Files con Estensione mmnk, file In String che necessita della chiave privata locale estesa
                            strTmp = ""
                            Cryptography.Utility.DecFileInString(strTmp, fileSource, mnkCertificato.EncryptedKey(myCPin.PIN))
                            Cryptography.Utility.EncStringInFile(strTmp, fileDest, myCPin.PIN)
                        Case ".mrec"
                            'Files con Estensione mrec, file in byte cifrati localmente
                            encByte = Nothing
                            Cryptography.Utility.DecFileInByte(encByte, fileSource, mnkCertificato.EncryptedKey(myCPin.PIN))
                            Cryptography.Utility.EncByteInFile(encByte, fileDest, myCPin.PIN)
                            encByte = Nothing
                        Case ".dat"
                            'macro.dat e config.dat (entrambi IO In String chiaro)
                            System.IO.File.Copy(fileSource, fileDest)
                        Case ".mdat"
                            'identita.mdat (file in String che necessita della chiave privata locale estesa
                            encString = ""
                            Dim ris As Integer = Cryptography.Utility.DecFileInString(encString, fileSource, mnkCertificato.EncryptedKey(myCPin.PIN))
                            ris = Cryptography.Utility.EncStringInFile(encString, fileDest, myCPin.PIN)
                    End Select
                        ' The bar is advanced only after the file succeeds; for failed files the
                        ' Finally block still fills the bar to its maximum.
                        pb.Value = pb.Value + 1
                        pb.Refresh()
                Catch ex As Exception
                    continueBackup = False
                    ' The file name is recorded so that it can be matched to a macro name when the
                    ' report is built.
                    macroInError.Add(fInfo.Name)
                End Try
            Next
            If macroInError.Count = 0 Then
                res.iEsito = 0
            Else
                Dim strE As String = frm_backup_MacrosNotSaved
                Dim iTmp As Integer
                Dim strNomeFile As String
                Dim found As Boolean
                Dim j As Integer
                Dim strNM As String
                ' Maps each failed file name to a macro name by scanning macros.ListaMacro for an
                ' equal MacroFileName, stopping at the first match. A file that belongs to no
                ' macro, such as macro.dat, gives an entry with an empty name, for example "2. ".
                For iTmp = 1 To macroInError.Count
                    strNomeFile = macroInError.Item(iTmp - 1)
                    found = False
                    j = 0
                    strNM = ""
                    Do Until found Or j >= macros.NumeroMacro
                        If strNomeFile.Equals(macros.ListaMacro(j).MacroFileName) Then
                            strNM = macros.ListaMacro(j).MacroName
                            found = True
                        End If
                        j += 1
                    Loop
                    strE = strE & vbCrLf & iTmp.ToString & ". " & strNM
                Next
                MsgBox(strE, MsgBoxStyle.OkOnly)
                res.iEsito = -15
            End If
        Catch ex As Exception
            ' AndAlso binds tighter than OrElse, so this reads as (English "Access to the
            ' path"…"is denied") OrElse (Italian "Accesso"…"negato"), matching access-denied
            ' messages in either language. Per-file errors are caught inside the loop, so only
            ' exceptions raised outside it reach here.
            If ex.Message.IndexOf("Access to the path") > -1 AndAlso ex.Message.IndexOf("is denied") > -1 OrElse _
                    (ex.Message.IndexOf("Accesso") > -1 AndAlso ex.Message.IndexOf("negato") > -1) Then
                'permesso di output negato
                res.iEsito = -5
                res.strNomeFunzione = "BackupPath"
                res.strExceptionMsg = ex.Message
                res.strExceptionStack = ex.StackTrace
            Else
                res.iEsito = -1
                res.strNomeFunzione = "BackupPath"
                res.strExceptionMsg = ex.Message
                res.strExceptionStack = ex.StackTrace
            End If
        Finally
            ' Runs on every path: it restores the cursor, fills the bar and hands res to the
            ' caller.
            Windows.Forms.Cursor.Current = Cursors.Default
            If Not pb Is Nothing Then
                'Value viene riportato al valore massimo
                pb.Value = pb.Maximum
                pb.Refresh()
            End If
            BackupPath = res
        End Try
    End Function

    Private Function RestoreServer(ByRef pb As System.Windows.Forms.ProgressBar, ByVal numeroSequenzeDaRecuperare As Integer) As RESULT
        ' Restores from the server into the staging folder and then replaces the live folder. It
        ' opens a transaction, fetches the identity, then fetches macros 1 to
        ' numeroSequenzeDaRecuperare, converting each one to the local format by its extension.
        ' Only if the result is still 0 does it call StopRestore, empty the live folder, move the
        ' staged files in and rebuild main.macros. Codes: -6 at start, -8, -9, -13 or -1 from
        ' GetMacro, -17 for a wrong PIN, -18 when re-encryption fails, and -1 for any exception or
        ' a failure at the end.
        Dim res As New RESULT()
        'Dichiaro una istanza della classe del WebService sync file
        Dim syncService As New wsMacro.FileSyn()

        'Dichiaro una stringa per la gestione della transazione e la passo per riferimento
        'alla funzione di avvio.
        Dim IdTrans As String = ""
        Try
            ' Same start-up as in BackupServer: IdTrans comes back through its ByRef argument and
            ' is reused for GetIdentita, GetMacro and StopRestore.
            Dim startTrans As Boolean = syncService.StartTransaction(mnkCertificato("-"), mnkCertificato.Email, IdTrans)
            If Not startTrans Then
                log.Error("Query fallita o certificato non valido")
                res.iEsito = -6
            Else
                log.Info("Inizio transazione, con ID: " & IdTrans)
                With pb
                    .Minimum = 0
                    ' The bar's maximum is the macro count that GetInfo reported and the caller
                    ' passes in, not a count obtained from this transaction.
                    .Maximum = numeroSequenzeDaRecuperare
                    .Value = 0
                    .Visible = True
                    .Refresh()
                End With

                ' Must exist before any staged file is written; Finally deletes it again with
                ' everything inside.
                If Not System.IO.Directory.Exists(Me.m_restoreFilePath) Then System.IO.Directory.CreateDirectory(Me.m_restoreFilePath)

                'Dichiaro una variabile per la gestione della funzione di richiesta Identità
                Dim identita() As Byte = Nothing
                Dim identitaString As String
                Dim fileName As String
                Dim fileRest As String
                Dim fileXML As String

                ' Negative GetIdentita codes are only logged and leave res.iEsito as it was, so
                ' macro retrieval still runs without a restored identity.
                Select Case syncService.GetIdentita(IdTrans, identita)
                    Case -4
                        'Errore: Eccezione generica
                        log.Error("Errore Restore Identita: Eccezione non gestita")
                    Case -3
                        'Errore: IdTrans non valida
                        log.Error("Errore Restore Identita: IdTransazione non valido")
                    Case -2
                        'Errore: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro
                        log.Error("Errore Restore Identita: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro")
                    Case -1
                        'Errore: Query Fallita
                        log.Error("Errore Restore Identita: Query fallita")
                    Case 0
                        'Richiesta eseguita con successo
                        fileName = Me.m_restoreFilePath & "identita.mdat"
                        fileRest = Me.m_restoreFilePath & "identita.rest"
                        fileXML = Me.m_restoreFilePath & "identita.xml"
                        identitaString = ""
                        ' The first attempt treats the bytes as a whole file encrypted with
                        ' Rijndael under the PIN; a result of 0 means the decrypted XML file can
                        ' be read into a string and deleted.
                        Dim ris As Integer = IO.File.ByteToFile(identita, fileRest)
                        ris = mySecurity.DecFile(myCPin.PIN, fileRest, fileXML, Crypter.CryptAlgorithms.Rijndael)
                        ' When whole-file decryption fails, the bytes are retried as a
                        ' PIN-encrypted string, the format that BackupServer produces for the
                        ' identity.
                        If ris.Equals(0) Then
                            ris = IO.File.FileToString(identitaString, fileXML)
                            System.IO.File.Delete(fileXML)
                        Else
                            ' Provo a vedere se il pin è giusto
                            ris = Cryptography.Utility.DecByteToString(identitaString, identita, myCPin.PIN)
                            ' A wrong PIN shows up as text that does not parse as XML. ris
                            ' becomes -1, which leads to -17, and the macro loop is skipped.
                            If ris >= 0 Then
                                Try
                                    Dim xmlDoc As New System.Xml.XmlDocument()
                                    xmlDoc.InnerXml = identitaString
                                    Debug.WriteLine(xmlDoc.InnerXml)
                                Catch parseEx As Exception
                                    ris = -1
                                End Try
                            End If
                        End If
                        ' Only an identity read by one of the two routes is stored, re-encrypted
                        ' with the local key; -17 is what keeps the macro loop from running.
                        If ris >= 0 Then
                            ris = Cryptography.Utility.EncStringInFile(identitaString, fileName, mnkCertificato.EncryptedKey(myCPin.PIN))
                            System.IO.File.Delete(fileRest)
                        Else
                            log.Error("Il pin non corrisponde!")
                            res.iEsito = -17
                        End If
                End Select

                ' This local collection hides the shared macros for the rest of the method. It is
                ' built over the staged macro.dat with an empty second argument and is copied into
                ' main.macros only on full success.
                Dim macros As CMacroCollection = Nothing
                If res.iEsito = 0 Then
                    'Recupero le sequenze
                    Dim pos As Integer = 0
                    Dim rec As Integer = 0
                    Dim campos As New wsMacro.CampiMacro()
                    Dim encMacro() As Byte = Nothing
                    Dim encNotes() As Byte = Nothing
                    macros = New CMacroCollection(Me.m_restoreFilePath & "macro.dat", "")
                    ' pos counts the macros handled so far, and GetMacro is asked for pos + 1
                    ' because the server numbers them from 1. With a count of 3 it asks for 1, 2
                    ' and 3. Error branches push pos past the count to end the loop; -17 ends it
                    ' too, but -18 does not.
                    Do While pos < numeroSequenzeDaRecuperare AndAlso res.iEsito <> -17
                        rec = syncService.GetMacro(IdTrans, (pos + 1), campos, encMacro, encNotes)
                        log.Info("Recupero sequenza(" & (pos + 1).ToString & "), res: " & rec.ToString)

                        ' A new CMacro is created on each pass, so no field can leak from the
                        ' previous macro into the collection.
                        Dim macro As New CMacro()
                        Select Case rec
                            Case 0
                                'Recupero sequenza OK, o anche nessuna sequenza inserita
                                macro.ApplicationName = campos.AppName
                                macro.FileName = campos.FileName
                                macro.FileSize = campos.FileSize
                                macro.FrameName = campos.FrameName
                                macro.FrameUrl = campos.FrameURL
                                macro.IEToolbarSize = campos.IEToolbarSize
                                macro.MacroFileName = campos.MacroFileName
                                macro.MacroName = campos.MacroName
                                macro.MacroTime = campos.MacroTime.ToString
                                macro.MD5 = campos.MD5
                                Cryptography.Utility.DecByteToString(macro.Notes, encNotes, myCPin.PIN)
                                macro.URL = campos.URL
                                macro.WindowCaption = campos.WindowCaption
                                macro.WindowsClassName = campos.WindowClassName
                                macro.WindowStatus = campos.WindowStatus
                                macro.WindowXDim = campos.WindowXDim
                                macro.WindowXPosition = campos.WindowXPosition
                                macro.WindowYDim = campos.WindowYDim
                                macro.WindowYPosition = campos.WindowYPosition
                                ' pos and the bar advance before the file is converted, so a macro
                                ' whose conversion fails still counts as handled.
                                pos += 1
                                'Valorizzo la progress bar
                                pb.Value = pb.Value + 1
                                pb.Refresh()
                                ' Vedo da scrivere su disco la macro
                                Dim finfo As New System.IO.FileInfo(macro.MacroFileName)
                                ' Four stored formats are handled: .rec and .mnk are whole files
                                ' encrypted with Rijndael under the PIN, while .mrec bytes and
                                ' .mmnk text are PIN-encrypted buffers. A macro with any other
                                ' extension writes no file but is still added to the collection.
                                Select Case finfo.Extension.ToLower()
                                    ' .rec files are written to a temporary file, decrypted with
                                    ' the PIN, and stored in staging encrypted with the local key
                                    ' under the new .mrec extension. For example, "abc.rec"
                                    ' becomes "abc.mrec". If decryption fails, the name stays
                                    ' unchanged, the temporary files remain until Finally removes
                                    ' the staging folder, and the result is not changed.
                                    Case ".rec"
                                        Dim tmpFile As String = Me.m_restoreFilePath & "macro.temp"
                                        Dim tmpFileDecrypt As String = Me.m_restoreFilePath & "macro.temp.dec"
                                        IO.File.ByteToFile(encMacro, tmpFile)
                                        Dim ris As Integer = mySecurity.DecFile(myCPin.PIN, tmpFile, tmpFileDecrypt, Crypter.CryptAlgorithms.Rijndael)
                                        If ris.Equals(0) Then
                                            ' The .rec branch guarantees the name contains a dot,
                                            ' so LastIndexOf(".") is never -1 here.
                                            macro.MacroFileName = finfo.Name.Substring(0, finfo.Name.LastIndexOf(".")) & ".mrec"
                                            Cryptography.Utility.EncryptFile(tmpFileDecrypt, Me.m_restoreFilePath & macro.MacroFileName, mnkCertificato.EncryptedKey(myCPin.PIN))
                                            System.IO.File.Delete(tmpFile)
                                            System.IO.File.Delete(tmpFileDecrypt)
                                        End If
                                    ' Older toolbar macros are decrypted, converted to XML text by
                                    ' Utility.DecryptOldToolbarMacro and stored as .mmnk with the
                                    ' local key. The temporary files are deleted whether or not
                                    ' decryption worked.
                                    Case ".mnk"
                                        ' Caso macro Toolbar di Explorer
                                        Dim tmpFile As String = Me.m_restoreFilePath & "macro.temp"
                                        Dim tmpFileDecrypt As String = Me.m_restoreFilePath & "macro.temp.dec"
                                        IO.File.ByteToFile(encMacro, tmpFile)
                                        Dim ris As Integer = mySecurity.DecFile(myCPin.PIN, tmpFile, tmpFileDecrypt, Crypter.CryptAlgorithms.Rijndael)
                                        If ris.Equals(0) Then
                                            Dim xmlTBE As String = Utility.DecryptOldToolbarMacro(tmpFileDecrypt)
                                            macro.MacroFileName = finfo.Name.Substring(0, finfo.Name.LastIndexOf(".")) & ".mmnk"
                                            macro.MacroFileName = finfo.Name.Substring(0, finfo.Name.LastIndexOf(".")) & ".mmnk"
                                            Cryptography.Utility.EncStringInFile(xmlTBE, Me.m_restoreFilePath & finfo.Name.Substring(0, finfo.Name.LastIndexOf(".")) & ".mmnk", mnkCertificato.EncryptedKey(myCPin.PIN))
                                        End If
                                        System.IO.File.Delete(tmpFile)
                                        System.IO.File.Delete(tmpFileDecrypt)
                                    ' .mrec bytes are decrypted with the PIN and written with the
                                    ' local key under the same name. A failed decryption is taken
                                    ' as a wrong PIN (-17, which ends the loop); a failed write
                                    ' gives -18.
                                    Case ".mrec"
                                        'Macro supportate con la precedente versione, cifrate con chiave privata locale bytewise
                                        Dim ris As Integer = Cryptography.Aes.Decrypt(encMacro, myCPin.PIN)
                                        If ris.Equals(0) Then
                                            Dim ret As Boolean = Cryptography.Utility.EncByteInFile(encMacro, Me.m_restoreFilePath & finfo.Name, mnkCertificato.EncryptedKey(myCPin.PIN)) < 0
                                            If ret Then
                                                log.Error("Cifratura macro temporanea fallita.")
                                                res.iEsito = -18
                                            End If
                                        Else
                                            log.Error("Il pin non corrisponde!")
                                            res.iEsito = -17
                                        End If
                                    ' .mmnk text is decrypted with the PIN, and it must then parse
                                    ' as XML before it is written. A parse failure is treated as a
                                    ' wrong PIN, because text decrypted with the wrong key does
                                    ' not form XML.
                                    Case ".mmnk"
                                        'Macro supportate con le versioni > della 1.4.0.6, cifrate con chiave privata locale sottoforma di Stringa
                                        Dim decString As String = ""
                                        Dim ris As Integer = Cryptography.Utility.DecByteToString(decString, encMacro, myCPin.PIN)
                                        If ris.Equals(0) Then
                                            Try
                                                Dim xmlDoc As New System.Xml.XmlDocument()
                                                xmlDoc.InnerXml = decString
                                                Debug.WriteLine(xmlDoc.InnerXml)
                                                Dim ret As Boolean = Cryptography.Utility.EncStringInFile(decString, Me.m_restoreFilePath & finfo.Name, mnkCertificato.EncryptedKey(myCPin.PIN)) < 0
                                                If ret Then
                                                    log.Error("Cifratura macro temporanea fallita.")
                                                    res.iEsito = -18
                                                End If
                                            Catch parseEx As Exception
                                                log.Error("Il pin non corrisponde!")
                                                res.iEsito = -17
                                            End Try
                                        Else
                                            log.Error("Il pin non corrisponde!")
                                            res.iEsito = -17
                                        End If
                                End Select
                                ' The macro is added whatever its conversion gave; for .rec and
                                ' .mnk it already carries the renamed file name, so the list
                                ' matches the files written to staging.
                                macros.Add(macro)
                            ' Server errors end the loop at once by moving pos past the count.
                            ' Macros fetched before that stay in staging only, and Finally deletes
                            ' them.
                            Case -1
                                'Query fallita
                                pos = numeroSequenzeDaRecuperare + 1
                                log.Error("Query fallita")
                                res.iEsito = -8
                            Case -2
                                'Errore: Il cliente NON ha acquistato il servizio di sincronizzazione delle macro
                                pos = numeroSequenzeDaRecuperare + 1
                                log.Error("Il cliente NON ha acquistato il servizio di sincronizzazione delle macro")
                                res.iEsito = -9
                            Case -3
                                'Errore: IdTrans non valida
                                pos = numeroSequenzeDaRecuperare + 1
                                log.Error("idtransazione non valido")
                                res.iEsito = -13
                            Case Else
                                'Errore: Eccezione generica
                                pos = numeroSequenzeDaRecuperare + 1
                                log.Error("Eccezione non gestita")
                                res.iEsito = -1
                        End Select
                        ' Releases this pass's CMacro reference; the collection still holds the
                        ' object that was added.
                        macro = Nothing
                    Loop
                End If

                ' OK, cancello le vecchie macro (in caso una o più sequenze siano andate in errore, verranno
                ' ripristinate le vecchie macro senza apportare alcuna modifica)
                If res.iEsito = 0 Then
                    ' Reached only while the result is still 0, meaning no identity or macro step
                    ' set a negative code. StopRestore's return becomes the result, and anything
                    ' other than 0 is reported as -1.
                    Dim retDele As Integer
                    Dim idxMacro As Integer
                    ' Termino transazione di sync restore
                    res.iEsito = syncService.StopRestore(IdTrans)
                    log.Info("Termine restore sequenze, res: " & res.iEsito.ToString)
                    Select Case res.iEsito
                        Case 0
                            ' Files are moved only if emptying the live folder returned 0. When
                            ' either step fails the in-memory list stays as it is and the result
                            ' is -1.
                            retDele = IO.Directory.DeleteAllFileInDir(Me.m_pathBackupRestore)
                            If retDele.Equals(0) Then retDele = IO.File.MoveFiles(Me.m_restoreFilePath, Me.m_pathBackupRestore)
                            If Not retDele.Equals(0) Then
                                res.iEsito = -1
                                Exit Select
                            End If
                            ' Aggiorno l'elenco delle macro con quelle recuperate
                            main.macros.Clear()
                            ' main.macros is rebuilt only after the staged files have been moved
                            ' into the live folder, so every entry refers to a file that is now in
                            ' place. The copy keeps the order in which the server returned the
                            ' macros.
                            For idxMacro = 0 To macros.NumeroMacro - 1
                                main.macros.Add(macros.ListaMacro(idxMacro))
                            Next
                            If Not macros Is Nothing Then
                                macros = Nothing
                            End If
                            ' The bar is filled explicitly, because macros that ended early or had
                            ' an unknown extension may have left it short of its maximum.
                            pb.Value = pb.Maximum
                            pb.Refresh()
                            res.iEsito = 0
                        Case Else
                            log.Error("Eccezione non gestita")
                            res.iEsito = -1
                    End Select

                End If
            End If

        Catch ex As Exception
            ' Any exception, including ones from the service proxy or from file I/O during
            ' staging, gives -1 with the exception details.
            res.iEsito = -1
            res.strNomeFunzione = "RestoreServer"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            ' The staging folder is removed recursively on every outcome, which also clears
            ' temporary .rest, .dec and macro.temp files left by failed steps.
            If System.IO.Directory.Exists(m_restoreFilePath) Then System.IO.Directory.Delete(m_restoreFilePath, True)
            RestoreServer = res
        End Try
    End Function

    Private Function RestorePath(ByVal strPathRestore As String, ByRef pb As System.Windows.Forms.ProgressBar) As RESULT
        ' Restores from a folder that GetDirectory has already checked. Each file is converted
        ' from PIN encryption to the local key in the staging folder, in listing order, and the
        ' loop stops at the first file that sets a negative result, which is -17 for a wrong PIN
        ' or an identity that does not come over. On success the live folder is emptied and
        ' refilled from staging, and the shared macros collection is reloaded; the result is -1 on
        ' any exception or when emptying or moving fails.
        Dim res As New RESULT()
        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If Not System.IO.Directory.Exists(Me.m_restoreFilePath) Then System.IO.Directory.CreateDirectory(Me.m_restoreFilePath)

            Dim destSave As String
            Dim iRes As Integer
            Dim infoSource As New System.IO.DirectoryInfo(strPathRestore)
            ' The file list is taken once, so the bar's maximum and the loop both use the same
            ' snapshot of the folder.
            Dim files() As System.IO.FileInfo = infoSource.GetFiles
            Dim fSource As System.IO.FileInfo
            Dim idxFile As Integer
            With pb
                .Minimum = 0
                .Maximum = files.Length
                .Value = 0
                .Visible = True
                .Refresh()
            End With
            idxFile = 0
            ' The loop ends either when the files run out or at the first negative result; files
            ' already converted stay in staging and are discarded by Finally.
            Do While res.iEsito.Equals(0) AndAlso idxFile < files.Length
                fSource = files(idxFile)
                Dim fileSource As String = fSource.FullName
                ' Staged files keep their source name except where a branch changes the extension
                ' (.mnk to .mmnk, .rec to .mrec, identita.dat to identita.mdat).
                destSave = Me.m_restoreFilePath & fSource.Name
                Select Case fSource.Extension.ToLower
                    ' The return of the PIN decryption is not checked; whether the text parses as
                    ' XML serves as the PIN check, and only text that parses is written with the
                    ' local key.
                    Case ".mmnk"
                        'file In String che necessitano della chiave privata locale estesa
                        Dim strFile As String = ""
                        iRes = Cryptography.Utility.DecFileInString(strFile, fileSource, myCPin.PIN)
                        'In un backup su file è migliore controllare che il pin sia quello giusto
                        Try
                            Dim xmlDoc As New System.Xml.XmlDocument()
                            xmlDoc.InnerXml = strFile
                            iRes = Cryptography.Utility.EncStringInFile(strFile, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                        Catch parseEx As Exception
                            res.iEsito = -17
                        End Try
                    ' .mrec bytes have no PIN check here: they are decrypted with the PIN and
                    ' re-encrypted with the local key, and iRes is not checked.
                    Case ".mrec"
                        'Files con Estensione mrec, file in byte cifrati localmente
                        Dim macroByte() As Byte = Nothing

                        iRes = Cryptography.Utility.DecFileInByte(macroByte, fileSource, myCPin.PIN)
                        'il primo byte che legge viene ritornato in opportuna variabile di uscita.
                        iRes = Cryptography.Utility.EncByteInFile(macroByte, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                        macroByte = Nothing
                    ' Older toolbar macros are converted to XML text and stored with the .mmnk
                    ' extension. For example, "tb.mnk" becomes "tb.mmnk" in staging.
                    Case ".mnk"
                        Dim xmlTBE As String = Utility.DecryptOldToolbarMacro(fileSource)
                        iRes = Cryptography.Utility.EncStringInFile(xmlTBE, destSave.Substring(0, destSave.LastIndexOf(".")) & ".mmnk", mnkCertificato.EncryptedKey(myCPin.PIN))
                    ' The decrypted text goes to "<name>.rec.dec" inside staging and is then
                    ' encrypted with the local key under the .mrec extension. If Rijndael
                    ' decryption fails, nothing is written for this file and the result is not
                    ' changed.
                    Case ".rec"
                        'Macro supportate con le versioni > della 1.4.0.4 Release Candidate 0
                        'Come per le altre macro si usa il controllo md5 e si scompattano i file in una fase successiva
                        Dim tmpFile As String = Me.m_restoreFilePath & fSource.Name & ".dec"
                        Dim ris As Integer = mySecurity.DecFile(myCPin.PIN, fileSource, tmpFile, Crypter.CryptAlgorithms.Rijndael)
                        If ris.Equals(0) Then
                            iRes = Cryptography.Utility.EncryptFile(tmpFile, destSave.Substring(0, destSave.LastIndexOf(".")) & ".mrec", _
                                                        mnkCertificato.EncryptedKey(myCPin.PIN))
                            System.IO.File.Delete(tmpFile)
                        End If
                    ' identita.dat is the whole-file Rijndael form of the identity. Cutting three
                    ' characters and adding "dat" rebuilds the same source path, and the same cut
                    ' on destSave gives identita.dec and identita.mdat in staging; for example
                    ' "X\identita.dat" gives "X\identita.dec". Each step runs only if the previous
                    ' one returned 0, and the .dec file is then deleted. Any other .dat file is
                    ' copied unchanged.
                    Case ".dat"
                        'macro.dat e config.dat (entrambi In String chiaro)
                        If fSource.Name.Equals("identita.dat") Then
                            iRes = mySecurity.DecFile(myCPin.PIN, fileSource.Substring(0, fileSource.Length - 3) & "dat", _
                                             destSave.Substring(0, destSave.Length - 3) & "dec", _
                                             Crypter.CryptAlgorithms.Rijndael)


                            Dim macroString As String = ""
                            If iRes = 0 Then iRes = IO.File.FileToString(macroString, destSave.Substring(0, destSave.Length - 3) & "dec")
                            If iRes = 0 Then iRes = Cryptography.Utility.EncStringInFile(macroString, destSave.Substring(0, destSave.Length - 3) & "mdat", mnkCertificato.EncryptedKey(myCPin.PIN))
                            ' An identity that does not come over stops the restore, as a wrong PIN does.
                            If iRes <> 0 Then res.iEsito = -17

                            System.IO.File.Delete(destSave.Substring(0, destSave.Length - 3) & "dec")
                        Else
                            System.IO.File.Copy(fileSource, destSave)
                        End If
                    ' Same route as .mmnk: the identity text must parse as XML after PIN
                    ' decryption, otherwise the restore stops with -17.
                    Case ".mdat"
                        'identita.mdat (file in String che necessita della chiave privata locale estesa)
                        Dim strFile As String = ""
                        iRes = Cryptography.Utility.DecFileInString(strFile, fileSource, myCPin.PIN)
                        'In un backup su file è migliore controllare che il pin sia quello giusto
                        Try
                            Dim xmlDoc As New System.Xml.XmlDocument()
                            xmlDoc.InnerXml = strFile
                            iRes = Cryptography.Utility.EncStringInFile(strFile, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                        Catch parseEx As Exception
                            res.iEsito = -17
                        End Try
                End Select
                ' The bar advances for every file, including those whose extension no branch
                ' handles.
                pb.Value = pb.Value + 1
                pb.Refresh()
                idxFile += 1
            Loop
            pb.Value = pb.Maximum
            pb.Refresh()

            If res.iEsito = 0 Then
                ' When emptying the macros folder or the move fails, the result is -1 and the
                ' shared collection is left as it is.
                If IO.Directory.DeleteAllFileInDir(Me.m_pathBackupRestore) <> 0 OrElse _
                   IO.File.MoveFiles(Me.m_restoreFilePath, Me.m_pathBackupRestore) <> 0 Then
                    res.iEsito = -1
                Else
                    ' Here macros is the shared collection, not a local one. It is disposed and
                    ' rebuilt from the macro.dat just moved in, with the PIN as the second
                    ' argument, whereas RestoreServer built its staging collection with an empty
                    ' string.
                    macros.Dispose()
                    macros = Nothing
                    macros = New CMacroCollection(Me.m_pathBackupRestore & "macro.dat", myCPin.PIN)

                    res.iEsito = 0
                End If
            End If
        Catch ex As Exception

            res.iEsito = -1
            res.strNomeFunzione = "BackupPath"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            ' Runs on every outcome: it restores the cursor, fills the bar, removes the staging
            ' folder recursively and returns res.
            Windows.Forms.Cursor.Current = Cursors.Default
            If Not pb Is Nothing Then
                'Value viene riportato al valore massimo
                pb.Value = pb.Maximum
                pb.Refresh()
            End If
            If System.IO.Directory.Exists(m_restoreFilePath) Then System.IO.Directory.Delete(m_restoreFilePath, True)
            RestorePath = res
        End Try
    End Function
#End Region

#Region " Public Methods "
    '----------------------------------------------------------------------
    ' Funzione che effettua il backup
    '----------------------------------------------------------------------
    Public Function Backup() As RESULT
        ' Entry point for a backup. It refuses with -4 when the shared collection has no macros,
        ' asks for the destination, and then either queries the server and runs BackupServer, or
        ' prepares a folder and runs BackupPath. Cancelling any dialog returns -2.
        Dim res As New RESULT()
        Try
            If macros.NumeroMacro > 0 Then
                Dim supportType As SUPPORT
                res = GetSupport(supportType)
                ' GetSupport yields 0, -2 or -1; only 0 goes on to the branch chosen by the user.
                Select Case res.iEsito
                    Case 0
                        Select Case supportType
                            Case SUPPORT.VELBEBEX
                                ' Controllo se ci sono già sequenze salvate sul server in backup
                                Dim numeroSequenzeInBackup As Integer
                                Dim dataUltimoBackup As Date
                                ' Gives the current server count and the date of the last backup
                                ' for the dialog. A service reply of false becomes -3 and a thrown
                                ' error -1, and both are passed on unchanged.
                                res = GetInfo(numeroSequenzeInBackup, dataUltimoBackup)
                                Select Case res.iEsito
                                    Case 0
                                        Dim frmBackup As New frmBackupRestore()
                                        With frmBackup
                                            .Modalita = frmBackupRestore.MODE.BACKUP
                                            .NumeroMacroDataBase = macros.NumeroMacro
                                            .NumeroMacroBackup = numeroSequenzeInBackup
                                            .DataUltimoBackup = dataUltimoBackup
                                        End With
                                        ' After ShowDialog returns, the form is hidden. Making it
                                        ' visible again without a modal loop and calling DoEvents
                                        ' lets it paint, so its progress bar can be seen while the
                                        ' synchronous backup runs on the same thread.
                                        Select Case frmBackup.ShowDialog
                                            ' l'utente ha scelto di effettuare il backup, cliccando su b.Ok
                                            Case System.Windows.Forms.DialogResult.OK
                                                frmBackup.btnOk.Enabled = False
                                                frmBackup.btnAnnulla.Enabled = False
                                                frmBackup.Visible = True
                                                System.Windows.Forms.Application.DoEvents()
                                                res = Me.BackupServer(frmBackup.pbBackupRestore)

                                                ' l'utente ha scelto di non effettuare il backup, cliccando su b.Annulla
                                            Case System.Windows.Forms.DialogResult.Cancel
                                                res.iEsito = -2
                                        End Select
                                        frmBackup.Dispose()

                                    Case -1
                                        ' errore generico
                                        res.iEsito = -1
                                    Case -3
                                        ' Non ci sono sequenze nel server
                                        res.iEsito = -3
                                End Select

                            ' With bBackup True, GetDirectory creates or empties the backup folder
                            ' and returns the final path in dirOperation before any confirmation;
                            ' cancelling the dialog afterwards leaves that folder emptied.
                            Case SUPPORT.PERSONAL_PATH
                                Dim dirOperation As String
                                dirOperation = ""
                                res = GetDirectory(dirOperation, True)
                                Select Case res.iEsito
                                    Case 0
                                        Dim frmBackup As New frmBackupRestore()
                                        With frmBackup
                                            .Modalita = frmBackupRestore.MODE.BACKUP
                                            .NumeroMacroDataBase = macros.NumeroMacro
                                        End With
                                        Select Case frmBackup.ShowDialog
                                            Case System.Windows.Forms.DialogResult.OK
                                                frmBackup.btnOk.Enabled = False
                                                frmBackup.btnAnnulla.Enabled = False
                                                frmBackup.Visible = True
                                                System.Windows.Forms.Application.DoEvents()
                                                res = Me.BackupPath(dirOperation, frmBackup.pbBackupRestore)
                                            Case System.Windows.Forms.DialogResult.Cancel
                                                res.iEsito = -2
                                        End Select
                                        frmBackup.Dispose()
                                    Case -1
                                        ' Errore generico
                                        res.iEsito = -1
                                    Case -2
                                        ' Operazione annullata
                                        res.iEsito = -2
                                End Select
                        End Select
                    Case -1
                        ' Errore generico
                        res.iEsito = -1
                    Case -2
                        ' Operazione annullata
                        res.iEsito = -2
                End Select
            Else
                ' Nothing to back up: the shared collection reports no macros.
                res.iEsito = -4
            End If
        Catch ex As Exception
            res.iEsito = -1
            res.strNomeFunzione = "Backup"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            Backup = res
        End Try
    End Function

    ''' <summary>
    ''' Copies the live folder into the trial folder under the startup path, re-encrypting from the
    ''' local key to the PIN. It returns -4 when the live folder has no files and -1 on any
    ''' exception.
    ''' </summary>
    Public Function BackupTrial() As RESULT
        Dim res As New RESULT()
        Try
            Dim dirOriginal As System.IO.DirectoryInfo
            Dim dirRestore As System.IO.DirectoryInfo
            Dim originalFile, destinationFile As String
            Dim fInfo As System.IO.FileInfo
            Dim iRes As Integer
            Dim macroString As String
            Dim macroByte() As Byte

            Try
                ' Se non ho macro nella directory macros allora non posso backuparle
                dirOriginal = New System.IO.DirectoryInfo(Me.m_pathBackupRestore)
                ' GetFiles throws when the live folder does not exist, which the inner Catch turns
                ' into -1.
                If dirOriginal.GetFiles.Length > 0 Then
                    ' Verifico che esista la directory di backup
                    dirRestore = System.IO.Directory.CreateDirectory(Application.StartupPath & DIR_BACKUP_TRIAL)
                    ' Cancello tutti i file in macros\backup 
                    If dirRestore.GetFiles.Length > 0 Then IO.Directory.DeleteAllFileInDir(dirRestore.FullName)
                    For Each fInfo In dirOriginal.GetFiles
                        originalFile = fInfo.FullName
                        destinationFile = dirRestore.FullName & "\" & fInfo.Name
                        Select Case fInfo.Extension.ToLower
                            Case ".mmnk"
                                'file In String che necessitano della chiave privata locale estesa
                                macroString = ""
                                Cryptography.Utility.DecFileInString(macroString, originalFile, mnkCertificato.EncryptedKey(myCPin.PIN))
                                Cryptography.Utility.EncStringInFile(macroString, destinationFile, myCPin.PIN)
                            Case ".mrec"
                                'Files con Estensione mrec, file in byte cifrati localmente
                                macroByte = Nothing

                                Cryptography.Utility.DecFileInByte(macroByte, originalFile, mnkCertificato.EncryptedKey(myCPin.PIN))
                                Cryptography.Utility.EncByteInFile(macroByte, destinationFile, myCPin.PIN)
                                macroByte = Nothing
                            ' macro.dat is copied unchanged, while any other .dat file is
                            ' decrypted with the local key and written PIN-encrypted; RestoreTrial
                            ' applies the reverse rule.
                            Case ".dat"
                                'macro.dat e config.dat (entrambi In String chiaro)
                                If fInfo.Name.Equals("macro.dat") Then
                                    System.IO.File.Copy(originalFile, destinationFile)
                                Else
                                    Dim frString As String = ""

                                    iRes = Cryptography.Utility.DecFileInString(frString, fInfo.FullName, mnkCertificato.EncryptedKey(myCPin.PIN))

                                    iRes = Cryptography.Utility.EncStringInFile(frString, destinationFile, myCPin.PIN)

                                End If
                            Case ".mdat"
                                'identita.mdat (file in String che necessita della chiave privata locale estesa)
                                Dim macroStr As String = ""
                                Dim ris As Integer = Cryptography.Utility.DecFileInString(macroStr, originalFile, mnkCertificato.EncryptedKey(myCPin.PIN))
                                ris = Cryptography.Utility.EncStringInFile(macroStr, destinationFile, myCPin.PIN)
                        End Select
                    Next
                Else
                    res.iEsito = -4
                End If
            Catch ex As Exception
                res.iEsito = -1
                res.strNomeFunzione = "BackupTrial"
                res.strExceptionMsg = ex.Message
                res.strExceptionStack = ex.StackTrace
            End Try
        Finally
            BackupTrial = res
        End Try
    End Function

    ''' <summary>
    ''' Shows the destination dialog. Only OK copies frmChoiceMethod.typeDestination into the ByRef
    ''' argument and returns 0; any other result gives -2 and leaves the argument as it was.
    ''' </summary>
    Private Function GetSupport(ByRef supporto As SUPPORT) As RESULT
        Dim res As New RESULT()
        Try
            Dim frmChoice As New frmChoiceMethod()
            Select Case frmChoice.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    supporto = frmChoice.typeDestination
                    res.iEsito = 0
                Case Windows.Forms.DialogResult.Cancel
                    res.iEsito = -2
                Case Else
                    res.iEsito = -2
            End Select
            frmChoice.Dispose()
        Catch ex As Exception
            res.iEsito = -1
            res.strNomeFunzione = "GetSupport"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            GetSupport = res
        End Try
    End Function

    ''' <summary>
    ''' Asks the service for the backup count and the last backup date. The certificate value from
    ''' mnkCertificato("-") and the e-mail go in a two-element array, since Dim x(1) gives indexes 0
    ''' and 1. If infoBackup holds a value that CInt or CDate cannot convert, the exception gives
    ''' -1; a false reply gives -3.
    ''' </summary>
    Private Function GetInfo(ByRef numeroSequenzeInBackup As Integer, ByRef dataUltimoBackup As Date) As RESULT
        Dim res As New RESULT()
        Try

            'Dichiaro una istanza della classe del WebService sync file
            Dim syncService As New wsMacro.FileSyn()

            Dim datiCertificato(1) As Object
            datiCertificato(0) = mnkCertificato("-")
            datiCertificato(1) = mnkCertificato.Email

            Dim infoBackup(1) As Object
            If syncService.RecuperoInfoBackup(datiCertificato, infoBackup) Then
                numeroSequenzeInBackup = CInt(infoBackup(0))
                dataUltimoBackup = CDate(infoBackup(1))
                res.iEsito = 0
            Else
                res.iEsito = -3
            End If
        Catch ex As Exception
            res.iEsito = -1
            res.strNomeFunzione = "GetInfo"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            GetInfo = res
        End Try
    End Function

    ''' <summary>
    ''' Shows a folder browser. For a backup (bBackup True) it accepts any folder: if the chosen
    ''' folder is named DIR_BACKUP its top-level files are deleted; otherwise a DIR_BACKUP subfolder
    ''' is created there, emptied, and returned in pathOp. For example, "D:\Saves" becomes
    ''' "D:\Saves\" &amp; DIR_BACKUP. Subfolders are never touched.
    ''' </summary>
    Private Function GetDirectory(ByRef pathOp As String, ByVal bBackup As Boolean) As RESULT
        Dim res As New RESULT()
        Try
            Dim frmDir As New Windows.Forms.FolderBrowserDialog()
            frmDir.Description = frm_ChoiceMethod_Description
            Select Case frmDir.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    ' L'utente ha scelto il percorso
                    pathOp = frmDir.SelectedPath
                    If bBackup Then
                        ' Se sono in backup, posso accettare qualsiasi directory purchè vuota
                        ' in caso in cui non sia vuota mi premunisco di cancellarne i contenuti,
                        ' altrimenti la procedura andrebbe in errore
                        Dim backupDir As New System.IO.DirectoryInfo(pathOp)
                        If backupDir.Name.Equals(DIR_BACKUP) Then
                            Dim fInfo As System.IO.FileInfo
                            For Each fInfo In backupDir.GetFiles
                                System.IO.File.Delete(fInfo.FullName)
                            Next
                        Else
                            backupDir = New System.IO.DirectoryInfo(backupDir.FullName & "\" & Me.DIR_BACKUP)
                            backupDir.Create()
                            Dim fInfo As System.IO.FileInfo
                            For Each fInfo In backupDir.GetFiles
                                System.IO.File.Delete(fInfo.FullName)
                            Next
                            pathOp = pathOp & "\" & Me.DIR_BACKUP
                        End If
                        res.iEsito = 0
                    Else
                        ' Se non esiste la directory delle macro allora la creo
                        If Not System.IO.Directory.Exists(Me.m_pathBackupRestore) Then System.IO.Directory.CreateDirectory(Me.m_pathBackupRestore)
                        ' For a restore, the chosen folder must be named DIR_BACKUP and hold at
                        ' least two files, otherwise the result is -4. Or does not short-circuit,
                        ' so GetFiles runs even when the name already fails. For example, a
                        ' DIR_BACKUP folder with one file gives -4.
                        If Not New System.IO.DirectoryInfo(pathOp).Name.Equals(DIR_BACKUP) Or _
                            System.IO.Directory.GetFiles(pathOp).Length < 2 Then
                            res.iEsito = -4
                        Else
                            res.iEsito = 0
                        End If
                    End If
                Case Windows.Forms.DialogResult.Cancel
                    ' L'utente ha deciso di annullare l'operazione
                    res.iEsito = -2
            End Select
            frmDir.Dispose()
        Catch ex As Exception
            res.iEsito = -1
            res.strNomeFunzione = "GetDirectory"
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            GetDirectory = res
        End Try
    End Function

    ''' <summary>
    ''' Entry point for a restore, mirroring Backup but without the macro-count check. The server
    ''' branch passes the count reported by GetInfo to RestoreServer as the number of macros to
    ''' fetch. The folder branch passes on -4 from GetDirectory for an invalid backup folder.
    ''' </summary>
    Public Function Restore() As RESULT
        Dim res As New RESULT()
        Try
            Dim supportType As SUPPORT
            res = GetSupport(supportType)
            Select Case res.iEsito
                Case 0
                    Select Case supportType
                        Case SUPPORT.VELBEBEX
                            ' Controllo se ci sono già sequenze salvate sul server in backup
                            Dim numeroSequenzeInBackup As Integer
                            Dim dataUltimoBackup As Date
                            res = GetInfo(numeroSequenzeInBackup, dataUltimoBackup)
                            Select Case res.iEsito
                                Case 0
                                    Dim frmBackup As New frmBackupRestore()
                                    With frmBackup
                                        .Modalita = frmBackupRestore.MODE.RESTORE
                                        .NumeroMacroDataBase = macros.NumeroMacro
                                        .NumeroMacroBackup = numeroSequenzeInBackup
                                        .DataUltimoBackup = dataUltimoBackup
                                    End With
                                    Select Case frmBackup.ShowDialog
                                        ' l'utente ha scelto di effettuare il restore, cliccando su b.Ok
                                        Case System.Windows.Forms.DialogResult.OK
                                            frmBackup.btnOk.Enabled = False
                                            frmBackup.btnAnnulla.Enabled = False
                                            frmBackup.Visible = True
                                            System.Windows.Forms.Application.DoEvents()
                                            res = Me.RestoreServer(frmBackup.pbBackupRestore, numeroSequenzeInBackup)

                                            ' l'utente ha scelto di non effettuare il restore, cliccando su b.Annulla
                                        Case System.Windows.Forms.DialogResult.Cancel
                                            res.iEsito = -2
                                    End Select
                                    frmBackup.Dispose()

                                Case -1
                                    ' errore generico
                                    res.iEsito = -1
                                Case -3
                                    ' Non ci sono sequenze nel server
                                    res.iEsito = -3
                            End Select

                        Case SUPPORT.PERSONAL_PATH
                            Dim dirOperation As String
                            dirOperation = ""
                            res = GetDirectory(dirOperation, False)
                            Select Case res.iEsito
                                Case 0
                                    Dim frmRestore As New frmBackupRestore()
                                    With frmRestore
                                        .Modalita = frmBackupRestore.MODE.RESTORE
                                        .NumeroMacroDataBase = macros.NumeroMacro
                                    End With
                                    Select Case frmRestore.ShowDialog
                                        Case System.Windows.Forms.DialogResult.OK
                                            frmRestore.btnOk.Enabled = False
                                            frmRestore.btnAnnulla.Enabled = False
                                            frmRestore.Visible = True

                                            System.Windows.Forms.Application.DoEvents()
                                            res = Me.RestorePath(dirOperation, frmRestore.pbBackupRestore)
                                        Case System.Windows.Forms.DialogResult.Cancel
                                            res.iEsito = -2
                                    End Select
                                    frmRestore.Dispose()
                                Case -1
                                    ' Errore generico
                                    res.iEsito = -1
                                Case -2
                                    ' Operazione annullata
                                    res.iEsito = -2
                                Case -4
                                    ' Directory di backup non valida
                                    res.iEsito = -4
                            End Select
                    End Select
                Case -1
                    ' Errore generico
                    res.iEsito = -1
                Case -2
                    ' Operazione annullata
                    res.iEsito = -2
            End Select
        Catch ex As Exception
            res.iEsito = -1
            res.strNomeFunzione = ""
            res.strExceptionMsg = ex.Message
            res.strExceptionStack = ex.StackTrace
        Finally
            Restore = res
        End Try
    End Function

    ''' <summary>
    ''' Restores the trial folder written by BackupTrial straight into the live folder, with no
    ''' staging, so files written before a failure remain in place. It stops at the first -17. The
    ''' trial folder is emptied only after a fully successful pass, so a failed restore can be run
    ''' again from the same files.
    ''' </summary>
    Public Function RestoreTrial() As RESULT
        Dim res As New RESULT()
        Try

            Dim iRes As Integer

            Try
                ' The live folder is created if missing, because every converted file is written
                ' straight into it.
                If Not System.IO.Directory.Exists(Me.m_pathBackupRestore) Then System.IO.Directory.CreateDirectory(Me.m_pathBackupRestore)
                Dim infoSource As New System.IO.DirectoryInfo(Application.StartupPath & DIR_BACKUP_TRIAL)
                Dim files() As System.IO.FileInfo = infoSource.GetFiles
                Dim fSource As System.IO.FileInfo
                Dim idxFile As Integer
                idxFile = 0
                Do While res.iEsito.Equals(0) AndAlso idxFile < files.Length
                    fSource = files(idxFile)
                    Dim destSave As String = Me.m_pathBackupRestore & fSource.Name
                    Select Case fSource.Extension.ToLower()
                        Case ".mmnk"
                            'file In String che necessitano della chiave privata locale estesa
                            Dim macroString As String = ""

                            iRes = Cryptography.Utility.DecFileInString(macroString, fSource.FullName, myCPin.PIN)
                            'In un backup su file è migliore controllare che il pin sia quello giusto
                            Try
                                Dim xmlDoc As New System.Xml.XmlDocument()
                                xmlDoc.InnerXml = macroString
                                iRes = Cryptography.Utility.EncStringInFile(macroString, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                            Catch parseEx As Exception
                                res.iEsito = -17
                            End Try

                        Case ".mrec"
                            'Files con Estensione mrec, file in byte cifrati localmente
                            Dim macroByte() As Byte = Nothing

                            iRes = Cryptography.Utility.DecFileInByte(macroByte, fSource.FullName, myCPin.PIN)
                            'il primo byte che legge viene ritornato in opportuna variabile di uscita.
                            iRes = Cryptography.Utility.EncByteInFile(macroByte, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                            macroByte = Nothing
                        Case ".mnk"
                            Dim xmlTBE As String = Utility.DecryptOldToolbarMacro(fSource.FullName)
                            iRes = Cryptography.Utility.EncStringInFile(xmlTBE, destSave.Substring(0, destSave.LastIndexOf(".")) & ".mmnk", mnkCertificato.EncryptedKey(myCPin.PIN))
                        Case ".rec"
                            'Macro supportate con le versioni > della 1.4.0.4 Release Candidate 0
                            'Come per le altre macro si usa il controllo md5 e si scompattano i file in una fase successiva
                            Dim tmpFile As String = Me.m_pathBackupRestore & fSource.Name & ".dec"
                            Dim ris As Integer = mySecurity.DecFile(myCPin.PIN, fSource.FullName, tmpFile, Crypter.CryptAlgorithms.Rijndael)
                            If ris.Equals(0) Then
                                iRes = Cryptography.Utility.EncryptFile(tmpFile, destSave.Substring(0, destSave.LastIndexOf(".")) & ".mrec", _
                                                            mnkCertificato.EncryptedKey(myCPin.PIN))
                                System.IO.File.Delete(tmpFile)
                            End If
                        ' identita.dat goes through whole-file Rijndael decryption to
                        ' identita.mdat; macro.dat is copied unchanged, and File.Copy throws if
                        ' the live folder already holds one, ending with -1. Other .dat files are
                        ' decrypted with the PIN and written with the local key, the reverse of
                        ' BackupTrial.
                        Case ".dat"
                            'macro.dat e config.dat (entrambi In String chiaro)
                            If fSource.Name.Equals("identita.dat") Then
                                iRes = mySecurity.DecFile(myCPin.PIN, fSource.FullName.Substring(0, fSource.FullName.Length - 3) & "dat", _
                                                 destSave.Substring(0, destSave.Length - 3) & "dec", _
                                                 Crypter.CryptAlgorithms.Rijndael)

                                Dim macroString As String = ""
                                If iRes = 0 Then iRes = IO.File.FileToString(macroString, destSave.Substring(0, destSave.Length - 3) & "dec")
                                If iRes = 0 Then iRes = Cryptography.Utility.EncStringInFile(macroString, destSave.Substring(0, destSave.Length - 3) & "mdat", mnkCertificato.EncryptedKey(myCPin.PIN))
                                ' An identity that does not come over stops the restore, as a wrong PIN does.
                                If iRes <> 0 Then res.iEsito = -17

                                System.IO.File.Delete(destSave.Substring(0, destSave.Length - 3) & "dec")
                            Else
                                If fSource.Name.Equals("macro.dat") Then
                                    System.IO.File.Copy(fSource.FullName, destSave)
                                Else
                                    Dim macroString As String = ""
                                    iRes = Cryptography.Utility.DecFileInString(macroString, fSource.FullName, myCPin.PIN)
                                    iRes = Cryptography.Utility.EncStringInFile(macroString, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                                End If
                            End If
                        ' As in RestorePath, the identity must parse as XML after PIN decryption;
                        ' otherwise -17 stops the loop.
                        Case ".mdat"
                            'identita.mdat (file in String che necessita della chiave privata locale estesa)
                            Dim macroString As String = ""

                            iRes = Cryptography.Utility.DecFileInString(macroString, fSource.FullName, myCPin.PIN)
                            'In un backup su file è migliore controllare che il pin sia quello giusto
                            Try
                                Dim xmlDoc As New System.Xml.XmlDocument()
                                xmlDoc.InnerXml = macroString
                                iRes = Cryptography.Utility.EncStringInFile(macroString, destSave, mnkCertificato.EncryptedKey(myCPin.PIN))
                            Catch parseEx As Exception
                                res.iEsito = -17
                            End Try
                    End Select
                    idxFile += 1
                Loop

                If res.iEsito = 0 Then
                    ' The trial copies are deleted only after every file came over, so a later
                    ' failure never loses the only copy.
                    IO.Directory.DeleteAllFileInDir(Application.StartupPath & DIR_BACKUP_TRIAL)
                    res.iEsito = 0
                End If
            Catch ex As Exception
                res.iEsito = -1
                res.strNomeFunzione = ""
                res.strExceptionMsg = ex.Message
                res.strExceptionStack = ex.StackTrace
            End Try
        Finally
            RestoreTrial = res
        End Try
    End Function
#End Region
End Class
