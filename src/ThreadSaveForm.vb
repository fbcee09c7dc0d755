''' <summary>
''' Saves a posted or current form of a page: runs on its own thread (BrowserListener on submit,
''' frmController's Save item) and shows frm_SalvaUrl, which writes the site's .xml.mmnk and adds
''' the login to main.macros.
''' </summary>
Public Class ThreadSaveForm

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>True while frm_SalvaUrl is open and has not saved yet.</summary>
    Public Shared askFocus As Boolean
    ''' <summary>3 when the form cannot be submitted automatically, else 0.</summary>
    Public autofillValue As Integer
    ''' <summary>The form's table (HTMLParser), with the values to save.</summary>
    Public dataToSave As DataTable
    ''' <summary>Address of the page, without the query string.</summary>
    Public url As String
    ''' <summary>The site's .xml.mmnk.</summary>
    Public filename As String

    Public Sub Launch()
        Try
            Using frm As New frm_SalvaUrl
                frm.dataToSave = dataToSave
                frm.url = url
                frm.filename = filename
                frm.autofillValue = autofillValue
                ' A saved post is not offered again until the next page (NavigateComplete2)
                If frm.ShowDialog() = DialogResult.OK Then BrowserListener.justSaved = filename
            End Using
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        Finally
            ' frm_SalvaUrl stops the panel while it is open; closing it with the window's X
            ' would leave it stopped.
            TBUtility.ToolbarEnable = True
            askFocus = False
        End Try
    End Sub

End Class
