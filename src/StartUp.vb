Module StartUp
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private localizationPath As String = Application.StartupPath & "\Languages\"

    Public Sub CompleteUpdate()

        Dim oldPath As String
        ' Failures here are swallowed so a locked or protected folder never stops the steps below.
        Try
            'elimino la vecchia cartella della lingua italiana non più spedita
            ' e quindi non più disponibile
            oldPath = localizationPath & "italiano"
            If System.IO.Directory.Exists(oldPath) Then
                System.IO.Directory.Delete(oldPath, True)
            End If
        Catch ex As UnauthorizedAccessException
        Catch ex As Exception
        End Try

        Try
            ' If this throws, for example on a features file that cannot be read, the Catch below
            ' logs #238# and LoadRunOnce is skipped on this start.
            ReadNewFeatures()

            ' -1 means no helper ran, 3 means the helper was missing from the startup folder and
            ' none ran, anything else is the helper's exit code. Codes other than -1, 0 and 3 are
            ' not logged.
            Select Case LoadRunOnce()
                Case -1
                    log.Info("Sostituzione NON avvenuta con successo")
                Case 0
                    log.Info("Sostituzione avvenuta con successo")
                Case 3
                    log.Debug("--debug msg 2--")
            End Select
        Catch ex As Exception
            log.Error("#238# Catturata eccezione: " & ex.Message & ControlChars.CrLf & _
                      "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' A language not listed falls back to the Italian files. Returns True when the new features
    ''' were shown and accepted, or when only the old file exists.
    ''' </summary>
    Private Function ReadNewFeatures() As Boolean

        Dim NewFeatsFilePath As String = Application.StartupPath & "\NewFeats.txt"
        Dim OldFeatsFilePath As String = Application.StartupPath & "\OldFeats.txt"

        Select Case main.configMnk.CurrentLanguage
            Case "italian"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_it.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_it.txt"
            Case "espanol"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_es.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_es.txt"
            Case "english"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_en.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_en.txt"
            Case "deutsch"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_de.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_de.txt"
            Case "francais"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_fr.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_fr.txt"
            Case "czech"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_cz.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_cz.txt"
            Case "slovak"
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_sz.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_sz.txt"
            Case Else
                NewFeatsFilePath = Application.StartupPath & "\Manuals\NewFeats_it.txt"
                OldFeatsFilePath = Application.StartupPath & "\Manuals\OldFeats_it.txt"
        End Select

        If System.IO.File.Exists(NewFeatsFilePath) Then
            ' apro file in lettura
            Dim FileReaded As System.IO.StreamReader = System.IO.File.OpenText(NewFeatsFilePath)

            ' Room for 255 lines plus the Nothing that ends the loop; a longer file makes the
            ' array grow by 256 more each time it is full.
            Dim ArrayTextReaded(255) As String
            Dim ActualRead As String
            Dim LinesNumber As Integer = 0
            Dim UpdateDone As Boolean

            Try
                Do
                    ActualRead = FileReaded.ReadLine
                    If LinesNumber > ArrayTextReaded.GetUpperBound(0) Then ReDim Preserve ArrayTextReaded(LinesNumber + 255)
                    ArrayTextReaded(LinesNumber) = ActualRead
                    LinesNumber += 1
                Loop While Not (ArrayTextReaded(LinesNumber - 1) Is Nothing)

                ' After the loop LinesNumber is the line count plus one: a 5-line file gives 6 and
                ' passes 5.
                UpdateDone = DisplayInfo(ArrayTextReaded, LinesNumber - 1, NewFeatsFilePath)
            Finally
                ' The reader must be closed before the Move below, since the file cannot be moved
                ' while it is still open; it is closed when the reading or the dialog throws too.
                FileReaded.Close()
            End Try
            If UpdateDone Then
                ' se l'aggiornamento è avvenuto, sposto il file New nel file Old

                Try
                    ' File.Move throws when the destination exists, so an earlier Old file is
                    ' removed first.
                    If System.IO.File.Exists(OldFeatsFilePath) Then
                        System.IO.File.Delete(OldFeatsFilePath)
                    End If

                    System.IO.File.Move(NewFeatsFilePath, OldFeatsFilePath)
                Catch ex As System.IO.IOException
                    log.Error("#69# Catturata Eccezione IO: " & ex.Message & ControlChars.CrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
                Catch ex As Exception
                    log.Error("#70# Catturata eccezione: " & ex.Message & ControlChars.CrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
                End Try
                ' Returned even if the move failed and was logged; the New file then stays and the
                ' dialog appears again next start.
                Return True

            Else
                ' Any answer other than Yes leaves the New file in place, so the dialog is shown
                ' again next start.
                Return False
            End If

        Else
            ' verifico la presenza di vecchie feats.
            ' Le vecchie feats sono già note al programmatore, quindi non vengono visualizzate.
            If System.IO.File.Exists(OldFeatsFilePath) Then
                Return True
            Else
                log.Info("Non ci sono nuove caratteristiche")
                Return False
            End If
        End If



    End Function

    Private Function DisplayInfo(ByVal arrayTxt() As String, ByVal nLine As Integer, ByVal strpath As String) As Boolean

        Dim strTxt As String
        strTxt = ""

        For ii As Integer = 1 To nLine - 2
            If arrayTxt(ii) <> "" Then
                ' Each non-empty line gets CrLf on both sides, so consecutive lines are separated
                ' by a blank line.
                strTxt += ControlChars.CrLf & arrayTxt(ii) & ControlChars.CrLf
            End If

        Next

        Dim frm As New frmNewFeatures(arrayTxt(0), strTxt, arrayTxt(nLine - 1), True)
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Two independent stages: distribute the helper from the startup folder, then run it in the
    ''' folder of the current certificate.
    ''' </summary>
    Private Function LoadRunOnce() As Integer
        Dim fname As String

        fname = "RunOnce115.exe"
        LoadRunOnce = -1

        'Riconneto la reference directory
        If System.IO.File.Exists(Application.StartupPath & "\" & fname) Then
            log.Debug("Il file RunOnce.exe esiste!")
            ' Both DLLs must be in the startup folder, but only the helper and
            ' Microsoft.Web.Services2.dll are copied, into every subfolder of macros, overwriting
            ' existing copies.
            If System.IO.Directory.Exists(Application.StartupPath & "\macros") AndAlso _
                     System.IO.File.Exists(Application.StartupPath & "\Interop.EPASSMDLibFull.dll") AndAlso _
                     System.IO.File.Exists(Application.StartupPath & "\Microsoft.Web.Services2.dll") Then
                Dim srcDir As New System.IO.DirectoryInfo(Application.StartupPath & "\macros")

                Dim entries As System.IO.DirectoryInfo() = srcDir.GetDirectories
                Try
                    For y As Integer = 0 To entries.Length - 1
                        ' carico il RunOnce115
                        System.IO.File.Copy(Application.StartupPath & "\" & fname, entries(y).FullName & "\" & fname, True)
                        System.IO.File.Copy(Application.StartupPath & "\Microsoft.Web.Services2.dll", entries(y).FullName & "\Microsoft.Web.Services2.dll", True)
                    Next
                    ' Removing the startup copy once every subfolder has one makes distribution
                    ' happen once; later starts return 3 unless a helper still runs below. After a
                    ' failed copy it stays, and the next start distributes it again.
                    System.IO.File.Delete(Application.StartupPath & "\" & fname)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        Else
            log.Debug("--debug msg 1--")
            LoadRunOnce = 3
        End If

        Try
            ' Runs even when nothing was distributed now, so a helper copied on an earlier start
            ' but not yet run still runs.
            If System.IO.Directory.Exists(Application.StartupPath & "\macros") Then

                Dim dirmacros_src As New System.IO.DirectoryInfo(Application.StartupPath & "\macros")

                Dim entries As System.IO.DirectoryInfo() = dirmacros_src.GetDirectories
                For y As Integer = 0 To entries.Length - 1

                    ' Only the subfolder whose name equals main.mnkCertificato("") runs its
                    ' helper.
                    If entries(y).Name = main.mnkCertificato("") AndAlso System.IO.File.Exists(entries(y).FullName & "\" & fname) Then
                        Dim myProcess As New System.Diagnostics.Process
                        myProcess.StartInfo.FileName = entries(y).FullName & "\" & fname
                        ' The helper receives the certificate value and the current language
                        ' joined by ";".
                        myProcess.StartInfo.Arguments = main.mnkCertificato("") & ";" & main.configMnk.CurrentLanguage
                        myProcess.StartInfo.RedirectStandardOutput = True
                        ' UseShellExecute must be False for output redirection to be allowed.
                        myProcess.StartInfo.UseShellExecute = False
                        myProcess.StartInfo.CreateNoWindow = False
                        myProcess.Start()
                        ' Startup waits here until the helper exits, and its exit code replaces -1
                        ' or 3. Its output is read to the end first, or a helper that writes more
                        ' than the pipe holds would block and never exit.
                        myProcess.StandardOutput.ReadToEnd()
                        myProcess.WaitForExit()
                        LoadRunOnce = myProcess.ExitCode
                        ' Deleting the helper afterwards keeps it to a single run; File.Delete
                        ' does not throw when a file is already absent.
                        System.IO.File.Delete(entries(y).FullName & "\" & fname)
                        System.IO.File.Delete(entries(y).FullName & "\Interop.EPASSMDLibFull.dll")
                        System.IO.File.Delete(entries(y).FullName & "\Microsoft.Web.Services2.dll")
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

End Module
