' A small borderless toolbar window, shaped from a bitmap and draggable with the mouse, lets the
' user save the form being submitted in open browser pages to a macro XML file, and later fill a
' saved form version back into a page. The caller sets macrofilename, MappaPtr (browser objects)
' and optionally xPos/yPos before showing it. Load shapes the window and calls LoadMe. LoadMe
' places the window beside the browser and builds the context menu: Save at index 0, a forms
' submenu at index 1 filled by FillToolbar, and Close at index 2. CMenuClick and SaveForm both
' parse every page in MappaPtr through HTMLParser. Closing is cancelled unless the session is
' ending.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SHDocVw
Imports System.Drawing.Drawing2D
Imports log4net
Imports System.Web
Imports System.Threading
Imports mshtml
Imports System.Xml
Imports System.IO
Imports System.Web.Security
Partial Public Class frmController

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Inserire il codice di inizializzazione dopo la chiamata a InitializeComponent
    End Sub

    ''' <summary>
    ''' Handles and device contexts are passed as 32-bit integers, so callers convert window handles
    ''' with ToInt32 before calling.
    ''' </summary>
    Private Declare Function SetWindowRgn Lib "user32" (ByVal hwnd As Integer, ByVal hRgn As Integer, ByVal bRedraw As Boolean) As Integer
    Private Declare Function CreateEllipticRgn Lib "gdi32" (ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
    Private Declare Function Ellipse Lib "gdi32" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
    Private Declare Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Private Declare Function SetCapture Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function ReleaseCapture Lib "user32" () As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function GetCursorPos Lib "user32" (ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' Same field layout as the Win32 POINT; GetCursorPos fills it with screen coordinates.
    ''' </summary>
    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure
    ''' <summary>
    ''' Field order matches the Win32 RECT so GetWindowRect can fill it by reference with the
    ''' window's screen bounds.
    ''' </summary>
    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Private Const PS_SOLID As Short = 0
    ''' <summary>
    ''' True from a left-button MouseDown until the matching MouseUp; MouseMove only drags the
    ''' window while it is set.
    ''' </summary>
    Private bCaptured As Boolean
    Private iXSize As Short
    Private iYSize As Short
    ''' <summary>
    ''' Cursor position and window bounds recorded at MouseDown; every drag step is computed as an
    ''' offset from these, not from the previous step.
    ''' </summary>
    Private ptStartCursor As POINTAPI
    Private rcStartPos As RECT
    ''' <summary>
    ''' Combined in SetWindowPos so the call only moves the window, keeping its size and Z order.
    ''' </summary>
    Private Const SWP_NOZORDER As Short = 4
    Private Const SWP_NOSIZE As Short = 1
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Path of the macro XML; LoadMe is skipped when it is empty, and Closing derives a URL from
    ''' it.
    ''' </summary>
    Public macrofilename As String
    ''' <summary>
    ''' Browser objects, each cast to IWebBrowser2 when scanned; if empty, Load does not call
    ''' LoadMe.
    ''' </summary>
    Public MappaPtr As New ArrayList()
    Public handleFocused As System.IntPtr


    ''' <summary>
    ''' Starting location; when both are 0 and the window has not moved, LoadMe computes a position
    ''' from the browser window.
    ''' </summary>
    Public xPos, yPos As Integer

    ''' <summary>
    ''' Set by every LocationChanged, including programmatic moves, so Load clears it right after
    ''' assigning Location.
    ''' </summary>
    Private toolbarHasMoved As Boolean
    ''' <summary>
    ''' Set by the first drag step and cleared by the next MouseDown; Click checks it so releasing a
    ''' drag does not pop up the menu.
    ''' </summary>
    Private isMoving As Boolean
    Protected _bmpBackground As Bitmap = Nothing

    ''' <summary>
    ''' The session handlers set a shared flag that frmController_Closing reads to let the window
    ''' close during logoff or shutdown.
    ''' </summary>
    Private Sub frmController_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' to be notified that your application needs to clean up before the session end occurs.
        AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Shutdown.OnShuttingdown
        ' to be notified of when the shutdown occurs.
        AddHandler SystemEvents.SessionEnded, AddressOf Shutdown.OnShutdown
        handleFocused = Nothing
        Me.Text = main.strProductName

        ' White pixels of the background image become the cut-out parts of the window region.
        SetBackgroundBitmap(main.imgBGSmartPanel, Color.FromArgb(255, 255, 255))

        Me.ImageList1.Images.Add(main.icoForm)
        Me.ImageList1.Images.Add(main.imgSalva)
        Me.ImageList1.Images.Add(main.imgHideSmartPanel)

        Me.Location = New System.Drawing.Point(xPos, yPos)
        ' Must follow the Location assignment above, otherwise that initial placement would count
        ' as a user move and block LoadMe's auto-positioning.
        toolbarHasMoved = False

        Try
            ' Needs both a non-empty macro path and at least one browser; otherwise the menu is
            ' never built.
            If Not (IsNothing(macrofilename) OrElse macrofilename = "") And MappaPtr.Count() > 0 Then
                LoadMe()
            Else
            End If
        Catch ex As Exception
            log.Info("#frmController_Load#" + ex.Message)
        End Try

    End Sub

    Sub LoadMe()
        Dim c As MenuItem
        Try
            Dim configTB As New TBUtility

            ' Auto-positioning only when no position was supplied and the window has not been
            ' moved since Load.
            If xPos = 0 And yPos = 0 And Not toolbarHasMoved Then
                Dim ptBrowser As New System.Drawing.Point()

                Dim iehWnd As IntPtr
                Dim rct As New RECT

                iehWnd = configTB.setCurrentWindow
                Call GetWindowRect(iehWnd.ToInt32(), rct)


                Dim ieRect As Rectangle = System.Drawing.Rectangle.FromLTRB(rct.Left, rct.Top, rct.Right, rct.Bottom)


                ' Puts the toolbar 80 pixels left of the browser's right edge: a browser with Left
                ' 100 and width 800 gives xPos 820. yPos drops below the browser's toolbar height.
                xPos = ieRect.X + ieRect.Width - 80
                yPos = ieRect.Y + configTB.calculateIEToolbarSize(iehWnd)
                log.Info("TB X:" + CStr(xPos) + " TB Y:" + CStr(yPos))

                Dim pp As System.Drawing.Point = New System.Drawing.Point(xPos, yPos)
                Me.Location = pp
            End If
            ' The menu is rebuilt from scratch; later code reaches the items by position: 0 Save,
            ' 1 forms, 2 Close.
            Me.ContextMenu1.MenuItems.Clear()

            c = New MenuItem

            menuExt.SetExtEnable(c, True)
            menuExt.SetImageIndex(c, 1)
            c.Index = 0
            c.OwnerDraw = True
            c.Text = main.str_Salva
            Me.ContextMenu1.MenuItems.Add(c)
            AddHandler Me.ContextMenu1.MenuItems(0).Click, AddressOf SaveForm

            c = New MenuItem

            menuExt.SetExtEnable(c, True)
            menuExt.SetImageIndex(c, 0)
            c.Index = 1
            c.OwnerDraw = True
            c.Text = main.str_Accedi
            Me.ContextMenu1.MenuItems.Add(c)
            ' Stays disabled until FillToolbar finds at least one form.
            Me.ContextMenu1.MenuItems(1).Enabled = False

            'Carico le form relative all'utente
            Try
                ' Without the macro file the menu keeps only Save, a disabled forms item, and
                ' Close.
                If File.Exists(Me.macrofilename) Then
                    Dim xdoc As New XmlDocument
                    Dim macroFile As New TBMacroFile(Me.macrofilename, "", "", "", 0)

                    xdoc = macroFile.Load

                    If Not IsNothing(xdoc) Then
                        FillToolbar(xdoc)
                    End If
                Else
                End If
            Catch ex As Exception
                log.Info("#LoadMe#" + ex.Message)
            End Try

            ' Close is appended third, so its handler is attached through MenuItems(2).
            c = New MenuItem

            menuExt.SetExtEnable(c, True)
            menuExt.SetImageIndex(c, 2)
            c.Index = 0
            c.OwnerDraw = True
            c.Text = main.frm_Agent_mnu_close
            Me.ContextMenu1.MenuItems.Add(c)
            AddHandler Me.ContextMenu1.MenuItems(2).Click, AddressOf CloseForm

        Catch ex As Exception
            log.Error("---------------------------------------------------")
            log.Error(ex.Message)
            log.Error("---------------------------------------------------")
        End Try
    End Sub

    ''' <summary>
    ''' Each form element becomes a submenu of item 1, labelled by its descr attribute. Each ver
    ''' element inside it becomes a leaf wired to CMenuClick. For example, forms with 2 and 1
    ''' versions produce two submenus, three clickable leaves, and an enabled item 1.
    ''' </summary>
    Sub FillToolbar(ByVal xdoc As XmlDocument)
        Dim intForm As Integer = 0
        Dim intVer As Integer = 0

        ' Clearing first lets SaveForm call this again without duplicating entries.
        Me.ContextMenu1.MenuItems(1).MenuItems.Clear()
        For Each xFormElement As XmlElement In xdoc.GetElementsByTagName("form")
            'Descrizion delle form
            Me.ContextMenu1.MenuItems(1).MenuItems.Add(xFormElement.GetAttribute("descr"))
            ' intForm indexes the submenu just added; intVer restarts for every form.
            intVer = 0
            'Versioni delle Form
            For Each xversElement As XmlElement In xFormElement.GetElementsByTagName("ver")
                Me.ContextMenu1.MenuItems(1).MenuItems(intForm).MenuItems.Add(xversElement.GetAttribute("descr"))
                AddHandler Me.ContextMenu1.MenuItems(1).MenuItems(intForm).MenuItems(intVer).Click, AddressOf CMenuClick
                intVer = intVer + 1
            Next
            intForm = intForm + 1

        Next

        If intForm > 0 Then
            'abilita solo se abbiamo form disponibili
            Me.ContextMenu1.MenuItems(1).Enabled = True
        Else

        End If


    End Sub

    ''' <summary>
    ''' The clicked leaf gives the version text and its parent gives the form description. The macro
    ''' is reloaded to map that description to a form name, and the page that contains the form
    ''' receives the fill.
    ''' </summary>
    Sub CMenuClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim frmEl As HTMLFormElement
        Dim m As New MenuItem
        m = CType(sender, MenuItem)
        Dim nomeform As String = m.Text

        Dim padre As New MenuItem
        padre = CType(m.Parent, MenuItem)
        Dim formDescr As String = padre.Text

        Dim formName As String

        Dim tbm As New TBMacroFile(Me.macrofilename, "", "", "", 0)

        tbm.Load()

        formName = ""

        ' With duplicate descriptions the last match wins; with no match formName stays empty.
        For i As Integer = 0 To tbm.Forms.Length - 1

            If formDescr = tbm.Forms(i).formdescription Then
                formName = tbm.Forms(i).formname
            End If
        Next

        Dim oDoc As HTMLDocument
        oDoc = Nothing

        Dim doc As HTMLDocument
        doc = Nothing

        ' A browser that throws is skipped. oDoc ends as the last page whose parsed dataset has a
        ' table named formName, and doc as the last page read.
        For j As Integer = 0 To Me.MappaPtr.Count - 1
            Try
                Dim obj
                ' Used as it is: the round trip through IDispatch overflows the stack under Mono.
                obj = Me.MappaPtr(j)
                doc = CType(obj, IWebBrowser2).Document
                Dim parser As New HTMLParser(CType(doc, HTMLDocumentClass))
                parser.parseDocument()

                If parser.dsPage.Tables.IndexOf(formName) >= 0 Then
                    oDoc = doc
                End If
            Catch ex As Exception
            End Try
        Next

        frmEl = Nothing

        ' When no page contains the form, the fill goes to the last page read, with flag arguments
        ' 1, 1.
        If Information.IsNothing(oDoc) Then
            Dim autofiller As New AutoFiller(Me.macrofilename, CType(doc, HTMLDocumentClass))
            autofiller.FillFormSelected(formDescr, nomeform, frmEl, 1, 1)
            autofiller = Nothing
        Else
            Dim autofiller As New AutoFiller(Me.macrofilename, CType(oDoc, HTMLDocumentClass))

            ' Tries 0, 1 first; on failure it retries with 1, 0 unless the AutoFiller reports it
            ' already filled. On success frmEl goes to DoSubmit and the toolbar hides.
            If Not autofiller.FillFormSelected(formDescr, nomeform, frmEl, 0, 1) Then
                If Not autofiller.Autofilled Then
                    autofiller.FillFormSelected(formDescr, nomeform, frmEl, 1, 0)
                End If
            Else
                Dim TBU As New TBUtility
                TBU.DoSubmit(frmEl)

                Me.Hide()
            End If

            autofiller = Nothing
        End If


    End Sub

    ''' <summary>
    ''' For each browser page with a form in submission, a copy of that form's table and the page
    ''' URL go to a ThreadSaveForm. The menu is then rebuilt from the updated macro.
    ''' </summary>
    Sub SaveForm(ByVal sender As Object, ByVal e As EventArgs)

        Dim sBackup As String = ""
        Dim formInSubmitFound As Boolean = False
        For i As Integer = 0 To Me.MappaPtr.Count - 1
            Try
                Dim obj
                ' Used as it is: the round trip through IDispatch overflows the stack under Mono.
                obj = Me.MappaPtr(i)
                Dim doc As HTMLDocument
                doc = CType(obj, IWebBrowser2).Document

                Dim parser As New HTMLParser(CType(doc, HTMLDocumentClass))
                parser.parseDocument()

                ' sBackup holds the last form saved, so the same form found again on the next page
                ' is not saved twice in a row.
                If parser.FormInSubmit <> "" And parser.FormInSubmit <> sBackup Then
                    formInSubmitFound = True
                    Dim t As New ThreadSaveForm
                    t.dataToSave = parser.dsPage.Tables.Item(parser.FormInSubmit).Copy()

                    Dim sProtocol As String
                    Dim iPositionQ As Short


                    ' A URL without "://" makes Substring throw, and the Catch below skips that
                    ' browser.
                    sProtocol = doc.url.Substring(0, doc.url.IndexOf("://"))

                    iPositionQ = doc.url.IndexOf("?")

                    If iPositionQ >= 0 Then
                        t.url = doc.url.Substring(0, iPositionQ)
                    Else
                        t.url = doc.url
                    End If

                    t.filename = Me.macrofilename


                    Me.Hide()


                    ' Join blocks the UI thread until the save finishes, so the macro reload below
                    ' sees the new data.
                    Dim saveThread As New Thread(AddressOf t.Launch)
                    saveThread.Name = "tbSaveForm"
                    saveThread.Start()
                    saveThread.Join()
                    Dim xdoc As New XmlDocument
                    Dim macroFile As New TBMacroFile(Me.macrofilename, "", "", "", 0)
                    xdoc = macroFile.Load
                    If Not IsNothing(xdoc) Then
                        FillToolbar(xdoc)
                    End If

                    sBackup = parser.FormInSubmit
                End If
            Catch ex As Exception
            End Try
        Next
        If Not formInSubmitFound Then
            MessageBox.Show(main.str_NoPassInsert, main.str_EmptyPassTitle)
        End If
    End Sub

    ''' <summary>
    ''' The position is saved before Close, because Close raises frmController_Closing, which may
    ''' only hide the window.
    ''' </summary>
    Sub CloseForm(ByVal sender As Object, ByVal e As EventArgs)
        main.configMnk.Xpos = Me.Location.X
        main.configMnk.Ypos = Me.Location.Y
        Me.Close()

    End Sub

    ''' <summary>
    ''' Outside a session end the close is always cancelled, so the form object survives. It hides
    ''' only when the macro holds exactly one form with at most one version and the dialog returns
    ''' OK.
    ''' </summary>
    Private Sub frmController_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


        If TBUtility.WinIsShuttingDown Then

        Else
            e.Cancel = True
            Dim tbm As New TBMacroFile(macrofilename, "", "", "", 0)
            tbm.Load()
            If tbm.Forms.Length = 1 Then
                If tbm.Forms(0).VersionCount <= 1 Then
                    ' The macro path minus macroFilePath and its last 9 characters gives the URL:
                    ' a 20-character remainder keeps its first 11. A remainder shorter than 9
                    ' characters makes Substring throw.
                    Dim url As String = macrofilename
                    url = url.Replace(main.macroFilePath, "")
                    url = url.Substring(0, url.Length - 9)
                    If LaunchFormClosing(url) = System.Windows.Forms.DialogResult.OK Then

                        Me.Hide()

                        MappaPtr.Clear()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The controller runs on a worker thread while this loop pumps messages every 100 ms, so the
    ''' window keeps repainting. The result is read only after the thread has ended.
    ''' </summary>
    Private Function LaunchFormClosing(ByVal url As String) As System.Windows.Forms.DialogResult
        Dim threadIE As New ThreadCloseIEController
        threadIE.url = url

        Dim d As New Thread(AddressOf threadIE.Launch)
        d.Name = "ThreadCloseIEController"
        d.Start()

        While d.IsAlive
            Application.DoEvents()
            Thread.Sleep(100)
        End While
        Return threadIE.result
    End Function

    Private Sub frmController_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        toolbarHasMoved = True
    End Sub

    Private Sub frmController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If Not isMoving Then
            ' Opens the menu at the bitmap's right edge, level with the window top, in client
            ' coordinates.
            Me.ContextMenu1.Show(Me, New System.Drawing.Point(_bmpBackground.Width, 0))
        End If
    End Sub

    ''' <summary>
    ''' Same wait pattern as LaunchFormClosing: a worker thread, with the UI pumped until it ends.
    ''' </summary>
    Private Sub LoginAlice(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim threadALICE As New ThreadAlice
        threadALICE.macropath = main.macroFilePath

        Dim d As New Thread(AddressOf threadALICE.Launch)
        d.Name = "ThreadAlice"
        d.Start()

        While d.IsAlive
            Application.DoEvents()
            Thread.Sleep(100)
        End While
    End Sub

#Region "Gestione Bitmap"
    ''' <summary>
    ''' The window takes the bitmap's size and is clipped to its non-transparent pixels; the copied
    ''' bitmap is also kept for the menu position in Click.
    ''' </summary>
    Public Sub SetBackgroundBitmap(ByVal image As Image, ByVal transparencyColor As Color)
        _bmpBackground = New Bitmap(image)
        Me.Width = _bmpBackground.Width
        Me.Height = _bmpBackground.Height
        Me.Region = BitmapToRegion(_bmpBackground, transparencyColor)

        Me.BackgroundImage = _bmpBackground
    End Sub

    ''' <summary>
    ''' Each row is scanned and every run of consecutive opaque pixels becomes a 1-pixel-high
    ''' rectangle. A row W O O W O, where W is the transparency colour, gives rectangles at x=1
    ''' width 2 and x=4 width 1. The inner While leaves x on a transparent pixel or the row end, so
    ''' the For's increment skips nothing opaque.
    ''' </summary>
    Protected Function BitmapToRegion(ByVal bitmap As Bitmap, ByVal transparencyColor As Color) As Region
        If bitmap Is Nothing Then
            Throw New ArgumentNullException("Bitmap", "Bitmap cannot be Nothing!")
        End If

        Dim bmpHeight As Integer = bitmap.Height
        Dim bmpWidth As Integer = bitmap.Width

        Dim grPath As GraphicsPath = New GraphicsPath()

        For y As Integer = 0 To bmpHeight - 1
            For x As Integer = 0 To bmpWidth - 1
                If Not bitmap.GetPixel(x, y).Equals(transparencyColor) Then
                    Dim x0 As Integer = x
                    While x < bmpWidth AndAlso Not bitmap.GetPixel(x, y).Equals(transparencyColor)
                        x += 1
                    End While

                    grPath.AddRectangle(New Rectangle(x0, y, x - x0, 1))
                End If
            Next
        Next

        Dim rgn As Region = New Region(grPath)
        grPath.Dispose()
        Return rgn
    End Function
#End Region


    Private Sub frmCircForm_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim Button As Short
        Dim shift As Short
        Try
            ' Irrilevante, ma giusto cosi...
            If isMoving = True Then
                isMoving = False
            End If

            ' MouseButtons.Left is &H100000, so integer division gives 1 for Left, 2 for Right and
            ' 4 for Middle.
            Button = eventArgs.Button \ &H100000
            shift = System.Windows.Forms.Control.ModifierKeys \ &H10000

            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                bCaptured = True
                GetCursorPos(ptStartCursor)
                Call GetWindowRect(Handle.ToInt32(), rcStartPos)
                ' Capturing the mouse keeps MouseMove and MouseUp arriving even when the cursor
                ' leaves the shaped window.
                Call SetCapture(Handle.ToInt32())
            End If
        Catch ex As Exception
            log.Error("#frmCircForm_MouseDown#: " + ex.Message)
        End Try

    End Sub

    Private settingPosition As Boolean
    Private Sub frmCircForm_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim Button As Short
        Dim shift As Short
        Dim ptCursor As POINTAPI
        Try
            Button = eventArgs.Button \ &H100000
            shift = System.Windows.Forms.Control.ModifierKeys \ &H10000
            ' settingPosition is True only while SetWindowPos runs, so a MouseMove raised during the move does
            ' not start a nested move.
            If bCaptured And Button = System.Windows.Forms.MouseButtons.Left \ &H100000 And Not settingPosition Then
                settingPosition = True
                isMoving = True
                GetCursorPos(ptCursor)
                ' New position is the start bounds plus the cursor's travel: start Left 500 with
                ' the cursor going from 520 to 560 moves the window to 540.
                Call SetWindowPos(Handle.ToInt32(), 0, rcStartPos.Left + ptCursor.x - ptStartCursor.x, rcStartPos.Top + ptCursor.y - ptStartCursor.y, 0, 0, SWP_NOZORDER Or SWP_NOSIZE)
                settingPosition = False
            End If
        Catch ex As Exception
            log.Error("#frmCircForm_MouseMove#: " + ex.Message)
        End Try

    End Sub
    Private Sub frmCircForm_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        Dim Button As Short
        Dim shift As Short
        Try
            Button = eventArgs.Button \ &H100000
            shift = System.Windows.Forms.Control.ModifierKeys \ &H10000
            ' Releases capture and saves the dropped position to the configuration, as CloseForm
            ' does.
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 And bCaptured Then
                bCaptured = False
                Call ReleaseCapture()
                main.configMnk.Xpos = Me.Location.X
                main.configMnk.Ypos = Me.Location.Y
            End If
        Catch ex As Exception
            log.Error("#frmCircForm_MouseUp#: " + ex.Message)
        End Try

    End Sub

End Class


''' <summary>
''' Both session events set the shared flag that makes frmController_Closing stop cancelling, so
''' logoff or shutdown is not blocked.
''' </summary>
Public Class Shutdown

    Shared Sub OnShuttingdown(ByVal sender As Object, ByVal e As SessionEndingEventArgs)
        TBUtility.WinIsShuttingDown = True
    End Sub
    Shared Sub OnShutdown(ByVal sender As Object, ByVal e As SessionEndedEventArgs)
        TBUtility.WinIsShuttingDown = True
    End Sub
End Class
