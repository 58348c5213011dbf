Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports SQL = MilaLia.Core.SQL

Namespace GLOBAL_
    ''' <summary>
    ''' The school (D_Escola) and the schools of its cluster (D_EscolasAgrupamento).
    ''' </summary>
    Partial Public Class EscolaService

        ''' <summary>
        ''' The school's NIF. The professional application keeps its own copy of the school.
        ''' </summary>
        Public Shared Function GetNIFEscola(pkEscola As Integer, app As AppItem) As String
            If app = AppItem.E_PROFISSIONAL OrElse app = AppItem.Profissional Then Return New BriteRix.DAL.Escola(pkEscola).Nif
            Return New InovarDal.DALIDENT.Escola(pkEscola).Nif
        End Function

        Public Function Get_DadosEscola(pkEscola As Integer) As InovarDal.DALIDENT.Escola
            Return New InovarDal.DALIDENT.Escola(pkEscola)
        End Function

        ''' <summary>
        ''' A school of the Azores regional directorate (Fk_Dre 6).
        ''' </summary>
        Public Function VerificaEscolaAcores(pkEscola As Integer) As Boolean
            Return New InovarDal.DALIDENT.Escola(pkEscola).Fk_Dre = 6
        End Function

        ''' <summary>
        ''' A private school (special education); a school with that code and no value set is not private.
        ''' </summary>
        Public Function VerificaEscolaPrivada(codigoEscola As String) As Boolean
            Using dt = SQL.Q(BdItem.Identificacao, "SELECT TOP 1 EscolaPrivada FROM D_Escola WHERE CodigoEscola = @codigo", SQL.Parameter("codigo", If(codigoEscola, "")))
                If dt.Rows.Count = 0 Then Return False
                Return dt.Rows(0).Try("EscolaPrivada", False)
            End Using
        End Function

        ''' <summary>
        ''' The schools of the cluster of school pkEscola; soActivas leaves out those marked inactive.
        ''' </summary>
        Public Function DaListaEscolaAgrupamento(pkEscola As Integer, soActivas As Boolean) As List(Of InovarDal.DALIDENT.EscolasAgrupamento)
            Dim q = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema) _
                    .Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola)
            Dim lista = q.ExecuteAsCollection(Of InovarDal.DALIDENT.EscolasAgrupamentoCollection)().ToList()
            If soActivas Then lista = lista.FindAll(Function(x) Not x.ActivaHasValue OrElse x.Activa)
            Return lista
        End Function

        ''' <summary>
        ''' The schools of the cluster (ids of D_EscolasAgrupamento) that the teacher coordinates in the school year.
        ''' </summary>
        Public Function DaPKsEscolasAgrupamentosDoCoordenador(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)
            Using dt = SQL.Q(BdItem.Identificacao,
                             "SELECT DISTINCT c.FK_EscolaAgrupamento FROM D_CoordenadorEscolaAgrupamento c " &
                             "INNER JOIN D_AnoLectivo a ON a.PK_AnoLectivo = c.FK_AnoLectivo " &
                             "WHERE c.FK_Professor = @pkProfessor AND a.Ano = @anoLectivo",
                             SQL.Parameter(Of Integer)("pkProfessor", pkProfessor), SQL.Parameter(Of Integer)("anoLectivo", anoLectivo))
                Return dt.Distinct(Of Integer)("FK_EscolaAgrupamento").ToList()
            End Using
        End Function

        ''' <summary>
        ''' One DTOEscola for each of the given schools of the cluster (ids of D_EscolasAgrupamento) that exists.
        ''' </summary>
        Public Function GetListaDtoEscolas(idsEscolasAgrupamento As List(Of Integer)) As List(Of DALDTOs.DTOEscola)
            If idsEscolasAgrupamento Is Nothing OrElse idsEscolasAgrupamento.Count = 0 Then Return New List(Of DALDTOs.DTOEscola)
            Dim escolas = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamento.Schema) _
                          .Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(idsEscolasAgrupamento.Distinct().ToList()) _
                          .ExecuteAsCollection(Of InovarDal.DALIDENT.EscolasAgrupamentoCollection)()
            Return escolas.Select(Function(e) New DALDTOs.DTOEscola With {.Agrup_ID = e.Pk_EscolaAgrupamento, .Nome = e.NomeEscola}).ToList()
        End Function

        ''' <summary>
        ''' Whether the school restricts the summaries of its non-teaching duties (charges not tied to a class) to
        ''' the teacher's timetable, as a class does with ConfigTurmaSumario.SumarioNaoLectivoRestritoAoHorario.
        ''' </summary>
        Public Function GetIfEnchargesSummarysAreBlockedToSchedule(pkEscola As Integer) As Boolean
            Using dt = SQL.Q(BdItem.EnsinoBasico, "SELECT TOP 1 SumarioNaoLectivoRestritoAoHorario FROM " & InovarDal.DALENSINOBASICO.Configuracao.Schema.TableName &
                             " WHERE " & InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola & " = @pkEscola", SQL.Parameter(Of Integer)("pkEscola", pkEscola))
                If dt.Rows.Count = 0 Then Return False
                Return dt.Rows(0).Try("SumarioNaoLectivoRestritoAoHorario", False)
            End Using
        End Function

    End Class
End Namespace
