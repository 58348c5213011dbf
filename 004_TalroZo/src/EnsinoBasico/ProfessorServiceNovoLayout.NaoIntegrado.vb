Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' The non-integrated counterpart of GravaSumarioProfessorAulasConjuntas: the joint summary
        ''' is saved once per class and shift pair, and the classes that already share the joint code
        ''' are saved again with it. Pairs with no shift are skipped. Returns the keys saved, in order.
        ''' </summary>
        Public Function GravaSumarioProfessorAulasConjuntasNaoIntegrado(sum As DALDTOs.DTOSumarios, IdsTurmasEOfertasTurno As List(Of Tuple(Of Integer, Integer)), utilizador As String, ip As String) As List(Of Integer)
            Dim pks = New List(Of Integer)
            If Not sum.AulaConjunta Then Return pks
            Dim added = IdsTurmasEOfertasTurno.Select(Function(ids) New With {.idTurma = ids.Item1, .idOfertaTurno = ids.Item2, .idSumario = 0}).ToList()
            Dim dt = DB.Select($"{SumariosNaoIntegrado.Columns.Pk_SumarioNaoIntegrado} PK", $"{SumariosNaoIntegrado.Columns.Fk_Turma} Fk_Turma", $"{SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario} Fk_OfertaTurno").From(SumariosNaoIntegrado.Schema) _
                .Where(SumariosNaoIntegrado.Columns.SumarioAulasConjuntas).IsEqualTo(sum.SumarioAulasConjuntas).
                ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                Dim fkTurma = r.Try("Fk_Turma", 0)
                Dim fkOfertaTurno = r.Try("Fk_OfertaTurno", 0)
                Dim pkSumario = r.Try("PK", 0)
                Dim sa = added.Find(Function(x) x.idTurma = fkTurma AndAlso x.idOfertaTurno = fkOfertaTurno)
                If sa Is Nothing Then
                    added.Add(New With {.idTurma = fkTurma, .idOfertaTurno = fkOfertaTurno, .idSumario = pkSumario})
                Else
                    sa.idSumario = pkSumario
                End If
            Next
            For Each ot In added
                If ot.idOfertaTurno = 0 Then Continue For
                sum.FK_Turma = ot.idTurma
                sum.FK_OfertaTurno = ot.idOfertaTurno
                sum.PK_ProfessorSumario = ot.idSumario
                pks.Add(GravaSumarioProfessorNaoIntegrado(sum, utilizador, ip))
            Next
            Return pks
        End Function

    End Class
End Namespace
