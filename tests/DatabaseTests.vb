''' <summary>
''' Exercises the module's database helpers on the fresh database copy TestData makes for each test:
''' execute_noaffected returns the number of affected rows, filldataset returns a named table, and
''' getSignedValue signs an amount from its EFASS_ROWMAJOR row's DEFSIGN.
''' </summary>
Public Class DatabaseTests
    Inherits TestData

    <Fact>
    Public Sub ModuleFunctionsWriteAndReadTheProgramDatabase()
        Assert.Equal(1L, execute_noaffected("", "insert into [Efass_ExchangeRates] values ('EUR', 1.25)"))
        ' The delete names lowercase 'eur' yet still removes the uppercase row, and the count
        ' further down finds none left.
        Assert.Equal(1L, execute_noaffected("", "DELETE * FROM Efass_ExchangeRates WHERE CurrencyCode = 'eur'"))
        Dim rptset As DataTable = filldataset(global_cnn_str, "select RPTCODE, NOOFDETAILS from efass_rptset where rptcode = 'mbr100'", "rptset").Tables("rptset")
        Assert.Equal("MBR100", rptset.Rows(0)("rptcode"))
        Assert.Equal(3, CInt(rptset.Rows(0).Item(1)))
        Assert.Equal(0, filldataset(global_cnn_str, "select * from Efass_ExchangeRates where CurrencyCode = 'EUR'", "rates").Tables("rates").Rows.Count)
    End Sub

    <Fact>
    Public Sub ParametersAreBoundInOrder()
        ' getSignedValue binds the return code, then the row id.
        execute_noaffected("", "update EFASS_ROWMAJOR set DEFSIGN = '-' where RPTCODE = 'MBR410' and ROWID = '20'")
        ' Once row 20's DEFSIGN is '-', an amount of 5 comes back as -5, and row 10 leaves -5
        ' negative.
        Assert.Equal(-5.0, getSignedValue("MBR410", "20", 5))
        Assert.Equal(-5.0, getSignedValue("MBR410", "10", -5))
        ' A row whose sign is null makes the amount positive.
        execute_noaffected("", "update EFASS_ROWMAJOR set DEFSIGN = NULL where RPTCODE = 'MBR410' and ROWID = '30'")
        Assert.Equal(5.0, getSignedValue("MBR410", "30", -5))
    End Sub
End Class
