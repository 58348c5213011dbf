Imports BriteRix.DAL

''' <summary>
''' The in-memory Filter of a loaded collection: a condition is named by its database column, and a
''' row may hold NULL in that column.
''' </summary>
Public Class FiltrosTests

    Private Shared Function Registo(ip As String, tipo As String) As Log
        Return New Log With {.Ip = ip, .Tipo = tipo}
    End Function

    <Fact>
    Public Sub TheLogFilterKeepsTheRowsEqualToTheConditionWhateverTheCaseOfTheColumnOrANullValue()
        ' The column is "IP" and the property Ip; the second row has no address.
        Dim porIp As New LogCollection
        porIp.Add(Registo("10.0.0.1", "A"))
        porIp.Add(Registo(Nothing, "A"))
        porIp.Where(Log.Columns.Ip, "10.0.0.1").Filter()
        Assert.Equal({"10.0.0.1"}, porIp.Select(Function(l) l.Ip))

        ' Tipo is nullable: a row without one is removed, not a failure.
        Dim porTipo As New LogCollection
        porTipo.Add(Registo("10.0.0.2", Nothing))
        porTipo.Add(Registo("10.0.0.3", "B"))
        porTipo.Where(Log.Columns.Tipo, "B").Filter()
        Assert.Equal({"10.0.0.3"}, porTipo.Select(Function(l) l.Ip))
    End Sub

End Class
