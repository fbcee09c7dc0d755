Imports System.Threading
Imports System.Windows.Forms

' Tests share the program's module state, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's modal dialogs from a background thread while a test runs: types Pin into
''' frmPin, OldPin/NewPin into frmChangePin, Licence/Email into frmAttivazioneNew, records and
''' closes frmPINErrato, and answers message boxes with the next of Buttons (else the first
''' button). Custom handles forms of the type CustomFor. What it saw is in Seen.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public Pin As String = ""
    Public OldPin As String = ""
    Public NewPin As String = ""
    Public Licence As String = ""
    Public Email As String = ""
    Public ReadOnly Buttons As New Queue(Of String)
    Public Custom As Func(Of Form, Boolean) = Function(f) False
    Public CustomFor As Type
    Public ReadOnly Seen As New List(Of String)
    Private m_stop As Boolean
    Private ReadOnly m_thread As Thread

    Public Sub New()
        m_thread = New Thread(AddressOf Answer)
        m_thread.IsBackground = True
        m_thread.Start()
    End Sub

    Private Sub Answer()
        While Not m_stop
            Dim forms As New List(Of Form)
            Try
                For Each f As Form In Application.OpenForms
                    forms.Add(f)
                Next
            Catch ex As InvalidOperationException
            End Try
            For Each f As Form In forms
                If f.Visible AndAlso Not f.IsDisposed AndAlso Answers(f) Then
                    Try
                        f.Invoke(New Action(Sub() Handle(f)))
                    Catch ex As Exception
                    End Try
                End If
            Next
            Thread.Sleep(100)
        End While
    End Sub

    ' Only the dialogs answered here are touched (a form whose thread has ended would block Invoke).
    Private Function Answers(ByVal f As Form) As Boolean
        Return TypeOf f Is frmPin OrElse TypeOf f Is frmChangePin OrElse TypeOf f Is frmAttivazioneNew OrElse _
            TypeOf f Is frmPINErrato OrElse f.GetType().Name = "MessageBoxForm" OrElse f.GetType() Is CustomFor
    End Function

    Private Sub Handle(ByVal f As Form)
        If Not f.Visible OrElse Custom(f) Then Return
        If TypeOf f Is frmPin Then
            Dim frm As frmPin = CType(f, frmPin)
            Seen.Add("pin")
            frm.txtPin.Text = Pin
            frm.btnOk.PerformClick()
        ElseIf TypeOf f Is frmChangePin Then
            Dim frm As frmChangePin = CType(f, frmChangePin)
            Seen.Add("change")
            If frm.txtOldPin.Enabled Then frm.txtOldPin.Text = OldPin
            frm.txtNewPin.Text = NewPin
            frm.txtConfirm.Text = NewPin
            frm.btnOk.PerformClick()
        ElseIf TypeOf f Is frmAttivazioneNew Then
            Dim frm As frmAttivazioneNew = CType(f, frmAttivazioneNew)
            Seen.Add("attivazione")
            frm.txtCodiceLicenza.Text = Licence
            frm.txtEmailRif.Text = Email
            frm.btnAttiva.PerformClick()
        ElseIf TypeOf f Is frmPINErrato Then
            Dim frm As frmPINErrato = CType(f, frmPINErrato)
            Seen.Add("errato " & frm.Tentativi_Parziali & "/" & frm.Tentativi_Totali)
            frm.Close()
        ElseIf f.GetType().Name = "MessageBoxForm" Then
            Dim shown As List(Of Button) = (From c As Control In f.Controls Where TypeOf c Is Button Select CType(c, Button)).ToList()
            Seen.Add(f.Text & ": " & String.Join(" ", (From b In shown Select b.Text)))
            Dim wanted As String = If(Buttons.Count > 0, Buttons.Dequeue(), shown(0).Text)
            shown.Find(Function(b) b.Text = wanted).PerformClick()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_stop = True
        m_thread.Join()
    End Sub
End Class
