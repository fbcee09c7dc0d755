' Scaffolding only: declares what is not written yet, so that the tree builds. Nothing here
' counts as done; each stage deletes the part it writes for real, and the last deletes the file.
Imports System.Runtime.InteropServices

#Region "Stage 11: Internet Explorer toolbar and Smart Panel"

Public Class TBUtility
    Public Shared ToolbarEnable As Boolean
    Public Shared WinIsShuttingDown As Boolean
    Public Shared Function FileNametoURL(ByVal fileName As String) As String
        Throw New NotImplementedException()
    End Function
    Public Shared Function saveonsbumbitEnable(ByVal fileName As String) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Function GenerateFormName(ByVal form As mshtml.IHTMLElement, ByVal formCounter As Integer, ByVal doc As mshtml.HTMLDocumentClass, ByVal nameSuffix As String) As String
        Throw New NotImplementedException()
    End Function
    Public Sub DoSubmit(ByVal form As Object)
        Throw New NotImplementedException()
    End Sub
    Public Function AutoSubmitEnable(ByVal form As DataTable) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Function setCurrentWindow() As IntPtr
        Throw New NotImplementedException()
    End Function
    Public Function calculateIEToolbarSize(ByVal hWnd As IntPtr) As Integer
        Throw New NotImplementedException()
    End Function
End Class

Public Class HTMLParser
    Public dsPage As DataSet
    Public FormInSubmit As Integer
    Public Sub New(ByVal doc As mshtml.HTMLDocumentClass)
    End Sub
    Public Sub parseDocument()
        Throw New NotImplementedException()
    End Sub
End Class

Public Class ThreadSaveForm
    Public Shared askFocus As Boolean
    Public autofillValue As Integer
    Public dataToSave As DataTable
    Public url As String
    Public filename As String
    Public Sub Launch()
        Throw New NotImplementedException()
    End Sub
End Class

Public Class ThreadCloseIEController
    Public url As String
    Public result As Boolean
    Public Sub Launch()
        Throw New NotImplementedException()
    End Sub
End Class

Public Class ThreadAlice
    Public macropath As String
    Public Sub Launch()
        Throw New NotImplementedException()
    End Sub
End Class

Public Class IEHTMLDocumentEvents
    Public Sub New(ByVal doc As Object, ByVal macroFile As String, ByVal hwnd As IntPtr, ByVal tabHandle As IntPtr)
    End Sub
End Class

Public Class frmAlertAutoFill
    Inherits System.Windows.Forms.Form
    Public strUrl As String
End Class

Public Class frmInfoOldMacro
    Inherits System.Windows.Forms.Form
    Public NoViewForm As Boolean
End Class

Namespace MenuExtender
    Public Class MenuExtender
        Inherits System.ComponentModel.Component
        Public Font As Font
        Public pImageList As ImageList
        Public SystemFont As Boolean
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
        End Sub
        Public Sub SetExtEnable(ByVal item As Object, ByVal enable As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetImageIndex(ByVal item As Object, ByVal index As Integer)
            Throw New NotImplementedException()
        End Sub
    End Class
End Namespace

Partial Public Class ButtonExtender
    Private Sub btnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Throw New NotImplementedException()
    End Sub
End Class
#End Region

#Region "Stage 12: Windows logon"
Public Class CGina
    Public Shared Function GinaInstall(ByRef code As Integer) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Shared Function SomeUsers() As Boolean
        Throw New NotImplementedException()
    End Function
    Public Shared Function GinaUnistall() As Boolean
        Throw New NotImplementedException()
    End Function
End Class

Public Class frmGinaManager
    Inherits System.Windows.Forms.Form
End Class

Public Class frmChangeUser
    Inherits System.Windows.Forms.Form
End Class

Public Class AliasAccount
    Public Sub New(ByVal user As String, ByVal password As String)
    End Sub
    Public Sub BeginImpersonation()
        Throw New NotImplementedException()
    End Sub
    Public Sub EndImpersonation()
        Throw New NotImplementedException()
    End Sub
End Class
#End Region
