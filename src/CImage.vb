Imports System.Globalization
Imports System.IO
Imports log4net

Public Class CImage

    ''' <summary>
    ''' The culture is fixed to Italian, and its name is part of the base name, giving
    ''' LayoutBelleno.it in the startup folder.
    ''' </summary>
    Private Shared ci As CultureInfo = New CultureInfo("it")
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The "default" image is used only when the lookup throws. A name missing from the file
    ''' returns Nothing. If the fallback throws too, the exception reaches the caller.
    ''' </summary>
    Public Shared Function GetResource(ByVal ResName As String) As Object
        Dim rm As System.Resources.ResourceManager
        Dim imgRes As Image

        rm = System.Resources.ResourceManager.CreateFileBasedResourceManager(Application.StartupPath & "\LayoutBelleno." & ci.Name, ".", Nothing)
        Try
            imgRes = CType(rm.GetObject(ResName, ci), Image)

            Return imgRes
        Catch excp As Exception
            imgRes = CType(rm.GetObject("default", ci), Image)
            Return imgRes
        Finally
            rm.ReleaseAllResources()
        End Try
    End Function

    '' *********************************************************************
    '' *** Ritorna l'immagine dal file Culture in formato StretchImage
    '' ***      resName = Default | Small | Very_Small | Normal | Large
    '' ***      pxNumber = 16 | 24 | 32
    '' ***      theme = Standard | XRed | XGreen | LuneBlue
    '' *********************************************************************
    Public Shared Function GetResourceImageFromLayout(ByVal resName As String, ByVal pxNumber As Integer, ByVal theme As String) As Image
        Dim rm As System.Resources.ResourceManager
        Dim imgRes As Image

        rm = System.Resources.ResourceManager.CreateFileBasedResourceManager(Application.StartupPath & "\LayoutBelleno." & ci.Name, ".", Nothing)
        Try
            ' The key joins the three parts: "Small", 16 and "XRed" give "Small_16_XRed".
            imgRes = CType(rm.GetObject(resName & "_" & pxNumber & "_" & theme, ci), Image)
            Return imgRes
        Catch excp As Exception
            imgRes = CType(rm.GetObject("default", ci), Image)
            Return imgRes
        Finally
            rm.ReleaseAllResources()
        End Try
    End Function

    '' *********************************************************************
    '' *** Ritorna l'immagine dalla directory Customize in formato StretchImage
    '' ***      resName = Questi nomi vanno attaccati alla voce di menu corrispondente
    '' ***                preceduti dalla stringa 'menu_' e seguiti da '_pxNumber':
    '' ***                Apri | Ricerca | Pathmaker | Compila | Macro | LogOff | 
    '' ***                Front | Back | Home | Reload | Info | FirmaMacro | 
    '' ***                Preferenze | PdfConverter | HCP | Rep | NotePad | ModifyPin |
    '' ***                CalendarTool | Extra1-3 | DeskCalendar | DMS
    '' ***      pxNumber = 16 | 24 | 32
    '' *********************************************************************
    Public Shared Function GetResourceImageFromCustomize(ByVal resName As String, ByVal pxNumber As Integer) As Image
        Dim rm As System.Resources.ResourceManager
        Dim imgRes As Image = Nothing

        Try
            rm = System.Resources.ResourceManager.CreateFileBasedResourceManager(Application.StartupPath & "\Belleno.Customize", Application.StartupPath, Nothing)
            ' The key is resName, "_" and pxNumber, so "menu_Apri" and 24 give "menu_Apri_24".
            ' With no culture argument, the current UI culture picks the resource set.
            imgRes = CType(rm.GetObject(resName & "_" & pxNumber), Image)
        Catch excp As Exception
            log.Error("#1# Catturata Eccezione: " & excp.Message & vbCrLf & "Sorgente eccezione: " & excp.StackTrace)
        Finally
            If Not rm Is Nothing Then rm.ReleaseAllResources()
        End Try

        Return imgRes
    End Function

End Class
