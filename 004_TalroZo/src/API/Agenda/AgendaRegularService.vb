' Reads regular-system agenda entries for a date range from the database and turns each row into
' an EventoAgenda. One SubSonic query joins each agenda row to its discipline, and the teacher and
' class filters are added only when given. When class names are requested, they are fetched once
' for all distinct classes in the result and then used to prefix each event's description. The
' start and end times are rebuilt from the row's date plus its stored time strings.
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.API.Models
Imports MilaLia.Core.Shared

Namespace API.Agenda
    Public Class AgendaRegularService
        Public Shared Function GetAgenda(inicio As Date, termo As Date, idProf As Integer?, idTurma As Integer?, comNomeTurma As Boolean) As List(Of Models.EventoAgenda)
            Dim agendaEventos As New List(Of Models.EventoAgenda)
            Dim u As New GLOBAL_.UtilService
            ' Both bounds are cut to their date part, so a range passed with times still covers
            ' whole days at either end. Each selected column is aliased so the DataRow reads below
            ' can find it by name.
            Dim q = DB.Select(ProfessorAgenda.Columns.HoraInicio & " HoraInicio", ProfessorAgenda.Columns.Data & " Data", ProfessorAgenda.CreatedOnColumn.QualifiedName, ProfessorAgenda.Columns.HoraTermo & " HoraTermo", ProfessorAgenda.Columns.Pk_ProfessorAgenda & " PK_ProfessorAgenda", Disciplina.Columns.NomeExtenso & " Disciplina", ProfessorAgenda.Columns.Fk_Professor & " FK_Professor", ProfessorAgenda.Columns.Fk_Disciplina & " FK_Disciplina", ProfessorAgenda.Columns.Fk_Turma & " FK_Turma", ProfessorAgenda.Columns.Descricao & " Descricao").From(ProfessorAgenda.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).Where(ProfessorAgenda.Columns.Data).IsBetweenAnd(inicio.Date, termo.Date)
            If idProf.HasValue Then q.And(ProfessorAgenda.Columns.Fk_Professor).IsEqualTo(idProf)
            If idTurma.HasValue Then q.And(ProfessorAgenda.Columns.Fk_Turma).IsEqualTo(idTurma)
            ' Events come out grouped by discipline full name, not by date or time.
            q.OrderAsc(Disciplina.Columns.NomeExtenso)
            Dim dt As DataTable = q.ExecuteDataSet().Tables(0)

            ' Returning here skips the class-name lookup when no rows match, so an empty range
            ' costs a single query.
            If dt.Rows.Count = 0 Then Return agendaEventos

            Dim turmasSimples As New Dictionary(Of Integer, TurmaSimples)
            ' One batch lookup over the distinct Fk_Turma values replaces a per-row query;
            ' otherwise the dictionary stays empty and is never read.
            If comNomeTurma Then turmasSimples = API.Turmas.TurmaRegularService.GetNomesTurmas_Regular(dt.Distinct(ProfessorAgenda.Columns.Fk_Turma))

            For Each r As DataRow In dt.Rows
                Dim e As New Models.EventoAgenda
                e.IdTurma = r.Try(ProfessorAgenda.Columns.Fk_Turma, 0)
                e.Descricao = r.Try(Of String)(ProfessorAgenda.Columns.Descricao, "")
                e.CreatedOn = r.Try(Of DateTime)(ProfessorAgenda.Columns.CreatedOn, Now)
                e.Disciplina = r.Try(Of String)("Disciplina", "")
                e.Id = r.Try(ProfessorAgenda.Columns.Pk_ProfessorAgenda, 0)
                e.IdDisciplina = r.Try(ProfessorAgenda.Columns.Fk_Disciplina, 0)
                e.IdProfessor = r.Try(ProfessorAgenda.Columns.Fk_Professor, 0)
                Dim DataOfEvent = r.Try(Of Date)(ProfessorAgenda.Columns.Data, Now)
                ' Only the date part of Data is kept, and the stored time string is applied to it;
                ' a missing time falls back to "00:00".
                e.Inicio = DataOfEvent.Date.AddTime(r.Try(Of String)(ProfessorAgenda.Columns.HoraInicio, "00:00"))
                e.Fim = DataOfEvent.Date.AddTime(r.Try(Of String)(ProfessorAgenda.Columns.HoraTermo, "00:00"))
                If comNomeTurma Then
                    ' A class id missing from the lookup gets a fresh TurmaSimples instead of
                    ' failing, so its prefix comes from that default object.
                    Dim nomeTurma As String = turmasSimples.Try(e.IdTurma, New TurmaSimples).Nome
                    e.Descricao = nomeTurma & " - " & e.Descricao
                End If
                e.Info = e.Descricao
                agendaEventos.Add(e)
            Next
            Return agendaEventos
        End Function
    End Class
End Namespace
