Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Helpers of the Smart Panel: the state shared by the listeners (ToolbarEnable,
''' WinIsShuttingDown), the site of a macro file, the names of a page's forms, the submit of a
''' filled form and the placing of the panel beside the Internet Explorer window.
''' </summary>
Public Class TBUtility

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' False while the panel must not act: the toolbar is disabled, or frm_SalvaUrl is open.
    ''' </summary>
    Public Shared ToolbarEnable As Boolean
    ''' <summary>Set by the session-end handlers, so that frmController can close.</summary>
    Public Shared WinIsShuttingDown As Boolean

    Private Const MACRO_EXT As String = ".xml.mmnk"

    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Integer

    ''' <summary>
    ''' The site of a macro file: "C:\...\www.sito.it.xml.mmnk" gives "www.sito.it" (the domain
    ''' BrowserListener.GetFileName made the name from). "" gives "".
    ''' </summary>
    Public Shared Function FileNametoURL(ByVal fileName As String) As String
        If fileName Is Nothing Then Return ""
        Dim nome As String = fileName.Substring(fileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        If nome.ToLower.EndsWith(MACRO_EXT) Then nome = nome.Substring(0, nome.Length - MACRO_EXT.Length)
        Return nome
    End Function

    ''' <summary>
    ''' True when a posted form of the site of fileName may be offered for saving: the Smart Panel
    ''' is wanted and the site is not on urlHideList.
    ''' </summary>
    Public Shared Function saveonsbumbitEnable(ByVal fileName As String) As Boolean
        Try
            If Not main.configMnk.WantTB Then Return False
            If String.IsNullOrEmpty(fileName) Then Return False
            If Not main.urlHideList Is Nothing AndAlso main.urlHideList.ThereIsUrl(FileNametoURL(fileName)) >= 0 Then Return False
            Return True
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The name a form is saved under (the TableName HTMLParser gives it, the "name" of the form
    ''' in the .mmnk): its name attribute, else its id, else "form" and its 1-based position in
    ''' the page; nameSuffix, if given, is appended.
    ''' </summary>
    Public Function GenerateFormName(ByVal form As mshtml.IHTMLElement, ByVal formCounter As Integer, ByVal doc As mshtml.HTMLDocumentClass, ByVal nameSuffix As String) As String
        Dim nome As String = Testo(form.getAttribute("name", 0))
        If nome = "" Then nome = Testo(form.getAttribute("id", 0))
        If nome = "" Then nome = "form" & formCounter.ToString
        Return nome & Testo(nameSuffix)
    End Function

    ''' <summary>
    ''' Submits the filled form (an HTMLFormElement); Nothing does nothing.
    ''' </summary>
    Public Sub DoSubmit(ByVal form As Object)
        Try
            If form Is Nothing Then Exit Sub
            CType(form, mshtml.HTMLFormElement).submit()
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' True when the form (a table of HTMLParser) can be logged into by a plain submit: it has a
    ''' submit or image button. Otherwise the site is saved with automatic login "not supported".
    ''' </summary>
    Public Function AutoSubmitEnable(ByVal form As DataTable) As Boolean
        If form Is Nothing OrElse Not form.Columns.Contains("type") Then Return False
        For Each riga As DataRow In form.Rows
            Dim tipo As String = Testo(riga("type")).ToLower
            If tipo = "submit" OrElse tipo = "image" Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The Internet Explorer window the panel goes beside: the foreground window.
    ''' </summary>
    Public Function setCurrentWindow() As IntPtr
        Try
            Return New IntPtr(Win32.WindowsManagement.GetForegroundWindow())
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return IntPtr.Zero
        End Try
    End Function

    ''' <summary>
    ''' Height of IE's bars: from the top of the window to the top of the page view (the tab or
    ''' the "Shell DocObject View" child). 0 when the view is not found.
    ''' </summary>
    Public Function calculateIEToolbarSize(ByVal hWnd As IntPtr) As Integer
        Try
            If hWnd.Equals(IntPtr.Zero) Then Return 0
            Dim vista As IntPtr = Win32.WindowsManagement.FindWindowEx(hWnd, IntPtr.Zero, "TabWindowClass", IntPtr.Zero)
            If vista.Equals(IntPtr.Zero) Then vista = Win32.WindowsManagement.FindWindowEx(hWnd, IntPtr.Zero, "Shell DocObject View", IntPtr.Zero)
            If vista.Equals(IntPtr.Zero) Then Return 0

            Dim rcIE As New RECT
            Dim rcVista As New RECT
            GetWindowRect(hWnd, rcIE)
            GetWindowRect(vista, rcVista)
            Return Math.Max(0, rcVista.Top - rcIE.Top)
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Adds a site to an encrypted url list file (Hidelist.dat, Forcelist.dat in the user's macro
    ''' folder, read by CUrlList), one per line, if it is not there yet.
    ''' </summary>
    Friend Shared Sub AddToUrlList(ByVal listName As String, ByVal url As String)
        Try
            If String.IsNullOrEmpty(url) Then Exit Sub
            Dim file As String = main.macroFilePath & main.mnkCertificato("") & "\" & listName
            Dim chiave As String = main.mnkCertificato.EncryptedKey(main.myCPin.PIN)
            Dim testo As String = ""
            If System.IO.File.Exists(file) AndAlso Not Cryptography.Utility.DecFileInString(testo, file, chiave).Equals(0) Then
                log.Error("AddToUrlList: impossibile decifrare " & file)
                Exit Sub
            End If
            For Each riga As String In testo.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If riga.Trim.ToLower = url.Trim.ToLower Then Exit Sub
            Next
            If testo <> "" AndAlso Not testo.EndsWith(vbCrLf) Then testo &= vbCrLf
            testo &= url.Trim & vbCrLf
            Cryptography.Utility.EncStringInFile(testo, file, chiave)
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Friend Shared Function Testo(ByVal o As Object) As String
        If o Is Nothing OrElse IsDBNull(o) Then Return ""
        Return o.ToString
    End Function

End Class
