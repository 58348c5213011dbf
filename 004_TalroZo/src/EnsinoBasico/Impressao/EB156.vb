' Builds the rows of a per-student report for one enrollment and one period. For each discipline
' the student is enrolled in under the class's course, it emits one row per evaluation area or
' domain. Each row carries the student's name, process number, absence totals and descriptive
' synthesis, plus up to 48 module code/grade column pairs. Listar drives the work: it calls
' ListarDadosMatricula first, then ListarDisciplinasAluno, and for each discipline
' ListarFaltasDaDisciplina and several services. GetStructure fixes the column layout for both the
' working and the returned table. Listar also stores three texts in fields, so the read-only
' properties only hold values after Listar has run.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Impressao

    Public Class EB156

        ''' <summary>
        ''' Caps the module column pairs that GetStructure creates and Listar fills. A discipline
        ''' with more modules than this shows only the first 48 by Ordem.
        ''' </summary>
        Private Const MAX_MODULES_COLUMNS As Integer = 48

        ''' <summary>
        ''' Set only at the end of Listar, so this and the next two fields stay Nothing until Listar
        ''' is called.
        ''' </summary>
        Private _MedidasDeApoio As String
        Private _AprecicaoGlobal As String
        Private _Observacoes As String

        ''' <summary>
        ''' Enrollment snapshot built by ListarDadosMatricula. PK_Ano is the enrollment's level,
        ''' used to pick the cycle and to match module distribution years.
        ''' </summary>
        Private Class Matricula
            Public Property PK_Aluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property AnoLectivo As Integer
            Public Property Observacoes As String
            Public Property PK_Ano As Integer
            Public Property CursoId As Integer
        End Class

        ''' <summary>
        ''' One entry per distinct discipline name (name plus option-group suffix). It collects
        ''' every class and enrollment-line id found for that name across the rows
        ''' ListarDisciplinasAluno reads.
        ''' </summary>
        Private Class Disciplina
            Public Property PK_Disciplina As Integer
            Public Property PK_GrupoOpcaoDisciplinar As Integer
            Public Property PK_MatrizCurricular As Integer
            Public Property NomeDisciplina As String
            Public Property TurmaIds As New List(Of Integer)
            Public Property LinhaMatriculaIds As New List(Of Integer)

            Public Sub AddTurmaId(ByVal id As Integer)
                TurmaIds.Add(id)
            End Sub

            Public Sub AddLinhaMatriculaId(ByVal id As Integer)
                LinhaMatriculaIds.Add(id)
            End Sub
        End Class

        ''' <summary>
        ''' A discipline's module with the grade found for this enrollment. AnosId lists the years
        ''' in which the module has a positive hour load.
        ''' </summary>
        Private Class ModuloDisciplina
            Public Property Ordem As Integer
            Public Property Nota As String
            Public Property AnosId As List(Of Integer)
            Public Property DataNota As Date
            Public Property Numero As Integer
            Public Property Cod As String
        End Class

        ''' <summary>
        ''' Absence totals returned by ListarFaltasDaDisciplina.
        ''' </summary>
        Private Class Falta
            Public Property Injustificadas As Integer
            Public Property Justificadas As Integer
        End Class

        ''' <summary>
        ''' Returns one row per kept evaluation entry per discipline, or a single placeholder row
        ''' when a discipline has none. A value of 0 is passed as the school year when other years'
        ''' grades are wanted, so disciplines from every year are listed.
        ''' </summary>
        Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As Integer, ByVal apenasModulosComNotas As Boolean, ByVal carregarNotasDeModulosDeOutrosAnos As Boolean) As DataTable

            Dim mgs = ListarDadosMatricula(pkMatricula)
            Dim serviceNewLayout As New MatriculasNovoLayoutService
            Dim professorService As New ProfessorService
            Dim serviceMatricula As New TalroZo.EnsinoBasico.Vocacional.MatriculaService
            Dim serviceCurso As New TalroZo.EnsinoBasico.Vocacional.CursoService
            Dim serviceAvaliacao As New TalroZo.EnsinoBasico.Vocacional.AvaliacaoService
            Dim serviceSub As New Sub_ParametroAvaliacao

            Dim itens As DataTable = GetStructure()
            Dim subparams As DataTable = serviceSub.Listar(pkMatricula, periodo)

            ' The level lookup is indexed by NivelEnsino. When the CEF entry is true, module
            ' columns show Cod; otherwise they show Numero.
            Dim ciclo = New TurmaServiceNovoLayout().VerificaNivelPeloAno(mgs.PK_Ano)

            Dim cef As Boolean
            If ciclo(NivelEnsino.CEF) Then
                cef = True
            Else
                cef = False
            End If

            ' Every Disciplina here has at least one LinhaMatriculaId, because each is created
            ' while its first row is added. That is why First() below does not run on an empty
            ' list.
            For Each d In ListarDisciplinasAluno(mgs.PK_Aluno, mgs.CursoId, If(carregarNotasDeModulosDeOutrosAnos, 0, mgs.AnoLectivo))

                ' These six values fill NomeAluno through SinteseDescritiva. Each evaluation row
                ' below appends four more for Dominio through AvaliacaoParametro.
                Dim row As New List(Of String)
                row.Add(mgs.Nome)
                row.Add(mgs.Processo.ToString())
                row.Add(d.NomeDisciplina)
                Dim faltas = ListarFaltasDaDisciplina(d.LinhaMatriculaIds)
                row.Add(faltas.Injustificadas.ToString())
                row.Add(faltas.Justificadas.ToString())

                ' Only the first enrollment line of the discipline feeds the synthesis. Item1 of
                ' the result keys the evaluation list requested next, and Item2 is the text shown.
                Dim sintese = serviceNewLayout.DaSinteseDescritivaAluno(pkMatricula, d.LinhaMatriculaIds.First(), periodo)
                row.Add(sintese.Item2)

                Dim rowIndexes As New List(Of Integer)

                Dim avaliacoes = professorService.DaListaParametrosDominiosAvaliacaoSintesesPeriodo(sintese.Item1, periodo, mgs.AnoLectivo, mgs.PK_Ano)
                For Each av In avaliacoes

                    Dim linha As New List(Of String)

                    ' True when the entry's area has an area-level entry (Tipo_E_Dominio False).
                    ' For an area-level entry this is always true, because the entry matches
                    ' itself.
                    Dim areaComDominio = avaliacoes.Exists(Function(x) x.FK_AreaParametroCurriculoDisciplina = av.FK_AreaParametroCurriculoDisciplina AndAlso x.Tipo_E_Dominio = False)

                    ' Domain entries whose area has no area-level entry are dropped, so they
                    ' produce no row.
                    If av.Tipo_E_Dominio = True AndAlso areaComDominio = False Then
                        Continue For
                    Else

                        ' An area-level entry fills only the area name and its evaluation, leaving
                        ' the Parametro pair empty. A domain entry under such an area fills all
                        ' four columns.
                        If av.Tipo_E_Dominio = False AndAlso areaComDominio = True Then

                            linha.Add(av.Nome_Area)
                            linha.Add(av.Descricao_Avaliacao_Area)
                            linha.Add(Nothing)
                            linha.Add(Nothing)

                        Else

                            linha.Add(av.Nome_Area)
                            linha.Add(av.Descricao_Avaliacao_Area)
                            linha.Add(av.Nome_Dominio)
                            linha.Add(av.Descricao_Avaliacao)

                        End If

                        itens.Rows.Add(row.Concat(linha).ToArray())
                        ' Row positions are remembered so the module columns can later be written
                        ' into every row of this discipline.
                        rowIndexes.Add(itens.Rows.Count - 1)

                    End If

                Next

                Dim modulosDissiplina = New List(Of ModuloDisciplina)

                ' One ModuloDisciplina per module of the discipline's matrix, with the grade this
                ' enrollment has for that module.
                For Each modulo In serviceCurso.ListarModulosDaMatriz(d.PK_MatrizCurricular)
                    Dim testeAV = serviceAvaliacao.ListarAvaliacao(pkMatricula, d.PK_MatrizCurricular, modulo.Pk_MatrizModuloVocacional)
                    modulosDissiplina.Add(New ModuloDisciplina() With {
                                          .Ordem = modulo.OrdemModulo,
                                          .Nota = testeAV.Nota,
                                          .AnosId = modulo.Distribuicao.Where(Function(x) x.CargaHoraria > 0).Select(Function(x) x.Fk_Ano).Distinct().ToList(),
                                          .DataNota = testeAV.DataNota, .Numero = modulo.Numero, .Cod = modulo.Cod})
                Next

                ' Sorting by Ordem decides which module lands in column 1, 2 and so on.
                modulosDissiplina = modulosDissiplina.OrderBy(Function(x) x.Ordem).ToList

                ' When other years are excluded, modules not distributed to the student's current
                ' year lose their grade. Because this runs before the filter below, setting both
                ' flags removes those modules entirely.
                If carregarNotasDeModulosDeOutrosAnos = False Then
                    For Each modulo In modulosDissiplina.Where(Function(x) Not x.AnosId.Contains(mgs.PK_Ano))
                        modulo.Nota = ""
                        modulo.DataNota = New Date(1900, 1, 1)
                    Next
                End If

                If apenasModulosComNotas = True Then
                    ' Drops the modules that NullOrEmpty flags on Nota, including grades cleared
                    ' just above, so the remaining modules shift left into lower column numbers.
                    modulosDissiplina.RemoveAll(Function(x) x.Nota.NullOrEmpty)
                End If

                ' Caso o aluno não possua correspondencia para
                ' a disciplina resistada no modulo de avaliação
                If rowIndexes.Count = 0 Then
                    ' The four empty strings fill Dominio through AvaliacaoParametro, so the
                    ' discipline still gets one row to carry its module grades.
                    row.Add("")
                    row.Add("")
                    row.Add("")
                    row.Add("")
                    itens.Rows.Add(row.ToArray())
                    rowIndexes.Add(itens.Rows.Count - 1)
                End If

                ' Every row of the discipline receives the same module columns. For example, with
                ' 3 modules, columns 1 to 3 are filled and 4 to 48 stay unset; with 50 modules,
                ' modules 49 and 50 are not shown.
                For Each index In rowIndexes
                    Dim currentRow = itens.Rows(index)
                    Dim i As Integer = 1
                    Do

                        If modulosDissiplina.Count >= i Then

                            Dim modulo = modulosDissiplina(i - 1)

                            If cef = True Then
                                currentRow("Modulo" & i) = modulo.Cod
                            Else
                                currentRow("Modulo" & i) = modulo.Numero
                            End If

                            currentRow("Classificacao" & i) = modulo.Nota

                        End If

                        i = i + 1

                    Loop While i <= MAX_MODULES_COLUMNS

                Next

            Next

            ' Pedimos as medidas de apoio e a apreciação global

            Dim sinteses = professorService.DaEquipaPedagogicaSinteses(pkMatricula, periodo)

            ' These texts belong to the enrollment and period rather than to any row, so they are
            ' exposed through properties instead of table columns.
            _MedidasDeApoio = sinteses.MedidasApoio
            _AprecicaoGlobal = sinteses.ApreciacaoGlobal

            _Observacoes = mgs.Observacoes

            ' A second table with the same layout receives copies of the processed rows.
            Dim ret As DataTable = GetStructure()
            'apaga cabecalhos duplicados
            itens.AcceptChanges()
            For Each dr As DataRow In itens.Rows
                ' When neither evaluation column has text, the Dominio and Parametro labels are
                ' blanked too, so no heading appears without an evaluation.
                If Trim(dr.Try("AvaliacaoDominio", "")) = "" AndAlso Trim(dr.Try("AvaliacaoParametro", "")) = "" Then
                    dr.Item("Dominio") = ""
                    dr.Item("Parametro") = ""
                End If
                ret.ImportRow(dr)
            Next

            Return ret

        End Function

        ''' <summary>
        ''' Holds a value only after Listar has run; the same applies to the other two properties.
        ''' </summary>
        Public ReadOnly Property MedidasDeApoio As String
            Get
                Return _MedidasDeApoio
            End Get
        End Property

        Public ReadOnly Property ApreciacaoGlobal As String
            Get
                Return _AprecicaoGlobal
            End Get
        End Property

        Public ReadOnly Property Observacoes As String
            Get
                Return _Observacoes
            End Get
        End Property

        ''' <summary>
        ''' The column order must match the value order that Listar adds by position. The table has
        ''' 11 fixed columns plus 48 Modulo/Classificacao pairs, 107 in total.
        ''' </summary>
        Private Function GetStructure() As DataTable

            Dim dt = New DataTable()

            dt.Columns.Add("NomeAluno", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("FaltasInjustificadas", GetType(String))
            dt.Columns.Add("FaltasJustificadas", GetType(String))
            dt.Columns.Add("SinteseDescritiva", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("AvaliacaoDominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("AvaliacaoParametro", GetType(String))
            dt.Columns.Add("Nota", GetType(String))

            For i = 1 To MAX_MODULES_COLUMNS
                dt.Columns.Add("Modulo{0}".FormatWith(i), GetType(String))
                dt.Columns.Add("Classificacao{0}".FormatWith(i), GetType(String))
            Next

            Return dt

        End Function

        ''' <summary>
        ''' Loads the enrollment, its class and its student to fill a Matricula. The course is the
        ''' one linked to the enrollment's class.
        ''' </summary>
        Private Function ListarDadosMatricula(ByVal pkMatricula As Integer) As Matricula

            Dim matriculaDal = New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            Dim turma = New InovarDal.DALENSINOBASICO.Turma(matriculaDal.Fk_Turma)
            Dim aluno = New InovarDal.DALIDENT.IdentAluno(matriculaDal.Fk_Aluno)
            Dim serviceCurso As New CurriculosService

            Return New Matricula With {
                .Nome = aluno.Nome,
                .PK_Aluno = aluno.Pk_IdentAluno,
                .Processo = aluno.NumeroProcesso,
                .AnoLectivo = turma.AnoLectivo,
                .Observacoes = matriculaDal.Observacoes,
                .PK_Ano = matriculaDal.Fk_Nivel,
                .CursoId = serviceCurso.DaCursoDaTurma(turma.Pk_Turma).PK_Curso
            }

        End Function

        ''' <summary>
        ''' Joins the student's enrollments through offers and matrices to their disciplines,
        ''' keeping enrollment lines whose status code is 1 and whose matrix belongs to the given
        ''' course. A year of 0 or less keeps every school year.
        ''' </summary>
        Private Function ListarDisciplinasAluno(ByVal alunoId As Integer, ByVal cursoId As Integer, Optional ByVal anoLectivoACarregar As Integer = 0) As List(Of Disciplina)

            ' Keyed by the display name, so the same discipline across years or classes merges
            ' into one entry.
            Dim oo = New Dictionary(Of String, Disciplina)()

            Using dt = InovarDal.DALENSINOBASICO.DB.Select(
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "PK_Disciplina"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.Disciplina.NomeExtensoColumn, "Disciplina"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, "PK_MatrizCurricular"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "PK_GrupoOpcaoDisciplinar"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, "PK_LinhaMatricula"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, "PK_Turma"),
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.MatrizCurricular.OrdemColumn, ""),
                    SubsonicExtensions.Max(InovarDal.DALENSINOBASICO.Turma.AnoLectivoColumn, "AnoLectivo")
                ).
                From(InovarDal.DALENSINOBASICO.Matricula.Schema).
                InnerJoin(InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(alunoId).
                And(InovarDal.DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).
                And(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(cursoId).
                OrderDesc(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).
                OrderAsc(InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)

                ' Rows arrive newest school year first. The first row for a name therefore sets
                ' PK_Disciplina and PK_MatrizCurricular; later rows only add class and line ids.
                For Each dr As DataRow In dt.Rows

                    Dim grupoOpcaoDisciplinar = dr.Try("PK_GrupoOpcaoDisciplinar", 0)
                    Dim nomeDisciplina = dr.Try("Disciplina") + UtilService.ConstroiGrupoOpcaoDisciplinar(grupoOpcaoDisciplinar, False)

                    If anoLectivoACarregar > 0 Then

                        ' A row whose year differs from the requested one is skipped before it can
                        ' create or extend an entry.
                        If dr.Try("AnoLectivo", 0) <> anoLectivoACarregar Then
                            Continue For
                        End If

                    End If

                    ' Returns the stored entry for this name or the new one. Assigning back below
                    ' stores new entries and is harmless for existing ones.
                    Dim dd = oo.Try(nomeDisciplina, New Disciplina() With {
                                    .PK_Disciplina = dr.Try("PK_Disciplina", 0),
                                    .PK_MatrizCurricular = dr.Try("PK_MatrizCurricular", 0),
                                    .PK_GrupoOpcaoDisciplinar = grupoOpcaoDisciplinar,
                                    .NomeDisciplina = nomeDisciplina
                                    })

                    dd.AddTurmaId(dr.Try("PK_Turma", 0))
                    dd.AddLinhaMatriculaId(dr.Try("PK_LinhaMatricula", 0))

                    oo(nomeDisciplina) = dd

                Next

            End Using

            Return oo.Values.ToList()

        End Function

        ''' <summary>
        ''' Counts absences per type code across all the given enrollment lines.
        ''' </summary>
        Private Function ListarFaltasDaDisciplina(ByVal linhaMatriculaIds As IEnumerable(Of Integer)) As Falta
            Using dt = InovarDal.DALENSINOBASICO.DB.Select(
                    SubsonicExtensions.Group(InovarDal.DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn, "FK_TipoFalta"),
                    SubsonicExtensions.Count(InovarDal.DALENSINOBASICO.MatriculaFaltum.Fk_TipoFaltaColumn, "Faltas")
                ).
                From(InovarDal.DALENSINOBASICO.MatriculaFaltum.Schema).
                Where(InovarDal.DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula).In(linhaMatriculaIds).
                ExecuteDataSet().Tables(0)
                ' Codes 1 and 3 are summed as unjustified and code 4 as justified; other codes are
                ' not counted. For example, 2 of code 1, 1 of code 3 and 5 of code 4 give
                ' Injustificadas 3 and Justificadas 5.
                Dim Injus As Integer = dt.Select("FK_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))
                Dim Just As Integer = dt.Select("FK_TipoFalta = 4").Sum(Function(x) x.Try("Faltas", 0))
                Dim exInjust As Integer = dt.Select("FK_TipoFalta = 3").Sum(Function(x) x.Try("Faltas", 0))
                Injus += exInjust
                Return New Falta() With {.Injustificadas = Injus, .Justificadas = Just}

            End Using

        End Function

    End Class

End Namespace
