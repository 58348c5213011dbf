' Reads two kinds of disciplinary-statute records for a student in one subject: corrective
' measures and recovery tests. Both methods first ask MatriculasService to turn the enrolment and
' subject into a modular curriculum id. They then filter the module-level records by that id and
' the enrolment, oldest date first. Corrective measures are returned as they are stored. Each
' recovery-test module record is rebuilt through a DTO into the EstatutoAlunoProvasRecuperacao
' type, so that method returns a different entity type from the one it queries.
Imports InovarDal

Namespace InovarProfij
    Public Class EstatutoAlunoService
        Public Function DaListaMedidasCorrectivasAlunoModulo(pkMatricula As Integer, pkDisciplina As Integer) As List(Of InovarDal.DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModulo)
            ' The records are keyed by curriculum matrix, not by subject, so pkDisciplina is used
            ' only to find the matrix.
            Dim matrizModular As Integer = (New MatriculasService).DaIDMatrizCurricularPelaMatricula(pkMatricula, pkDisciplina)
            ' Both the matrix and the enrolment must match, and the result is sorted by Data
            ' ascending. An empty list comes back when nothing matches.
            Return DALENSINOBASICO.DB.Select() _
                        .From(DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModulo.Schema) _
                        .Where(DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_MatrizModular).IsEqualTo(matrizModular) _
                        .And(DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                        .OrderAsc(DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModulo.Columns.Data) _
                        .ExecuteAsCollection(Of DALENSINOBASICO.EstatutoAlunoMedidasCorrectivasModuloCollection) _
                        .ToList
        End Function


        Public Function DaListaProvasRecuperacaoAlunoDisciplina(pkMatricula As Integer, pkDisciplina As Integer) As List(Of InovarDal.DALENSINOBASICO.EstatutoAlunoProvasRecuperacao)
            Dim matrizModular As Integer = (New MatriculasService).DaIDMatrizCurricularPelaMatricula(pkMatricula, pkDisciplina)
            Dim listas As New List(Of InovarDal.DALENSINOBASICO.EstatutoAlunoProvasRecuperacao)

            ' Uses the same matrix and enrolment filter and date order as the corrective measures,
            ' but on the recovery-test module table.
            Dim lmodulos = DALENSINOBASICO.DB.Select() _
                                  .From(DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModulo.Schema) _
                                  .Where(DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_MatrizModular).IsEqualTo(matrizModular) _
                                  .And(DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                  .OrderAsc(DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModulo.Columns.Data) _
                                  .ExecuteAsCollection(Of DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModuloCollection)

            For Each recuperacao As InovarDal.DALENSINOBASICO.EstatutoAlunoProvasRecuperacaoModulo In lmodulos
                ' Each field is copied into the DTO, and ToDal converts it to the returned entity
                ' type, keeping the query's date order.
                listas.Add(New DALDTOs.DTOEstatutoAlunoProvaRecuperacao(
                           recuperacao.Pk_EstatutoAlunoProvasRecuperacaoModulo,
                           recuperacao.Fk_Matricula,
                           recuperacao.Fk_MatrizModular,
                           recuperacao.Data,
                           recuperacao.Modalidade,
                           recuperacao.Avaliacao,
                           recuperacao.FaltasJustificadasRecupera,
                           recuperacao.FaltasInJustificadasRecupera).ToDal)
            Next

            ' An empty list is returned when the student has no recovery test for this matrix.
            Return listas
        End Function

    End Class

End Namespace
