''' <summary>
''' Lists Efass_ExchangeRates, which the program reads but no other window shows.
''' </summary>
Public Class frmExchangeRates

    Private Sub frmExchangeRates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DataGrid1.DataSource = filldataset(global_cnn_str, "SELECT CurrencyCode, Rate FROM Efass_ExchangeRates", "Efass_ExchangeRates").Tables(0)
    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub
End Class
