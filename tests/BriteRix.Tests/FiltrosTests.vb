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

    <Fact>
    Public Sub TheFiltersOfParentescoAndItsSiblingsKeepTheRowsOfAKeyColumnWhoseCaseDiffersFromItsProperty()
        ' The columns are "PK_ParentescoMISI" and "FK_AnoLectivo", the properties Pk_ and Fk_.
        Dim parentescos As New ParentescoMISICollection
        parentescos.Add(New ParentescoMISI With {.Pk_ParentescoMISI = 1, .Descricao = "Pai"})
        parentescos.Add(New ParentescoMISI With {.Pk_ParentescoMISI = 2, .Descricao = "Mae"})
        parentescos.Where(ParentescoMISI.Columns.Pk_ParentescoMISI, 2).Filter()
        Assert.Equal({"Mae"}, parentescos.Select(Function(p) p.Descricao))

        Dim tempos As New AnoLectivoTempoLectivoCollection
        tempos.Add(New AnoLectivoTempoLectivo With {.Fk_AnoLectivo = 7, .Tempo = 1})
        tempos.Add(New AnoLectivoTempoLectivo With {.Fk_AnoLectivo = 8, .Tempo = 2})
        tempos.Where(AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo, 8).Filter()
        Assert.Equal({2}, tempos.Select(Function(t) t.Tempo))
    End Sub

End Class
