Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' The outcome of VerificaSeJaExisteNoHorario: IsValid when the class already has that lesson in that slot,
    ''' with the existing cell's key.
    ''' </summary>
    Public Class VerificacaoCelulaHorario
        Public Property IsValid As Boolean
        Public Property PK_HorarioDatas As Integer
    End Class

    ''' <summary>
    ''' Writes the teachers of each timetable cell given (cell key to its teachers) as H_HorarioProfessores rows,
    ''' one per teacher. With ApagaProfessoresAnteriores the cell's stored teachers are removed first; the copies
    ''' pass False, their cells being new.
    ''' </summary>
    Public Sub GravaActualizacoesHorarioProfessores(ByVal professoresPorCelula As Dictionary(Of Integer, List(Of Integer)), ByVal UtilizadorLOG As String, ByVal ApagaProfessoresAnteriores As Boolean)
        For Each kv In professoresPorCelula
            If kv.Key = 0 Then Continue For
            If ApagaProfessoresAnteriores Then
                DB.Delete().From(HorarioProfessore.Schema).Where(HorarioProfessore.Columns.Fk_HorarioDatas).IsEqualTo(kv.Key).Execute()
            End If
            If kv.Value Is Nothing Then Continue For
            For Each fkProfessor In kv.Value.Distinct()
                Dim hp As New HorarioProfessore()
                hp.Fk_HorarioDatas = kv.Key
                hp.Fk_Professor = fkProfessor
                hp.Save(UtilizadorLOG)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Deletes the timetable cells given (logged first, as ApagaDisciplinaSeNaoChecked does); with
    ''' ApagaProfessores their H_HorarioProfessores rows go too.
    ''' </summary>
    Public Sub ApagaDoHorario(ByVal pksHorarioDatas As List(Of Integer), ByVal Utilizador As String, ByVal ApagaProfessores As Boolean)
        If pksHorarioDatas Is Nothing OrElse pksHorarioDatas.Count = 0 Then Exit Sub
        Dim _LogService As New LogService
        _LogService.SaveLog("APAGOU HORÁRIO - Cópia de horário", "", "Células " & String.Join(",", pksHorarioDatas), "", Nothing, Utilizador)
        If ApagaProfessores Then
            DB.Delete().From(HorarioProfessore.Schema).Where(HorarioProfessore.Columns.Fk_HorarioDatas).In(pksHorarioDatas).Execute()
        End If
        DB.Delete().From(HorarioData.Schema).Where(HorarioData.Columns.Pk_HorarioDatas).In(pksHorarioDatas).Execute()
    End Sub

    ''' <summary>
    ''' Whether the class already has, on that date and in that slot (the lesson period, or the start and end
    ''' times where summaries go by start and end), a cell of the same subject and shift number (the offer and
    ''' shift given, or another offer of the same subject with a shift of that number).
    ''' </summary>
    Public Function VerificaSeJaExisteNoHorario(ByVal data As Date, ByVal tempo As Integer, ByVal fkTurma As Integer, ByVal fkDisciplina As Integer, ByVal fkOfertaCurricular As Integer,
                                                ByVal fkOfertaTurno As Integer, ByVal numeroTurno As Integer, ByVal SumariosPorHoraInicioFim As Boolean,
                                                ByVal horaInicio As String, ByVal horaTermo As String) As VerificacaoCelulaHorario
        Dim q = DB.Select(HorarioData.Pk_HorarioDatasColumn.QualifiedName & " AS Pk_HorarioDatas", HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " AS Fk_OfertaCurricular",
                          HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " AS Fk_OfertaTurno", MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " AS Fk_Disciplina") _
                  .From(HorarioData.Schema) _
                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, HorarioData.Fk_OfertaCurricularColumn) _
                  .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                  .Where(HorarioData.Fk_TurmaColumn).IsEqualTo(fkTurma) _
                  .And(HorarioData.DataColumn).IsEqualTo(data.Date)
        If SumariosPorHoraInicioFim Then
            q = q.And(HorarioData.HoraInicioColumn).IsEqualTo(horaInicio).And(HorarioData.HoraTermoColumn).IsEqualTo(horaTermo)
        Else
            q = q.And(HorarioData.TempoLectivoColumn).IsEqualTo(tempo)
        End If
        Dim dt As DataTable = q.ExecuteDataSet().Tables(0)

        Dim res As New VerificacaoCelulaHorario()
        For Each r As DataRow In dt.Rows
            Dim oferta = r.Try(Of Integer)("Fk_OfertaCurricular", 0)
            Dim turno = r.Try(Of Integer)("Fk_OfertaTurno", 0)
            If oferta <> fkOfertaCurricular AndAlso r.Try(Of Integer)("Fk_Disciplina", 0) <> fkDisciplina Then Continue For
            If turno <> fkOfertaTurno Then
                Dim numero As Integer = If(turno = 0, 0, New OfertaTurno(turno).Numero)
                If numero <> numeroTurno Then Continue For
            End If
            res.IsValid = True
            res.PK_HorarioDatas = r.Try(Of Integer)("Pk_HorarioDatas", 0)
            Exit For
        Next
        Return res
    End Function

End Class
End Namespace
