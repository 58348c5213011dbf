' Builds and caches a per-year grade map for vocational classes. The shared Refresh runs one SQL
' query over enrolments, modules, disciplines, classes and courses, groups the rows into a class →
' discipline → module → grade tree, resolves student ids to names, and stores the model through
' ModelPersister under a key built from the type name and the school year. Load returns the stored
' model and runs Refresh first when none is stored. The other methods read that tree: sorted by
' class, flattened into one DataTable per class, as a student-to-class map, or regrouped by course
' with missing grades filled in. The nested Disciplina and Modulo types compute means and
' percentages, and the shared NotasInvalidas list decides which grade strings count.
Imports System.Data.SqlClient
Imports System.Web
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Statistical
Imports SubSonic


Partial Public Class MapaGestaoTurmaProfissional

    Private Shared cnnProfissional As String = DataService.GetInstance("SubSonicProvider").DefaultConnectionString
    ''' <summary>
    ''' Grade strings treated as "no grade": NotasValidas drops them, ModuloAvalidado ignores them,
    ''' and NotasAvaliados keeps them only when the situation is not invalid.
    ''' </summary>
    Shared NotasInvalidas As String() = New String() {"", " ", "0"}

    ''' <summary>
    ''' Set to Now by the shared Refresh just before the query runs.
    ''' </summary>
    Property DataGeracao As Date
    Property AnoLetivo As Integer
    ''' <summary>
    ''' One entry per class (Turma), filled by the shared Refresh.
    ''' </summary>
    Property Dados As New List(Of LinhaMapaTurmaModulo)

    ''' <summary>
    ''' Private, so outside code gets instances through Load, which creates them only via Refresh.
    ''' </summary>
    Private Sub New(anoLetivo As Integer)
        Me.AnoLetivo = anoLetivo
    End Sub

    ''' <summary>
    ''' Looks up the persisted model for the year. When none is found, Refresh builds and upserts
    ''' one, and the lookup is run again so the caller gets the stored copy rather than the empty
    ''' local instance.
    ''' </summary>
    Public Shared Function Load(anoLetivo As Integer) As MapaGestaoTurmaProfissional
        Dim model = ModelPersister.GetModels(Of MapaGestaoTurmaProfissional)(GenerateKey(anoLetivo)).FirstOrDefault.Value
        If model Is Nothing Then
            model = New MapaGestaoTurmaProfissional(anoLetivo)
            ' The instance Refresh calls the shared Refresh, which builds and persists a separate
            ' model. The local instance stays empty, which is why the next line reads from the
            ' persister again.
            model.Refresh()
            model = ModelPersister.GetModels(Of MapaGestaoTurmaProfissional)(GenerateKey(anoLetivo)).FirstOrDefault.Value
        End If

        Return model
    End Function

    ''' <summary>
    ''' Does not change this instance's Dados; the rebuilt model goes only to the persister, so
    ''' callers must Load again to see it.
    ''' </summary>
    Sub Refresh()
        Refresh(AnoLetivo)
    End Sub

    ''' <summary>
    ''' For year 2015 the key is the type's full name followed by "#2015". Load and Refresh must use
    ''' the same key so the upsert and the lookup meet.
    ''' </summary>
    Private Shared Function GenerateKey(anoLetivo As Integer) As String
        Return GetType(MapaGestaoTurmaProfissional).FullName & "#" & anoLetivo
    End Function

    Public Function PorTurma() As List(Of LinhaMapaTurmaModulo)
        Dim res = Me.Dados.ToList
        Return res.OrderBy(Function(x) x.Turma).ToList
    End Function

    ''' <summary>
    ''' Produces one table per class, keyed by the Turma label. The columns are "Nome" followed by
    ''' one "Modulo-Disciplina" column per module. Each row holds the student's name and then the
    ''' grade, or "", for each module in the same order.
    ''' </summary>
    Public Function ToReportPorTurma() As Dictionary(Of String, DataTable)

        Dim dic As New Dictionary(Of String, DataTable)

        For Each item In PorTurma()
            Dim first = True
            Dim dt As New DataTable
            ' The student list for the class comes from the first module of the first discipline.
            ' Students with no grade in that module get no row.
            Dim m1 As Modulo = item.Disciplinas.FirstOrDefault.Modulos.FirstOrDefault
            ' Classes whose first module or its grade list is missing are left out of the
            ' dictionary.
            If m1 Is Nothing Then Continue For
            Dim notasModulo = m1.Notas
            If notasModulo Is Nothing Then Continue For
            Dim pk_alunos = notasModulo.Select(Function(x) x.Aluno)

            For Each disc In item.Disciplinas
                Dim d = disc
                For Each moduloAtual In d.Modulos
                    ' "Nome" is added once, before the first module column, so the row arrays
                    ' built below line up with the columns by position.
                    If first Then
                        dt.Columns.Add("Nome", GetType(String))
                        first = False
                    End If

                    Dim key = moduloAtual.Modulo & "-" & d.Disciplina
                    dt.Columns.Add(key, GetType(String))
                Next
            Next

            For Each id_aluno In pk_alunos
                Dim notasAluno As New List(Of String)
                ' Aluno already holds the name looked up by GetNomes during Refresh, so this fills
                ' the "Nome" column.
                notasAluno.Add(id_aluno)

                For Each disc In item.Disciplinas
                    For Each moduloAtual In disc.Modulos
                        Dim notaEncontrada = moduloAtual.Notas.FirstOrDefault(Function(x) x.Aluno = id_aluno)
                        ' An empty string keeps the cell count equal to the column count when the
                        ' student has no grade in a module.
                        If notaEncontrada IsNot Nothing Then notasAluno.Add(notaEncontrada.Nota) Else notasAluno.Add("")

                    Next
                Next

                dt.Rows.Add(notasAluno.ToArray)

            Next

            ' Turma labels come from a Distinct list in Refresh, so each class writes its own
            ' entry.
            dic(item.Turma) = dt

        Next


        Return dic
    End Function

    ''' <summary>
    ''' Maps each student name to a class label. A student graded in several classes ends up with
    ''' the class visited last.
    ''' </summary>
    Public Function HashAlunoTurma() As Dictionary(Of String, String)

        Dim res As New Dictionary(Of String, String)
        Dim clones = Me.Dados.Clone

        For Each item In clones
            For Each disc In item.Disciplinas
                For Each moduloAtual In disc.Modulos
                    For Each notaAtual In moduloAtual.Notas
                        res(notaAtual.Aluno) = item.Turma
                    Next
                Next
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' Regroups the classes by course. Each course gets one entry whose disciplines merge the
    ''' assessed modules of all its classes, and every student of the course is given a grade slot
    ''' in every module.
    ''' </summary>
    Public Function PorCurriculo() As List(Of LinhaMapaTurmaModulo)

        Dim res As New List(Of LinhaMapaTurmaModulo)
        Dim clones = Me.Dados.Clone()
        ' Courses are taken from the Curso values that Refresh copied from each row's Curriculo
        ' column.
        Dim cursos = From x In clones Select x.Curso Distinct

        For Each curso In cursos
            Dim c = curso
            Dim l As LinhaMapaTurmaModulo = New LinhaMapaTurmaModulo
            l.Curso = c
            Dim cloneTurmas = clones.Where(Function(x) x.Curso = c)
            Dim agregacao_disciplinas As New Dictionary(Of String, String)
            Dim agregacao_alunos As New Dictionary(Of String, String)
            ' Recolha de todas as disciplinas alcançadas
            For Each t In cloneTurmas
                For Each d In t.Disciplinas
                    ' When classes disagree on a discipline's component, the class visited last
                    ' sets it.
                    agregacao_disciplinas(d.Disciplina) = d.Componente

                    For Each m In d.Modulos
                        For Each n In m.Notas
                            ' Collects every student who has any grade in any discipline of the
                            ' course. These are the students padded in below.
                            agregacao_alunos(n.Aluno) = n.Aluno
                        Next
                    Next

                Next
            Next

            For Each parDisciplina In agregacao_disciplinas
                Dim tmp = parDisciplina.Key
                Dim d As New Disciplina With {.Disciplina = parDisciplina.Key, .Componente = parDisciplina.Value}
                ' Agregar dados para todos os módulos da disciplina
                For Each t In cloneTurmas.SelectMany(Function(y) y.Disciplinas.Where(Function(z) z.Disciplina = tmp))
                    ' Only modules with at least one real, non-equivalence grade are merged, so
                    ' modules without such a grade in any class drop out of the course view.
                    For Each m In t.Modulos.Where(Function(x) x.ModuloAvalidado())

                        ' Módulo a acrescentar à disciplina tmp
                        Dim tModulo As Modulo = m.Clone()
                        ' Modules with the same code from different classes become one module. The
                        ' first one is cloned, and later ones append cloned grades, so the source
                        ' tree is not altered.
                        If d.Modulos.FirstOrDefault(Function(x) x.Modulo = tModulo.Modulo) Is Nothing Then
                            d.Modulos.Add(tModulo)
                        Else
                            d.Modulos.FirstOrDefault(Function(x) x.Modulo = tModulo.Modulo).Notas.AddRange(tModulo.Notas.Clone)
                        End If
                    Next
                Next

                ' Garantir que todos alunos tem todos os módulos avalidados
                For Each aluno In agregacao_alunos
                    Dim tmp_aluno = aluno.Key
                    For Each mm In d.Modulos
                        Dim m = mm
                        ' A student with no grade in this module, even one never enrolled in the
                        ' discipline, gets a placeholder "NF" grade with Situacao 5. "NF" is not
                        ' numeric, so NotasValidas ignores it while NotasAvaliados counts it.
                        If m.Notas.Where(Function(x) x.Aluno = tmp_aluno).Count = 0 Then
                            m.Notas.Add(New Nota With {.Aluno = tmp_aluno, .Equivalencia = False, .Situacao = 5, .SituacaoInvalida = False, .Nota = "NF"})
                        End If
                    Next
                Next

                l.Disciplinas.Add(d)

            Next

            res.Add(l)
        Next

        Return res
    End Function

    ''' <summary>
    ''' Resolves student ids to names in one IN query. Refresh later reads this dictionary with
    ''' Item, so every IDAluno returned by the main query must exist here.
    ''' </summary>
    Private Shared Function GetNomes(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
        Dim tmp = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(ids).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()
        Return tmp.ToDictionary(Function(x) x.Pk_IdentAluno, Function(y) y.Nome)
    End Function

    ''' <summary>
    ''' Queries every enrolment module of the year with a positive hour load, builds a fresh model
    ''' from the rows, and upserts it under GenerateKey with a new Guid.
    ''' </summary>
    Public Shared Sub Refresh(anoLetivo As Integer)

        Dim model As New MapaGestaoTurmaProfissional(anoLetivo)
        Dim bdIdent = SQL.GetBdName([Shared].BdItem.GALMELIO_IDENT) & "."
        Dim bdProfi = SQL.GetBdName([Shared].BdItem.GALMELIO_PROFISSIONAL) & "."

        ' The Turma label is "(" + (Fk_Ano − 4) + ") " + designation. For example, Fk_Ano 10 and
        ' designation "A" give "(6) A". A NULL grade becomes '' so it matches an entry in
        ' NotasInvalidas.
        Dim select_head As String = "select DISTINCT " & _
                                      bdProfi & DAL.ModuloCurricular.CodigoColumn.QualifiedName & " Modulo , " & bdProfi & _
                                      DAL.LinhaMatriculaModulo.Fk_SituacaoModuloColumn.QualifiedName & " SituacaoModulo , " & bdProfi & _
                                      DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " SituacaoDisciplina , " & bdProfi & _
                                      DAL.LinhaMatriculaModulo.NotaPorEquivalenciaColumn.QualifiedName & " Equivalencia , " & bdProfi & _
                                      DAL.ComponenteFormacao.DesignacaoColumn.QualifiedName & " Componente , " & bdProfi & _
                                      DAL.Disciplina.SiglaColumn.QualifiedName & "  Disciplina , " & bdProfi & _
                                      DAL.Curso.NomeColumn.QualifiedName & "  Curriculo , " & bdProfi & _
                                      DAL.Matricula.Fk_AlunoColumn.QualifiedName & "  IDAluno , " & " isnull(" & bdProfi & DAL.LinhaMatriculaModulo.NotaColumn.QualifiedName & ", '') Nota , " & _
                                      " '(' + cast((" & DAL.Turma.Columns.Fk_Ano & " - 4 ) as varchar) + ') ' + isnull(" & bdProfi & DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma " & _
                                      " from  " & DAL.Tables.Matricula & " join " & DAL.Tables.LinhaMatricula & " on " & _
                                      bdProfi & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " join " & _
                                      DAL.Tables.OfertaTurno & " on " & _
                                      bdProfi & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " join " & _
                                      DAL.Tables.OfertaCurricular & " on " & _
                                      bdProfi & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " join " & _
                                      DAL.Tables.DistribuicaoCurricular & " on " & _
                                      bdProfi & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " join " & _
                                      DAL.Tables.MatrizCurricular & " on " & _
                                      bdProfi & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " join " & _
                                      DAL.Tables.Turma & " on " & _
                                      bdProfi & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.Turma.Pk_TurmaColumn.QualifiedName & " join " & _
                                      DAL.Tables.Curso & " on " & _
                                      bdProfi & DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.Curso.Pk_CursoColumn.QualifiedName & " join " & _
                                      DAL.Tables.LinhaMatriculaModulo & " on " & _
                                      bdProfi & DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " join " & _
                                      DAL.Tables.DistribuicaoModulo & " on " & _
                                      bdProfi & DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn.QualifiedName & " join " & _
                                      DAL.Tables.ModuloCurricular & " on " & _
                                      bdProfi & DAL.ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " join " & _
                                      DAL.Tables.Disciplina & " on " & _
                                      bdProfi & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " left join " & DAL.Tables.ComponenteFormacao & " on " & _
                                      bdProfi & DAL.ComponenteFormacao.Pk_ComponenteFormacaoColumn.QualifiedName & " = " & _
                                      bdProfi & DAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.QualifiedName & _
                                      " where  " & _
                                      DAL.Turma.AnoLectivoColumn.QualifiedName & " = " & anoLetivo & " and " & _
                                      bdProfi & DAL.DistribuicaoModulo.CargaHorariaColumn.QualifiedName & " > " & 0
        model.DataGeracao = Now
        model.Dados = New List(Of LinhaMapaTurmaModulo)

        Using data As DataTable = SQL.Q([Shared].BdItem.GALMELIO_PROFISSIONAL, select_head)
            ' Distinct class labels drive the outer loop, and one row filter per label collects
            ' that class's rows.
            Dim addKeys As List(Of String) = data.Distinct(Of String)("Turma")
            Dim addIDs As List(Of Integer) = data.Distinct("IDAluno")
            ' All student names are fetched once, up front, instead of one lookup per row.
            Dim addAlunos As Dictionary(Of Integer, String) = GetNomes(addIDs)

            For Each turma In addKeys
                Dim lineLookup = New LinhaMapaTurmaModulo

                lineLookup.Turma = turma
                ' Doubling single quotes keeps a label containing an apostrophe from breaking the
                ' DataTable filter expression.
                Dim rowsTurma = data.Select("Turma like '{0}'".FormatWith(If(turma, "").Replace("'", "''")))

                For Each nomeDisciplina In (From x As DataRow In rowsTurma Select x("Disciplina")).Distinct

                    Dim tmp As String = nomeDisciplina
                    Dim disciplinaHead = New Disciplina With {.Disciplina = tmp}

                    Dim rowsDisciplina = (From x As DataRow In rowsTurma Where x.Item("Disciplina") = disciplinaHead.Disciplina)

                    For Each row In rowsDisciplina

                        Dim treated_row = row
                        ' Componente and, below, Curso are overwritten on every row, so the last
                        ' row of the discipline decides them.
                        disciplinaHead.Componente = If(row.IsNull("Componente"), Nothing, CStr(row("Componente")))
                        Dim situacao As Object = row("SituacaoDisciplina")
                        lineLookup.Curso = treated_row("Curriculo")
                        ' A module code seen before gets the new grade appended. A new code
                        ' creates the module with this row's grade as its first entry.
                        If disciplinaHead.Modulos.Where(Function(x) x.Modulo = treated_row("Modulo")).Count > 0 Then

                            Dim rsModulo As List(Of Nota) = disciplinaHead.Modulos.FirstOrDefault(Function(x) x.Modulo = treated_row("Modulo")).Notas
                            Dim novaNota As New Nota With {.Nota = treated_row("Nota")}
                            novaNota.Equivalencia = treated_row.Try("Equivalencia", False)
                            novaNota.Aluno = addAlunos.Item(treated_row("IDAluno"))
                            ' A grade is invalid when the discipline situation or the module
                            ' situation is not 1. Situacao keeps the discipline situation when
                            ' that is not 1, and otherwise keeps the module situation. For
                            ' example, discipline 1 and module 3 give invalid with Situacao 3,
                            ' while 1 and 1 give valid with Situacao 1.
                            novaNota.SituacaoInvalida = situacao <> 1 OrElse treated_row.Try("SituacaoModulo", 1) <> 1
                            novaNota.Situacao = If(situacao <> 1, situacao, treated_row.Try("SituacaoModulo", 1))

                            rsModulo.Add(novaNota)
                        Else

                            disciplinaHead.Modulos.Add(New Modulo With {.Modulo = treated_row("Modulo"), _
                                                                       .Notas = {New Nota With {.Aluno = addAlunos.Item(treated_row("IDAluno")),
                                                                                                .Nota = treated_row("Nota"),
                                                                                                .Equivalencia = treated_row.Try("Equivalencia", False),
                                                                                                .SituacaoInvalida = situacao <> 1 OrElse treated_row.Try("SituacaoModulo", 1) <> 1,
                                                                                                .Situacao = If(situacao <> 1, situacao, treated_row.Try("SituacaoModulo", 1))
                                                                                               }}.ToList
                                                                       })

                        End If

                    Next
                    lineLookup.Disciplinas.Add(disciplinaHead)
                Next

                model.Dados.Add(lineLookup)
            Next
            ' A new Guid is passed on every refresh, and the year key is what Load searches by.
            ModelPersister.UpsertWithKeySuplement(Of MapaGestaoTurmaProfissional)(model, Guid.NewGuid, GenerateKey(anoLetivo))
        End Using

    End Sub

    ''' <summary>
    ''' Returns c as a percentage of u with two decimals, using the current culture's separator. For
    ''' example, 3 and 4 give "75.00". A zero u returns "0.00" instead of dividing.
    ''' </summary>
    Public Shared Function Percentagem(c As Integer, u As Integer) As String
        If u = 0 Then Return 0.ToString("0.00")
        Return (c / u * 100).ToString("0.00")
    End Function

    Public Class LinhaMapaTurmaModulo
        Property Turma As String
        Property Curso As String
        Property Disciplinas As New List(Of Disciplina)

        ''' <summary>
        ''' Mean of every numeric grade across all disciplines of the class, formatted with two
        ''' decimals.
        ''' </summary>
        Public Function Media() As String
            Return Average.Mean(Disciplinas.SelectMany(Function(x) x.NotasValidas())).ToString("0.00")
        End Function

    End Class

    Public Class Disciplina
        Property Disciplina As String
        Property Componente As String
        Property Modulos As New List(Of Modulo)

        Public Function Media() As String
            Return Average.Mean(Me.Modulos.SelectMany(Function(x) x.NotasValidas())).ToString("0.00")
        End Function

        ''' <summary>
        ''' Flattens each module's numeric grades into one list for the discipline.
        ''' </summary>
        Public Function NotasValidas() As List(Of Integer)
            Return (From x In Modulos Select v = x.NotasValidas()).SelectMany(Function(y) y).ToList()
        End Function

        ''' <summary>
        ''' Despite the variable names, the result is the numeric grades divided by the assessed
        ''' grades. For example, 6 numeric out of 8 assessed gives "75.00". Either count being zero
        ''' gives "0.00".
        ''' </summary>
        Public Function PercentagemAprovados() As String
            Dim avaliados As Integer = 0
            Dim validos As Integer = 0
            For Each m In Modulos
                avaliados += m.NotasValidas().Count
                validos += m.NotasAvaliados().Count
            Next
            If avaliados = 0 OrElse validos = 0 Then Return "0.00"
            Return (avaliados / validos * 100).ToString("0.00")
        End Function

        ''' <summary>
        ''' Gives the share of assessed grades that are not numeric grades. For example, 8 assessed
        ''' and 6 numeric give (8−6)/8 = "25.00". Equal counts or no assessed grades give "0.00".
        ''' </summary>
        Public Function PercentagemAtraso() As String
            Dim aprovadas As Integer = 0
            Dim reprovadas As Integer = 0
            For Each m In Modulos
                aprovadas += m.NotasValidas().Count
                reprovadas += m.NotasAvaliados().Count
            Next
            If (reprovadas - aprovadas) = 0 Then Return "0.00"
            If reprovadas = 0 Then Return "0.00"
            Return ((reprovadas - aprovadas) / reprovadas * 100).ToString("0.00")
        End Function

        ''' <summary>
        ''' For each grade class from Helpers.GetClassesNotas with Ordem above 0, gives the
        ''' percentage of numeric grades whose value is in its Gama. For example, 3 of 10 grades in
        ''' a range give "30.00". Keys are the class descriptions.
        ''' </summary>
        Public Function PercentagemNotas() As Dictionary(Of String, String)
            Dim notas As List(Of Integer) = Me.NotasValidas()
            Dim nrNotas As Integer = notas.Count
            Dim res As New Dictionary(Of String, String)
            Dim gamas = Helpers.GetClassesNotas()
            For Each g In gamas.Where(Function(c) c.Ordem > 0)

                Dim columnName As String = g.Descricao()
                ' Copying the loop variable gives the lambda its own reference for each class.
                Dim tmp = g
                res(columnName) = Percentagem(notas.Where(Function(x) tmp.Gama.Contains(x)).Count, nrNotas)

            Next
            Return res

        End Function

    End Class

    Partial Public Class Modulo
        Property Modulo As String
        Property Notas As List(Of Nota)

        ''' <summary>
        ''' Creates a new Notas list of cloned grades, so adding to the copy, as PorCurriculo does,
        ''' leaves the source module unchanged.
        ''' </summary>
        Public Function Clone() As Modulo
            Dim notasClone As List(Of Nota) = (From x In Me.Notas Select c = x.Clone()).ToList()

            Dim res As New Modulo

            res.Modulo = Me.Modulo
            res.Notas = notasClone

            Return res

        End Function

        ''' <summary>
        ''' Devolve as notas em avaliação
        ''' </summary>
        Function NotasAvaliados() As List(Of Nota)
            ' A grade with a real value is always kept. A blank or "0" grade is kept only when its
            ' situation is valid, so it counts as assessed but not as passed.
            Dim lst As New List(Of Nota)

            For Each notaAtual In Me.Notas
                If NotasInvalidas.Contains(notaAtual.Nota) Then
                    If Not (notaAtual.SituacaoInvalida) Then
                        lst.Add(notaAtual)
                    End If
                Else
                    lst.Add(notaAtual)
                End If
            Next

            Return lst

        End Function

        ''' <summary>
        ''' Mean of the numeric grades only; blank, "0" and "NF" grades are excluded.
        ''' </summary>
        Function Media() As String
            Return Average.Mean(Me.NotasValidas).ToString("0.00")
        End Function

        ''' <summary>
        ''' True when some grade is outside NotasInvalidas and was not given by equivalence.
        ''' </summary>
        Friend Function ModuloAvalidado() As Boolean
            Return (Me.Notas.Where(Function(x) Not (NotasInvalidas.Contains(x.Nota) OrElse x.Equivalencia)).Count > 0)
        End Function

        ''' <summary>
        ''' Returns numeric grades over assessed grades. For example, 9 of 12 gives "75.00". Modules
        ''' without a real, non-equivalence grade give "0.00".
        ''' </summary>
        Function PercentageAprovados() As String
            If Me.ModuloAvalidado Then
                If Me.NotasAvaliados.Count = 0 Then Return "0.00"
                Return ((Me.NotasValidas.Count / Me.NotasAvaliados.Count) * 100).ToString("0.00")
            Else
                Return "0.00"
            End If

        End Function

        ''' <summary>
        ''' Returns the complement of PercentageAprovados over the same base. For example, 12
        ''' assessed and 9 numeric give (12−9)/12 = "25.00".
        ''' </summary>
        Function PercentageAtraso() As String

            If Me.ModuloAvalidado Then
                If Me.NotasAvaliados.Count = 0 Then Return "0.00"
                Return (((Me.NotasAvaliados.Count - Me.NotasValidas.Count) / Me.NotasAvaliados.Count) * 100).ToString("0.00")
            Else
                Return "0.00"
            End If

        End Function

        ''' <summary>
        ''' Keeps grades outside NotasInvalidas that IsNumeric accepts, so "NF" and other text
        ''' grades are dropped, and converts them with CInt.
        ''' </summary>
        Public Function NotasValidas() As List(Of Integer)
            Return (From x In Me.Notas Where Not (NotasInvalidas.Contains(x.Nota)) And IsNumeric(x.Nota) Select CInt(x.Nota)).ToList
        End Function

    End Class

    Public Class Nota
        Property Aluno As String
        Property Nota As String
        Property Equivalencia As Boolean
        Property SituacaoInvalida As Boolean
        Property Situacao As Integer

        ''' <summary>
        ''' Copies every property into a new Nota, so later edits to the copy do not reach the
        ''' original.
        ''' </summary>
        Public Function Clone() As Nota
            Dim n As New Nota
            n.Aluno = Me.Aluno
            n.Nota = Me.Nota
            n.Equivalencia = Me.Equivalencia
            n.Situacao = Me.Situacao
            n.SituacaoInvalida = Me.SituacaoInvalida
            Return n

        End Function

    End Class

End Class
