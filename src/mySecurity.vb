Imports log4net
Module mySecurity

    ''' <summary>
    ''' In .NET Framework, ogni file ha il suo logger, 
    ''' che viene rappresentato da un'istanza della classe log4net.ILog
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Decodifica il file cifrato passato come parametro (utilizzando lo stesso algoritmo 
    ''' con cui è stato eseguito la codifica, e la stessa 'password')
    ''' </summary>
    ''' <param name="pwd">password di decodifica</param>
    ''' <param name="fin">file cifrato di input</param>
    ''' <param name="fdout">file in chiaro di output</param>
    ''' <param name="algorithm"> algoritmo di cifratura (MD5, Rijndael=AES, Rc2, TripleDes)</param>
    ''' <returns>=0 successo!, -2 exception controllata, -1 exception generica</returns>
    Public Function DecFile(ByVal pwd As String, ByVal fin As String, _
                        ByVal fdout As String, Optional ByVal algorithm As Crypter.CryptAlgorithms = _
                        Crypter.CryptAlgorithms.Rijndael) As Integer
        Try

            Dim crypter As New Crypter

            crypter.CryptAlgorithm = algorithm
            crypter.IV = "initvect"
            crypter.Key = pwd

            crypter.FileIn = fin
            crypter.FileOut = fdout

            ' Chiamata al metodo Decrypt 
            crypter.Decrypt()

            Return 0

        Catch ex As ApplicationException

            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & _
                      "Sorgente eccezione: " & ex.StackTrace)

            Return -2

        Catch ex As Exception

            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & _
                      "Sorgente eccezione: " & ex.StackTrace)

            Return -1

        End Try
    End Function

    ''' <summary>
    ''' Codifica il file in chiaro passato come parametro utilizzando l'algoritmo specificato 
    ''' e una password
    ''' </summary>
    ''' <param name="pwd">password di codifica</param>
    ''' <param name="fin">file in chiaro di input</param>
    ''' <param name="feout">file cifrato di output</param>
    ''' <param name="algorithm">algoritmo di cifratura (MD5, Rijndael=AES, Rc2, TripleDes)</param>
    ''' <returns>=0 successo!, -2 exception controllata, -1 exception generica</returns>
    Public Function EncFile(ByVal pwd As String, ByVal fin As String, ByVal feout As String, _
                        Optional ByVal algorithm As Crypter.CryptAlgorithms = _
                        Crypter.CryptAlgorithms.Rijndael) As Integer
        Try

            Dim crypter As New Crypter

            crypter.CryptAlgorithm = algorithm
            crypter.IV = "initvect"
            crypter.Key = pwd

            crypter.FileIn = fin
            crypter.FileOut = feout

            ' Chiamata al metodo Encrypt 
            crypter.Encrypt()

            Return 0

        Catch ex As ApplicationException

            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & _
                      "Sorgente eccezione: " & ex.StackTrace)

            Return -2

        Catch ex As Exception

            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & _
                      "Sorgente eccezione: " & ex.StackTrace)

            Return -1

        End Try
    End Function

End Module
