' Exports a report for a single class with one page per subject, each page listing that subject's
' modules in order with dates and planned, given and missing periods. The subjects come either
' from the whole class or from one chosen subject and option group, depending on
' Config_TodasAsDisciplinasDaTurma. The hours-versus-periods flag goes to both service queries and
' to each page's constructor.
Imports MilaLia.Reporting
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico.Vocacional
Imports Relatorios.Alunos

Namespace EnsinoBasico.Impressao

    Partial Public Class EB178b
        Function Listar(data As Input) As Byte()
            Dim _cs As New TalroZo.EnsinoBasico.Vocacional.CronogramaService
            Dim _ts As New TurmaService

            ' The school year and class name are fetched once, because every page belongs to the
            ' same class.
            Dim _ano = _ts.Get_AnoLectivo(data.TurmaId)
            Dim _nomeTurma = _ts.DaNomeTurmaComAno(data.TurmaId)

            Dim book As New Telerik.Reporting.ReportBook

            Dim _listDisciplinas As New List(Of TalroZo.EnsinoBasico.Vocacional.CronogramaService.DetalhePorDisciplina)
            ' When true, DisciplinaId and GrupoOpcaoDisciplinarId are not used; otherwise the
            ' overload restricts the list to that subject within that option group.
            If data.Config_TodasAsDisciplinasDaTurma Then
                _listDisciplinas = _cs.ListarDisciplinasDaTurma(data.TurmaId, _ano.Ano, data.CalculaContagemPelasHoras)
            Else
                _listDisciplinas = _cs.ListarDisciplinasDaTurma(data.TurmaId, data.DisciplinaId, data.GrupoOpcaoDisciplinarId, _ano.Ano, data.CalculaContagemPelasHoras)
            End If

            For Each _det In _listDisciplinas

                Dim cons = New Relatorios.Alunos.EB178b.Construtor

                cons.IDRelatorio = data.Id
                cons.AnoLetivo = _ano.AnoLectivoX
                cons.NomeTurma = _nomeTurma
                cons.Disciplina = _det.Disciplina
                cons.Docente = String.Join("; ", _det.Professores)
                ' This must match the flag used to fetch the modules below, so the page labels its
                ' numbers correctly.
                cons.ValoresEmHoras = data.CalculaContagemPelasHoras

                Dim _relatorio As New Relatorios.Alunos.EB178b(cons)

                Dim _formulas As New List(Of Relatorios.Alunos.EB178b.Formula)

                ' The subject's shift (Turno) is passed along, so a subject taught in several
                ' shifts can appear once per shift, each with its own modules.
                For Each _m In _cs.ListarModulosDaDisciplina(_det.DisciplinaId, _det.GrupoOpcaoDisciplinarId, _det.Turno, data.TurmaId, data.CalculaContagemPelasHoras)
                    _formulas.Add(New Relatorios.Alunos.EB178b.Formula With
                                          {.DataFim = _m.DataTermo,
                                           .DataInicio = _m.DataInicio,
                                           .Modulo = _m.Modulo,
                                           .NumOrdem = _m.Ordem,
                                           .TemposCurriculares = _m.TemposCurriculares,
                                           .TemposDados = _m.TemposDados,
                                           .TemposFalta = _m.TemposFalta
                                          })
                Next

                ' A subject with no modules adds no page, so the book holds no empty pages.
                If _formulas.Count = 0 Then
                    Continue For
                End If

                _relatorio.AddSource(_formulas)
                book.AddPage(_relatorio)
            Next

            Return book.Export(data.ContentType)

        End Function


        Partial Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Public Property TurmaId As Int32
            Public Property DisciplinaId As Int32
            Public Property GrupoOpcaoDisciplinarId As Int32
            Public Property Config_TodasAsDisciplinasDaTurma As Boolean
            Public Property CalculaContagemPelasHoras As Boolean
        End Class

    End Class
End Namespace
