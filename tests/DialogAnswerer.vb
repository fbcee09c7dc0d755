Imports System.Threading
Imports System.Windows.Forms

' Tests share the program's module state, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's modal dialogs from a background thread while a test runs: types Pin into
''' frmPin and OldPin/NewPin into frmChangePin, records and closes frmPINErrato and message boxes
''' (their titles and buttons are recorded).
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public Pin As String = ""
    Public OldPin As String = ""
    Public NewPin As String = ""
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
                If f.Visible AndAlso Not f.IsDisposed AndAlso (TypeOf f Is frmPin OrElse TypeOf f Is frmChangePin OrElse TypeOf f Is frmPINErrato OrElse f.GetType().Name = "MessageBoxForm") Then
                    Try
                        f.Invoke(New Action(Sub() Handle(f)))
                    Catch ex As Exception
                    End Try
                End If
            Next
            Thread.Sleep(100)
        End While
    End Sub

    Private Sub Handle(ByVal f As Form)
        If Not f.Visible Then Return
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
        ElseIf TypeOf f Is frmPINErrato Then
            Dim frm As frmPINErrato = CType(f, frmPINErrato)
            Seen.Add("errato " & frm.Tentativi_Parziali & "/" & frm.Tentativi_Totali)
            frm.Close()
        Else
            Seen.Add(f.Text & ": " & String.Join(" ", (From c As Control In f.Controls Select c.Text)))
            f.Close()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_stop = True
        m_thread.Join()
    End Sub
End Class
