Option Strict On
Option Explicit On 


Imports log4net
Imports Microsoft.Win32
Imports Microsoft.Web.Services2.Security.X509


Public Class CTrial

    ''' <summary>
    ''' Logger named after CTrial; the #1# and #2# tags in its messages show which catch block wrote
    ''' the entry.
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Name of the registry value that holds the encrypted expiration date.
    ''' </summary>
    Private strNomeValore As String = "expiration"
    Private strListaValori() As String
    ''' <summary>
    ''' Text of the expiration date as read from or written to the registry, shared by both branches
    ''' of CheckScadenza.
    ''' </summary>
    Private strDataScadenza As String
    Private strPassword As String = "<TRIAL_PASSWORD>"

    ''' <summary>
    ''' Returns the whole days left in the trial, or -1 once the stored date has passed; on first
    ''' run it writes a date 31 days ahead and returns the days until it. The registry keys are
    ''' created if absent, so a missing value is treated as a new install.
    ''' </summary>
    Public Function CheckScadenza() As Long
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        key = key.CreateSubKey("Velbebex")
        Dim keyCryptoMnk As RegistryKey = key.CreateSubKey("belleno")

        strListaValori = keyCryptoMnk.GetValueNames
        Dim blnScadenzaOttenuta As Boolean = False
        Dim i As Integer = 0

        ' Scans the value names until the expiration entry is found; the flag stops the loop after
        ' the first match.
        Do While i < strListaValori.Length And Not blnScadenzaOttenuta
            If strListaValori(i) = strNomeValore Then
                blnScadenzaOttenuta = True

                strDataScadenza = CType(keyCryptoMnk.GetValue(strNomeValore), String)
                ' Uses the same key text as the EncryptString call below, so what one writes the
                ' other reads back.
                Cryptography.Utility.DecryptString(strDataScadenza, "<TRIAL_ENCRYPTION_KEY>")

                Dim dataScadenza As Date = CDate(strDataScadenza)

                ' A date already in the past returns -1 without calling DateDiff.
                If Now > dataScadenza Then
                    CheckScadenza = -1
                Else
                    CheckScadenza = DateDiff(DateInterval.Day, Now, dataScadenza)
                End If
            End If
            i = i + 1
        Loop

        ' No stored date was found, so a 31-day trial starts from now and is saved.
        If Not blnScadenzaOttenuta Then
            Try
            Catch ex As Exception
            End Try
            ' ToString here and CDate on reading both follow the current culture's date format.
            strDataScadenza = Now().AddDays(31D).ToString

            CheckScadenza = DateDiff(DateInterval.Day, Now, CDate(strDataScadenza))

            Cryptography.Utility.EncryptString(strDataScadenza, "<TRIAL_ENCRYPTION_KEY>")

            ' Stores the value that went through EncryptString, for CheckScadenza to read on the
            ' next call.
            keyCryptoMnk.SetValue(strNomeValore, strDataScadenza)
        End If

        keyCryptoMnk.Close()
        key.Close()
    End Function

    ''' <summary>
    ''' Loads the first of bellenoTrial.dat or mneAlririo.dat found in the startup folder, decrypts
    ''' it to Base64 text and builds the certificate from that text. It returns Nothing when neither
    ''' file exists, or after logging the error when any step fails.
    ''' </summary>
    Public Function GetCertificate() As X509Certificate
        Dim certificate As X509Certificate = Nothing

        Dim strpath As String = System.Windows.Forms.Application.StartupPath

        Try

            If System.IO.File.Exists(strpath & "\bellenoTrial.dat") Then
                strpath = strpath & "\bellenoTrial.dat"
            ElseIf System.IO.File.Exists(strpath & "\mneAlririo.dat") Then
                strpath = strpath & "\mneAlririo.dat"
            End If

            ' If strpath still equals the startup folder, neither file was found.
            If strpath <> System.Windows.Forms.Application.StartupPath Then
                Dim MyFile() As Byte = LeggiFileCrittografato(strpath)

                Dim myTripleDES As New TripleDES

                ' Rileggo i Dati Decrittati dal File
                Dim DecryptString As String = myTripleDES.Decrypt(MyFile)

                ' The decrypted text must be the Base64 form that CrittografaCertificato encrypts.
                certificate = X509Certificate.FromBase64String(DecryptString)
            End If

            Return certificate
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads a whole file into memory and returns it as Base64 text; if the file cannot be read,
    ''' the error goes only to the console.
    ''' </summary>
    Private Function FileToStringBase64(ByVal strNameFile As String) As String
        Dim byteData As Byte() = Nothing
        Try
            Dim objFile As New System.IO.FileStream(strNameFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)


            ' Get the binary representation of the file
            ' Initialize the buffer using the Length of the data stream
            byteData = New Byte(CInt(objFile.Length - 1)) {}
            ' Read the data stream from 0 (cursor) to the length of the data stream
            Dim li_lenghtfile As Long = objFile.Read(byteData, 0, CInt((objFile.Length)))
            ' Close the data stream - Save your memory!
            objFile.Close()

        Catch Ex As Exception
            Console.WriteLine("{0}", Ex.Message)
        End Try

        Dim stringData As String = ""
        Try
            ' Convert the binary data to Base64 as a String
            stringData = Convert.ToBase64String(byteData, 0, byteData.Length)
        Catch e As ArgumentNullException
            Console.WriteLine("Binary data array is null.")
        End Try

        Return stringData
    End Function

    ''' <summary>
    ''' Reverses GetCertificate's reading path: it Base64-encodes the certificate file, encrypts it,
    ''' writes the cipher bytes next to it as a .dat file and returns them.
    ''' </summary>
    Private Function CrittografaCertificato(ByVal strNameCertificate As String) As Byte()
        Dim strCertificate As String = FileToStringBase64(strNameCertificate)

        Dim myTripleDES As New TripleDES

        Dim MyCipherText() As Byte = myTripleDES.Encrypt(strCertificate)

        ' Drops the first dot and the three characters after it, so C:\certs\trial.cer becomes
        ' C:\certs\trial.dat.
        strNameCertificate = strNameCertificate.Remove(strNameCertificate.IndexOf("."), 4) & ".dat"

        ' CreateNew throws if the .dat file already exists, so an earlier output is never
        ' overwritten; that exception is not caught here.
        Dim FileCrittografato As New System.IO.FileStream(strNameCertificate, System.IO.FileMode.CreateNew, System.IO.FileAccess.Write)

        ' Write data array to file
        FileCrittografato.Write(MyCipherText, 0, MyCipherText.Length)


        ' Close File
        FileCrittografato.Close()

        Return MyCipherText
    End Function

    ''' <summary>
    ''' Reads the whole file as raw bytes; on failure it logs and returns Nothing, which
    ''' GetCertificate then hands to Decrypt.
    ''' </summary>
    Private Function LeggiFileCrittografato(ByVal strNameCertificate As String) As Byte()
        Dim FileCrittografato As System.IO.FileStream
        Dim MyFile() As Byte = Nothing

        Try
            ' Create new FileStream object
            FileCrittografato = New System.IO.FileStream(strNameCertificate, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' Be sure you set the buffer equal to the data stream's length
            MyFile = New Byte(CInt((FileCrittografato.Length - 1))) {}

            ' Read Data from the file
            FileCrittografato.Read(MyFile, 0, CInt(FileCrittografato.Length))

            ' Close the File
            FileCrittografato.Close()
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

        Return MyFile

    End Function

    ''' <summary>
    ''' Removes every subfolder of the macros folder under the startup path, with all its contents;
    ''' files lying directly in macros are kept, and the result is always the default False.
    ''' </summary>
    Private Function DeleteAllMacros() As Boolean
        Dim strMacros As String = System.Windows.Forms.Application.StartupPath & "\macros"
        Dim di As New System.IO.DirectoryInfo(strMacros)
        Dim diar1 As System.IO.DirectoryInfo() = di.GetDirectories

        Dim dra As System.IO.DirectoryInfo
        For Each dra In diar1
            ' True deletes recursively, so non-empty folders are removed too.
            dra.Delete(True)
        Next
    End Function
End Class
