Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE

    Partial Public Class TransportesService

        ''' <summary>
        ''' The student's transport record (S_FichaTransporte) of the school year at the school given or one of its
        ''' group's schools (EscolasAgrupamento, as AlunoService.DaListaAlunosInovarEFA reads them), with its class and
        ''' year; it names no enrolment (FK_Matricula 0). Nothing when there is none.
        ''' </summary>
        Public Function GetFichaTransporte(idEscola As Integer, anoLectivo As Integer, idAluno As Integer) As DTOFichaTransporteAlunoSimplificado
            Dim escolas As New List(Of Integer) From {idEscola}
            escolas.AddRange((New DALIDENT.EscolasAgrupamentoCollection).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola, idEscola).Load().Select(Function(x) x.Pk_EscolaAgrupamento))
            Dim dt As DataTable = DALSASE.DB.Select(DALSASE.FichaTransporte.Columns.Fk_Turma, DALSASE.FichaTransporte.Columns.NomeTurma,
                                                    DALSASE.FichaTransporte.Columns.Fk_AnoEscolar) _
                .From(DALSASE.FichaTransporte.Schema) _
                .Where(DALSASE.FichaTransporte.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                .And(DALSASE.FichaTransporte.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(DALSASE.FichaTransporte.Columns.Fk_Escola).In(escolas.Distinct().ToList()) _
                .OrderDesc(DALSASE.FichaTransporte.Columns.Pk_FichaTransporte) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New DTOFichaTransporteAlunoSimplificado With {
                .FK_Matricula = 0,
                .FK_Turma = r.Try(DALSASE.FichaTransporte.Columns.Fk_Turma, 0),
                .Nome_Turma = r.Try(DALSASE.FichaTransporte.Columns.NomeTurma, ""),
                .FK_Ano = r.Try(DALSASE.FichaTransporte.Columns.Fk_AnoEscolar, 0),
                .Nome_Aluno = New DALIDENT.IdentAluno(idAluno).Nome}
        End Function

    End Class

End Namespace
