Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports SQL = MilaLia.Core.SQL

Namespace GLOBAL_
    Partial Public Class EscolaService

        ''' <summary>
        ''' The name of the cluster (D_Escola) with that school code, else of the school of a cluster (D_EscolasAgrupamento)
        ''' with it; "" when no school has it.
        ''' </summary>
        Public Shared Function GetNomeAgrupamentoOuEscola(codigoEscola As Integer) As String
            Dim codigo = codigoEscola.ToString()
            Using dt = SQL.Q(BdItem.Identificacao, "SELECT TOP 1 NomeEscola FROM D_Escola WHERE CodigoEscola = @codigo", SQL.Parameter("codigo", codigo))
                If dt.Rows.Count > 0 Then Return dt.Rows(0).Try("NomeEscola", "")
            End Using
            Using dt = SQL.Q(BdItem.Identificacao, "SELECT TOP 1 NomeEscola FROM D_EscolasAgrupamento WHERE CodigoEscola = @codigo", SQL.Parameter("codigo", codigo))
                If dt.Rows.Count > 0 Then Return dt.Rows(0).Try("NomeEscola", "")
            End Using
            Return ""
        End Function

        ''' <summary>
        ''' Every school of the cluster of school pkEscola, the inactive ones too.
        ''' </summary>
        Public Function DaListaEscolasAgrupamentoTodas(pkEscola As Integer) As List(Of InovarDal.DALIDENT.EscolasAgrupamento)
            Return DaListaEscolaAgrupamento(pkEscola, False)
        End Function

        ''' <summary>
        ''' The active schools of the cluster (D_EscolasAgrupamento; one with no Activa counts as active), by name,
        ''' as a school picker lists them.
        ''' </summary>
        Public Function DaEscolasAtivasAgrpCombo() As List(Of InovarDal.DALIDENT.EscolasAgrupamento)
            Dim lista = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema) _
                        .OrderAsc(InovarDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola) _
                        .ExecuteAsCollection(Of InovarDal.DALIDENT.EscolasAgrupamentoCollection)().ToList()
            Return lista.FindAll(Function(x) Not x.ActivaHasValue OrElse x.Activa)
        End Function

        ''' <summary>
        ''' The school's record (D_Escola) as Get_DadosEscola reads it, or an empty one when it cannot be read, for
        ''' callers that only show its name or check an optional field.
        ''' </summary>
        Public Function TryGetDadosEscola(pkEscola As Integer) As InovarDal.DALIDENT.Escola
            Try
                Return Get_DadosEscola(pkEscola)
            Catch ex As Exception
                Return New InovarDal.DALIDENT.Escola()
            End Try
        End Function

    End Class
End Namespace
