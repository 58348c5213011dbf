' Exports a report with one page per distinct class, listing each subject's schedule: start and
' end dates, teachers, curricular periods, periods given and periods missing. CronogramaService
' supplies the per-subject figures, and the same hours-versus-periods flag is passed both to that
' query and to the report constructor, so the values match their labels.
Imports System.ServiceModel.Channels
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports TalroZo.EnsinoBasico.Vocacional
Imports Relatorios.Alunos
Namespace EnsinoBasico.Impressao
    Partial Public Class EB178

        Function Listar(data As Input) As Byte()
            Dim _cs As New TalroZo.EnsinoBasico.Vocacional.CronogramaService
            Dim _ts As New TurmaService
            Dim book As New Telerik.Reporting.ReportBook
            ' Distinct drops repeated class ids, so no class is printed twice in the book.
            For Each _tid In data.TurmasId.Distinct

                Dim _ano = _ts.Get_AnoLectivo(_tid)
                Dim _report As New Relatorios.Alunos.EB178(New Relatorios.Alunos.EB178.Construtor With
                                         {.IDRelatorio = data.Id,
                                          .AnoLetivo = _ano.AnoLectivoX,
                                           .NomeTurma = _ts.DaNomeTurmaComAno(_tid),
                                           .ValoresEmHoras = data.CalculaContagemPelasHoras})

                Dim _list As New List(Of Relatorios.Alunos.EB178.Formula)

                For Each f In _cs.ListarDisciplinasDaTurma(_tid, _ano.Ano, data.CalculaContagemPelasHoras)

                    _list.Add(New Relatorios.Alunos.EB178.Formula With
                              {.DataFim = f.DataTermo,
                               .DataInicio = f.DataInicio,
                               .Disciplina = f.Disciplina,
                               .Docente = String.Join("; ", f.Professores),
                               .TemposCurriculares = f.TemposCurriculares,
                               .TemposDados = f.TemposDados,
                               .TemposFalta = f.TemposFalta
                               })

                Next

                _report.AddSource(_list)
                book.AddPage(_report)
            Next

            Return book.Export(data.ContentType)

        End Function

        Partial Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Property TurmasId As IEnumerable(Of Int32)
            Public Property CalculaContagemPelasHoras As Boolean
        End Class

    End Class


End Namespace
