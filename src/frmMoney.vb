''' <summary>
''' Dialog that asks for an amount: the key filter lets through only digits, dot, comma and control
''' keys, the OK handler parses the text and closes with DialogResult OK, and the caller then reads
''' the parsed value through Money.
''' </summary>
Public Class frmMoney

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    private m_money as double = 0.0
    Public ReadOnly Property Money() AS double
        Get
            return m_money
        End Get
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Text such as empty or "1.2.3" keeps the dialog open and leaves Money unchanged.
        If Not IsNumeric(txtMoney.Text) Then
            Exit Sub
        End If
        ' CDbl follows the current culture, so "1,5" becomes 1.5 where comma is the decimal
        ' separator.
        m_Money = CDbl(txtMoney.Text)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtMoney_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMoney.KeyPress
        ' Control characters pass so Backspace and clipboard keys still work.
        If (e.KeyChar > "9"c OrElse e.KeyChar < "0"c) AndAlso e.KeyChar <> "."c AndAlso e.KeyChar <> ","c AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub frmMoney_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = strProductName
        lblCurrency.Text = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
        lblDescription.Text = frm_Money_description
        btnOk.Text = "OK"
    End Sub
End Class
