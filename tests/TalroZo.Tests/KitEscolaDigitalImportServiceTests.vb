Imports System.Data
Imports ManageExcel
Imports TalroZo.EmprestimosRecursos

Public Class KitEscolaDigitalImportServiceTests

    <Fact>
    Public Sub AFileWhoseRowsAllFailSaysNothingWasImported()
        Dim dt As New DataTable
        For Each coluna In {"Processo", "NIF", "Estado", "Data receção", "Data devolução"}
            dt.Columns.Add(coluna)
        Next
        ' Neither row has a process number or a NIF, so both are rejected.
        dt.Rows.Add("", "", "N")
        dt.Rows.Add("", "", "S", "01-01-2021")

        Dim ficheiro As Byte()
        Using xlsx = New PretyXLS2007
            xlsx.AddShet(dt, 31, 9, "kit", False)
            ficheiro = xlsx.AsByteArray
        End Using

        Dim resultado = KitEscolaDigitalImportService.Import(New IO.MemoryStream(ficheiro), "ana", "127.0.0.1")

        Assert.False(resultado.IsValid)
        Assert.StartsWith("Nenhum registo foi importado: ", resultado.Message)
    End Sub

End Class
