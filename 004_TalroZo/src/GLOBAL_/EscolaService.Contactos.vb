Imports MilaLia.Core.Shared

Namespace GLOBAL_
    Partial Public Class EscolaService

        ''' <summary>
        ''' The school's e-mail address. The professional application keeps its own copy of the
        ''' school.
        ''' </summary>
        Public Shared Function GetEmailEscola(pkEscola As Integer, app As AppItem) As String
            If app = AppItem.E_PROFISSIONAL OrElse app = AppItem.Profissional Then Return New BriteRix.DAL.Escola(pkEscola).Email
            Return New InovarDal.DALIDENT.Escola(pkEscola).Email
        End Function

        ''' <summary>
        ''' The key, name and abbreviation of the cluster's schools whose keys are given.
        ''' </summary>
        Public Shared Function GetNomeSiglaEscola(pksEscolaAgrupamento As List(Of Integer)) As DataTable
            Dim q = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento,
                                                  InovarDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola,
                                                  InovarDal.DALIDENT.EscolasAgrupamento.Columns.Sigla) _
                                          .From(InovarDal.DALIDENT.EscolasAgrupamento.Schema)
            If pksEscolaAgrupamento.Count = 0 Then Return q.Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).IsEqualTo(0).ExecuteDataSet().Tables(0)
            Return q.Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(pksEscolaAgrupamento).ExecuteDataSet().Tables(0)
        End Function

    End Class
End Namespace
