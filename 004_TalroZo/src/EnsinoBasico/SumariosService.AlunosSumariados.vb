Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports TalroZo.EnsinoBasico.Sumarios

Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The summaries of the subject in the given offers (shifts) whose lesson starts inside the interval, each with the
        ''' students it lists (ProfessorSumario.ListaAlunos, "[1,2,3]"). With pksAlunos, only the summaries listing one of
        ''' those students. Option group and subject type are those given.
        ''' </summary>
        Public Function GetAlunosSumariadosAMesmaAlturaNoIntervalo(inicio As DateTime, termo As DateTime, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Integer, pksOfertaTurno As IEnumerable(Of Integer), pksAlunos As IEnumerable(Of Integer)) As IEnumerable(Of DTOAlunosSumariados)
            Dim result As New List(Of DTOAlunosSumariados)
            ' A null or empty shift list returns an empty result before any query, so the IN
            ' clause below always has values.
            If pksOfertaTurno Is Nothing OrElse Not pksOfertaTurno.Any() Then Return result

            ' The SQL filter works on whole days (inicio.Date to termo.Date), so it returns every
            ' summary of those days. The exact start time is checked per row below. The left join
            ' keeps summaries whose shift row is missing, and their NumeroTurno reads as 0.
            Using dt As DataTable = DB.Select(ProfessorSumario.DataSumarioColumn.QualifiedName & " Dia", ProfessorSumario.HoraInicioColumn.QualifiedName & " HoraInicio",
                                              ProfessorSumario.HoraTermoColumn.QualifiedName & " HoraTermo", ProfessorSumario.Fk_ProfessorColumn.QualifiedName & " PK_Professor",
                                              ProfessorSumario.Fk_TurmaColumn.QualifiedName & " PK_Turma", ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " PK_OfertaTurno",
                                              OfertaTurno.NumeroColumn.QualifiedName & " NumeroTurno", ProfessorSumario.ListaAlunosColumn.QualifiedName & " ListaAlunos") _
                                      .From(ProfessorSumario.Schema) _
                                      .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                                      .Where(ProfessorSumario.Fk_DisciplinaColumn).IsEqualTo(pkDisciplina) _
                                      .And(ProfessorSumario.Fk_OfertaTurnoColumn).In(pksOfertaTurno.ToList()) _
                                      .And(ProfessorSumario.DataSumarioColumn).IsBetweenAnd(inicio.Date, termo.Date) _
                                      .ExecuteDataSet().Tables(0)

                For Each row As DataRow In dt.Rows
                    Dim dia As Date = row.Try("Dia", Date.MinValue).Date
                    Dim horaInicio As String = row.Try("HoraInicio", "")
                    Dim hora As TimeSpan
                    ' An unreadable start time counts as midnight of the lesson day.
                    If Not TimeSpan.TryParse(horaInicio.Trim(), hora) Then hora = TimeSpan.Zero
                    ' Both ends are inclusive. For an interval of 10:00 to 12:00 on one day, a
                    ' lesson starting at 09:30 is dropped, while lessons starting at 10:00 or
                    ' 12:00 are kept.
                    If dia.Add(hora) < inicio OrElse dia.Add(hora) > termo Then Continue For

                    Dim lista As String = row.Try("ListaAlunos", "")
                    ' An empty or blank list gives no students. Otherwise the JSON array, e.g.
                    ' "[1,2,3]", is parsed into ids.
                    Dim alunos As List(Of Integer) = If(String.IsNullOrWhiteSpace(lista), New List(Of Integer), lista.FromJson(Of List(Of Integer))())
                    ' With pksAlunos Nothing, every summary in the interval is kept. An empty
                    ' pksAlunos keeps none, since no intersection can exist.
                    If pksAlunos IsNot Nothing AndAlso Not alunos.Intersect(pksAlunos).Any() Then Continue For

                    ' Group and subject type come from the arguments, not from the row, so every
                    ' result carries the same values for them.
                    result.Add(New DTOAlunosSumariados(dia, horaInicio, row.Try("HoraTermo", ""), pkDisciplina, pkGrupoOpcaoDisciplinar, pkTipoDisciplina,
                                                       row.Try("PK_Professor", 0), row.Try("PK_Turma", 0), row.Try("PK_OfertaTurno", 0), row.Try("NumeroTurno", 0), alunos))
                Next
            End Using

            ' Results keep the order in which the query returned the rows, with no sorting
            ' applied.
            Return result
        End Function

    End Class
End Namespace
