' Loads the module grades of every class sharing a class's course offering, flattens them into one
' row per student, discipline and module, and computes per-student averages returned as lists or
' as DataTables. GetAvaliacaoTurmaModulos runs the query and builds a tree of classes,
' disciplines, modules and grade rows. GetLinhasNotaBase flattens that tree. The private helpers
' group the flat rows by Processo and divide each student's summed grades by the number of
' distinct modules, so a missing or non-numeric grade counts as zero. GetDadosMediasAproveitamento
' chains all of this from a class id and returns four named tables built by ToDataTable.
Imports TalroZo.GLOBAL_.DALDTOsProfissional
Imports TalroZo.GLOBAL_.DAL_and_DTOs
Imports TalroZo.DALDTOs
Imports BriteRix
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Statistical
Imports System.Reflection

Namespace GLOBAL_.Profissional

    Public Class ProfissionalMediasAproveitamentoService

        ''' <summary>
        ''' Compared with PkComponenteFormacao by FiltrarDadosCFT, which keeps only the rows of that
        ''' training component for the CFT averages.
        ''' </summary>
        Private Const PkComponenteCFT As Integer = 14
        ''' <summary>
        ''' Rows with this PkDisciplina are dropped by FiltrarDadosSemCFT and also stripped from the
        ''' CFT subset, so they never enter any average computed here.
        ''' </summary>
        Private Const PkDisciplinaCFT As Integer = 323
        ''' <summary>
        ''' Read together with IsNumeric, which already rejects blank strings, so the practical
        ''' extra effect of this list is to reject a literal "0" grade. NotaValida does not consult
        ''' it.
        ''' </summary>
        Private Shared NotasInvalidas() As String = {"", " ", "0"}

#Region "AUXILIARES"

        ''' <summary>
        ''' Flattens the class/discipline/module tree into one LinhaNotaBase per grade. The class
        ''' label is not copied, so rows from different classes of the same offering later merge by
        ''' Processo. Example: one class with 2 disciplines of 3 modules each, with 20 grades per
        ''' module, gives 120 rows.
        ''' </summary>
        Private Shared Function GetLinhasNotaBase(ByVal linhas As List(Of AvaliacaoTurmaModulos)) As List(Of LinhaNotaBase)
            ' Returns an empty list rather than Nothing, so every public caller can test Count
            ' directly.
            If linhas Is Nothing OrElse linhas.Count = 0 Then Return New List(Of LinhaNotaBase)

            Dim lista = New List(Of LinhaNotaBase)
            For Each tLinha In linhas
                For Each disc In tLinha.Disciplinas
                    For Each modulo In disc.Modulos
                        ' Only Notas is guarded here; Disciplinas and Modulos are iterated as they
                        ' are.
                        If modulo.Notas Is Nothing Then
                            Continue For
                        End If
                        For Each linha In modulo.Notas
                            ' Student, grade and situation fields come from the grade row, the
                            ' discipline identity and component come from the enclosing
                            ' discipline, and Modulo comes from the module's Codigo.
                            Dim novaLinha = New LinhaNotaBase With {
                                .Processo = linha.Processo,
                                .IdAluno = linha.IdAluno,
                                .Aluno = linha.Aluno,
                                .PkDisciplina = disc.PkDisciplina,
                                .AbrevDisciplina = disc.AbrevDisciplina,
                                .NomeDisciplina = disc.NomeDisciplina,
                                .Componente = disc.Componente,
                                .PkComponenteFormacao = disc.PkComponenteFormacao,
                                .Modulo = modulo.Codigo,
                                .Nota = linha.Nota,
                                .Equivalencia = linha.Equivalencia,
                                .SituacaoInvalida = linha.SituacaoInvalida,
                                .Situacao = linha.Situacao,
                                .DataNota = linha.DataNota,
                                .AnoLetivo = linha.AnoLetivo
                            }

                            lista.Add(novaLinha)
                        Next
                    Next
                Next
            Next

            Return lista
        End Function
#End Region

        ''' <summary>
        ''' Builds a table named after T with one column per public property, unwrapping Nullable
        ''' types. A Dictionary(Of String, Double) property is spread into one Double column per key
        ''' instead. Column order follows the order returned by GetProperties, and row values are
        ''' written positionally in that same order.
        ''' </summary>
        Public Shared Function ToDataTable(Of T)(items As List(Of T)) As DataTable
            Dim tb As New DataTable(GetType(T).Name)
            ' With no items, the table is returned before any column is added, so callers get a
            ' table with no schema at all.
            If items Is Nothing OrElse items.Count = 0 Then
                Return tb
            End If

            Dim props As PropertyInfo() = GetType(T).GetProperties()
            Dim valueGetters(props.Length - 1) As Func(Of T, Object)

            ' === NOVO: gerar um getter compilado para cada propriedade ===
            For i As Integer = 0 To props.Length - 1
                Dim p As PropertyInfo = props(i)

                ' cria expressão (obj) => (object)obj.PropertyName
                Dim param = System.Linq.Expressions.Expression.Parameter(GetType(T))
                Dim propAccess = System.Linq.Expressions.Expression.Property(param, p)
                ' converte o retorno para object (importante para value types)
                Dim castToObject = System.Linq.Expressions.Expression.Convert(propAccess, GetType(Object))
                Dim lambda = System.Linq.Expressions.Expression.Lambda(Of Func(Of T, Object))(castToObject, param)

                valueGetters(i) = lambda.Compile()
            Next

            ' Marks the dictionary property that is expanded into key columns. The value -1 means
            ' T has none, so the row loop never takes the expansion branch.
            Dim dicIndex As Integer = -1
            Dim totalDicionarios As Integer = 0
            Dim nomesChaves As New List(Of String)

            For i As Integer = 0 To props.Length - 1
                Dim tipo = props(i).PropertyType
                ' DataColumn cannot hold a Nullable(Of X) type, so the column uses X, and a
                ' Nothing value becomes DBNull below.
                Dim coreType = Nullable.GetUnderlyingType(tipo)
                If coreType Is Nothing Then coreType = tipo

                If tipo Is GetType(Dictionary(Of String, Double)) Then
                    dicIndex = i
                    ' descobrir chaves a partir do primeiro item válido:
                    Dim dicEx As Dictionary(Of String, Double) = TryCast(props(i).GetValue(items(0)), Dictionary(Of String, Double))
                    If dicEx IsNot Nothing Then
                        For Each chave In dicEx.Keys
                            tb.Columns.Add(chave, GetType(Double))
                            totalDicionarios += 1
                            nomesChaves.Add(chave)
                        Next
                    End If
                Else
                    tb.Columns.Add(props(i).Name, coreType)
                End If
            Next

            ' Each row array is sized to the final column count, so the positional fill below must
            ' produce exactly that many values.
            Dim totalColunas As Integer = tb.Columns.Count

            ' BeginLoadData suspends notifications, index upkeep and constraints during the bulk
            ' add. The Finally block restores them even if a row fails.
            tb.BeginLoadData()
            Try
                For Each item As T In items
                    ' idx walks the columns in the order they were created: scalar properties one
                    ' at a time, and the dictionary as its key list from nomesChaves.
                    Dim linha(totalColunas - 1) As Object
                    Dim idx As Integer = 0
                    For j As Integer = 0 To props.Length - 1
                        If j = dicIndex Then
                            Dim dic As Dictionary(Of String, Double) = TryCast(props(j).GetValue(item), Dictionary(Of String, Double))
                            For Each chave In nomesChaves
                                ' A missing key, a Nothing dictionary or a NaN value all become
                                ' DBNull. Example: a student with no rows in a discipline gets NaN
                                ' from GetMediasPorDisciplina, which shows here as an empty cell
                                ' rather than 0.
                                linha(idx) = If(dic IsNot Nothing AndAlso dic.ContainsKey(chave) AndAlso Not Double.IsNaN(dic(chave)), dic(chave), DBNull.Value)
                                idx += 1
                            Next
                        Else
                            ' A property returning Nothing is stored as DBNull, matching the
                            ' unwrapped Nullable column types.
                            linha(idx) = If(props(j).GetValue(item), DBNull.Value)
                            idx += 1
                        End If
                    Next
                    tb.Rows.Add(linha)
                Next
            Finally
                tb.EndLoadData()
            End Try

            Return tb
        End Function

        ''' <summary>
        ''' Returns the usable grades of one module as integers. When idsAlunos is Nothing or empty,
        ''' every student is kept. Otherwise only rows whose IdAluno is in the list are kept.
        ''' </summary>
        Public Shared Function NotasValidasModulo(modulo As ModuloAproveitamento, Optional idsAlunos As List(Of Integer) = Nothing) As List(Of Integer)
            If modulo Is Nothing OrElse modulo.Notas Is Nothing Then Return New List(Of Integer)
            Dim notas As List(Of LinhaNotaBase) = modulo.Notas
            If idsAlunos IsNot Nothing AndAlso idsAlunos.Any Then
                notas = notas.Where(Function(x) idsAlunos.Contains(x.IdAluno)).ToList
            End If
            ' Rejects entries in NotasInvalidas and non-numeric text before CInt. CInt rounds
            ' halves to even, so "13.5" becomes 14 and "12.5" becomes 12.
            Return notas.
                Where(Function(x) Not NotasInvalidas.Contains(x.Nota) AndAlso IsNumeric(x.Nota)).
                Select(Function(x) CInt(x.Nota)).
                ToList
        End Function

        ''' <summary>
        ''' Concatenates the usable grades of all the discipline's modules. Invalid grades are left
        ''' out rather than counted as zero, unlike MediaComZeros.
        ''' </summary>
        Public Shared Function NotasValidasDisciplina(disc As DisciplinaModulos) As List(Of Integer)
            If disc Is Nothing OrElse disc.Modulos Is Nothing Then Return New List(Of Integer)
            Return disc.Modulos.
                SelectMany(Function(m) NotasValidasModulo(m)).
                ToList
        End Function

        ''' <summary>
        ''' Averages only the usable grades, so a missing grade does not lower this result. The
        ''' "0.00" format uses the current culture's decimal separator.
        ''' </summary>
        Public Shared Function MediaDisciplina(disc As DisciplinaModulos) As String
            Return Average.Mean(NotasValidasDisciplina(disc)).ToString("0.00")
        End Function

        ''' <summary>
        ''' Accepts any numeric text, including "0", because NotasInvalidas is not checked here.
        ''' </summary>
        Private Shared Function NotaValida(nota As String) As Boolean
            If String.IsNullOrWhiteSpace(nota) Then Return False
            Return IsNumeric(nota)
        End Function

        ''' <summary>
        ''' Anything that is not numeric is turned into 0, so blank or text grades still count in a
        ''' sum and pull the average down. CDbl parses using the current culture.
        ''' </summary>
        Private Shared Function NotaParaDouble(nota As String) As Double
            If NotaValida(nota) Then
                Return CDbl(nota)
            End If
            Return 0D
        End Function

        ''' <summary>
        ''' Divides by the number of modules, not by the number of grades, so absent grades count as
        ''' zero. Example: grades 15 and 12 with 3 modules gives 27 / 3 = 9.00. A module count of
        ''' zero or less returns 0 instead of dividing by zero. Math.Round rounds halves to even.
        ''' </summary>
        Private Shared Function MediaComZeros(notas As IEnumerable(Of Double), totalModulos As Integer) As Double
            If notas Is Nothing OrElse totalModulos <= 0 Then Return 0D
            Return Math.Round(notas.Sum() / totalModulos, 2)
        End Function

        ''' <summary>
        ''' Builds one entry per distinct Processo, in order of first appearance, taking the name
        ''' from that Processo's first row. Id holds the Processo value, which the other helpers use
        ''' to select that student's rows.
        ''' </summary>
        Private Shared Function ObterAlunos(dados As List(Of LinhaNotaBase)) As List(Of DadosAlunoSimples)
            If dados Is Nothing OrElse dados.Count = 0 Then Return New List(Of DadosAlunoSimples)

            Return dados.
                GroupBy(Function(x) x.Processo).
                Select(Function(g)
                           Dim aluno As New DadosAlunoSimples With {
                               .Id = g.Key,
                               .Nome = g.First.Aluno
                           }
                           Return aluno
                       End Function).
                ToList()
        End Function

        ''' <summary>
        ''' Returns every row of the student, with non-numeric grades as 0, ready for MediaComZeros.
        ''' </summary>
        Private Shared Function NotasDoAluno(dados As List(Of LinhaNotaBase), processo As String) As List(Of Double)
            If dados Is Nothing OrElse dados.Count = 0 OrElse String.IsNullOrWhiteSpace(processo) Then
                Return New List(Of Double)
            End If

            Return dados.
                Where(Function(x) x.Processo = processo).
                Select(Function(x) NotaParaDouble(x.Nota)).
                ToList()
        End Function

        ''' <summary>
        ''' Same as NotasDoAluno, but grouped by PkDisciplina. A discipline in which the student has
        ''' no rows is simply absent from the dictionary.
        ''' </summary>
        Private Shared Function NotasDoAlunoPorDisciplina(dados As List(Of LinhaNotaBase), processo As String) As Dictionary(Of Integer, List(Of Double))
            If dados Is Nothing OrElse dados.Count = 0 OrElse String.IsNullOrWhiteSpace(processo) Then
                Return New Dictionary(Of Integer, List(Of Double))
            End If

            Return dados.
                Where(Function(x) x.Processo = processo).
                GroupBy(Function(x) x.PkDisciplina).
                ToDictionary(Function(g) g.Key,
                             Function(g) g.Select(Function(x) NotaParaDouble(x.Nota)).ToList())
        End Function

        ''' <summary>
        ''' Counts distinct (PkDisciplina, Modulo) pairs across all students. The Key fields give
        ''' the anonymous type value equality. Example: discipline A with modules 1, 2 and 3 and
        ''' discipline B with modules 1 and 2 gives 5, even for a student graded in only 2 of them.
        ''' </summary>
        Private Shared Function TotalModulosCurso(dados As List(Of LinhaNotaBase)) As Integer
            If dados Is Nothing OrElse dados.Count = 0 Then Return 0
            Return dados.GroupBy(Function(x) New With {Key .PkDisciplina = x.PkDisciplina, Key .Modulo = x.Modulo}).Count()
        End Function

        ''' <summary>
        ''' For each discipline, counts the distinct module codes seen across all students. This is
        ''' the divisor for that discipline's averages.
        ''' </summary>
        Private Shared Function TotalModulosPorDisciplina(dados As List(Of LinhaNotaBase)) As Dictionary(Of Integer, Integer)
            If dados Is Nothing OrElse dados.Count = 0 Then Return New Dictionary(Of Integer, Integer)()

            Return dados.
                GroupBy(Function(x) x.PkDisciplina).
                ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(x) x.Modulo).Distinct().Count())
        End Function
        ''' <summary>
        ''' Selects by training component, not by discipline, so it keeps every discipline of that
        ''' component.
        ''' </summary>
        Private Shared Function FiltrarDadosCFT(dados As List(Of LinhaNotaBase)) As List(Of LinhaNotaBase)
            Return dados.Where(Function(x) x.PkComponenteFormacao = PkComponenteCFT).ToList()
        End Function

        ''' <summary>
        ''' Excludes only the single PkDisciplinaCFT discipline. Other disciplines of the CFT
        ''' component stay in the general averages.
        ''' </summary>
        Private Shared Function FiltrarDadosSemCFT(dados As List(Of LinhaNotaBase)) As List(Of LinhaNotaBase)
            Return dados.Where(Function(x) x.PkDisciplina <> PkDisciplinaCFT).ToList()
        End Function

        ''' <summary>
        ''' Computes one course-wide average per student against the total module count of dados,
        ''' then sorts from highest to lowest. OrderByDescending is stable, so tied students keep
        ''' their original order.
        ''' </summary>
        Private Shared Function GetMediasAproveitamento(dados As List(Of LinhaNotaBase), alunos As List(Of DadosAlunoSimples)) As List(Of MediaAluno)
            Dim totalModulosDoCurso As Integer = TotalModulosCurso(dados)

            Dim medias As IEnumerable(Of MediaAluno) = alunos.Select(Function(a)
                                                                         Dim notasAluno As List(Of Double) = NotasDoAluno(dados, a.Id)

                                                                         Return New MediaAluno With {
                                                                             .Nome = a.Nome,
                                                                             .Media = MediaComZeros(notasAluno, totalModulosDoCurso)
                                                                         }
                                                                     End Function)

            Return medias.OrderByDescending(Function(x) x.Media).ToList()
        End Function

        ''' <summary>
        ''' Gives each student a dictionary from discipline display name to average. Every student
        ''' gets the same set of keys, which ToDataTable relies on when it reads the columns from
        ''' the first item.
        ''' </summary>
        Private Shared Function GetMediasPorDisciplina(dados As List(Of LinhaNotaBase), alunos As List(Of DadosAlunoSimples)) As List(Of MediaAlunoDisciplina)
            Dim totaisModulos = TotalModulosPorDisciplina(dados)
            Dim nomeDisciplina = dados.
                GroupBy(Function(x) x.PkDisciplina).
                ToDictionary(
                    Function(g) g.Key,
                    Function(g)
                        Dim nome = g.First.NomeDisciplina
                        ' A blank full name falls back to the abbreviation, so the column header
                        ' is never empty when an abbreviation exists.
                        If String.IsNullOrWhiteSpace(nome) Then
                            nome = g.First.AbrevDisciplina
                        End If
                        Return nome
                    End Function
                )

            Return alunos.
                Select(Function(a)
                           Dim notasAluno = NotasDoAlunoPorDisciplina(dados, a.Id)
                           Dim medias As New Dictionary(Of String, Double)()
                           For Each kvp In nomeDisciplina
                               Dim pkd = kvp.Key
                               Dim nome = kvp.Value
                               ' A student with no rows in the discipline gets NaN, shown as blank
                               ' in the table. A student whose rows are all invalid gets 0.
                               If notasAluno.ContainsKey(pkd) Then
                                   ' totaisModulos is built from the same dados as notasAluno, so
                                   ' the key is present whenever this branch runs. The 0 fallback
                                   ' would make MediaComZeros return 0.
                                   medias(nome) = MediaComZeros(notasAluno(pkd), If(totaisModulos.ContainsKey(pkd), totaisModulos(pkd), 0))
                               Else
                                   medias(nome) = Double.NaN
                               End If
                           Next
                           Return New MediaAlunoDisciplina() With {
                               .Nome = a.Nome,
                               .Medias = medias
                           }
                       End Function).
                ToList()
        End Function

        ''' <summary>
        ''' Averages each student over the CFT component only, with the divisor being the number of
        ''' modules in that subset. Returns an empty list when no CFT rows remain.
        ''' </summary>
        Private Shared Function GetMediaCFT(dados As List(Of LinhaNotaBase), alunos As List(Of DadosAlunoSimples)) As List(Of MediaCFT)
            ' Restringir às notas do CFT e modulos correspondentes para calcular o total de modulos
            Dim notasCFT As List(Of LinhaNotaBase) = FiltrarDadosCFT(dados).Where(Function(x) x.PkDisciplina <> PkDisciplinaCFT).ToList

            If notasCFT.Count = 0 Then Return New List(Of MediaCFT)
            Dim totalModulosCFT As Integer = TotalModulosCurso(notasCFT)

            Return alunos.
                Select(Function(a)
                           ' Students come from the full data set, so a student without CFT rows
                           ' still appears with CFT = 0.
                           Dim notasAluno As List(Of Double) = NotasDoAluno(notasCFT, a.Id)
                           Return New MediaCFT With {
                               .Nome = a.Nome,
                               .CFT = MediaComZeros(notasAluno, totalModulosCFT)
                           }
                       End Function).ToList
        End Function

        ''' <summary>
        ''' Reuses the per-discipline averaging on the CFT subset, so the columns are the
        ''' component's disciplines minus PkDisciplinaCFT.
        ''' </summary>
        Private Shared Function GetMediasCFTPorDisciplina(dados As List(Of LinhaNotaBase), alunos As List(Of DadosAlunoSimples)) As List(Of MediaAlunoDisciplina)
            Dim notasCFT As List(Of LinhaNotaBase) = FiltrarDadosCFT(dados).Where(Function(x) x.PkDisciplina <> PkDisciplinaCFT).ToList()
            If notasCFT.Count = 0 Then Return New List(Of MediaAlunoDisciplina)()

            Return GetMediasPorDisciplina(notasCFT, alunos)
        End Function

        ''' <summary>
        ''' The student list comes from all rows, including the excluded discipline. A student who
        ''' only has such rows still appears, with an average of 0.
        ''' </summary>
        Public Shared Function GetMediasAproveitamento(lAvaliacao As List(Of AvaliacaoTurmaModulos)) As List(Of MediaAluno)
            Dim notas = GetLinhasNotaBase(lAvaliacao)
            If notas Is Nothing OrElse notas.Count = 0 Then Return New List(Of MediaAluno)


            Dim sem_cft = FiltrarDadosSemCFT(notas)

            Dim alunos = ObterAlunos(notas)
            Return GetMediasAproveitamento(sem_cft, alunos)
        End Function

        ''' <summary>
        ''' Same student and filter rules as GetMediasAproveitamento, but the result is broken down
        ''' by discipline.
        ''' </summary>
        Public Shared Function GetMediasPorDisciplina(lAvaliacao As List(Of AvaliacaoTurmaModulos)) As List(Of MediaAlunoDisciplina)
            Dim notas = GetLinhasNotaBase(lAvaliacao)
            If notas Is Nothing OrElse notas.Count = 0 Then Return New List(Of MediaAlunoDisciplina)

            Dim sem_cft = FiltrarDadosSemCFT(notas)

            Dim alunos = ObterAlunos(notas)
            Return GetMediasPorDisciplina(sem_cft, alunos)
        End Function

        ''' <summary>
        ''' Passes the unfiltered rows, because the private GetMediaCFT applies its own CFT filter
        ''' and exclusion.
        ''' </summary>
        Public Shared Function GetMediaCFT(lAvaliacao As List(Of AvaliacaoTurmaModulos)) As List(Of MediaCFT)
            Dim notas = GetLinhasNotaBase(lAvaliacao)
            If notas Is Nothing OrElse notas.Count = 0 Then Return New List(Of MediaCFT)

            Dim alunos = ObterAlunos(notas)
            Return GetMediaCFT(notas, alunos)
        End Function

        ''' <summary>
        ''' Fetches and flattens the grades once, then derives the four tables from the same rows
        ''' and student list. Returns an empty dictionary when no grade rows exist. A CFT table can
        ''' have no columns when ToDataTable receives an empty list.
        ''' </summary>
        Public Shared Function GetDadosMediasAproveitamento(idTurma As Integer) As Dictionary(Of String, DataTable)
            Dim dts As New Dictionary(Of String, DataTable)
            Dim notas As List(Of LinhaNotaBase) = GetLinhasNotaBase(GetAvaliacaoTurmaModulos(idTurma))
            If notas Is Nothing OrElse notas.Count = 0 Then Return dts

            Dim alunos = ObterAlunos(notas)
            Dim sem_cft = FiltrarDadosSemCFT(notas)

            dts("Médias por Aproveitamento") = ToDataTable(GetMediasAproveitamento(sem_cft, alunos))
            dts("Médias por Disciplina") = ToDataTable(GetMediasPorDisciplina(sem_cft, alunos))
            dts("Médias por CFT") = ToDataTable(GetMediaCFT(notas, alunos))
            dts("Médias CFT por Disciplina") = ToDataTable(GetMediasCFTPorDisciplina(notas, alunos))

            notas = Nothing
            alunos = Nothing
            Return dts
        End Function

        ''' <summary>
        ''' Resolves the class's course offering number, then loads grades for every class with that
        ''' number. An offering number of 0 returns an empty list without querying. Classes left
        ''' with no usable grade are removed at the end.
        ''' </summary>
        Public Shared Function GetAvaliacaoTurmaModulos(idTurma As Integer) As List(Of AvaliacaoTurmaModulos)
            Dim lAvaliacao As New List(Of AvaliacaoTurmaModulos)
            Dim numeroOfertaCurso As Integer = New ProfissionalCursoService().GetNumeroOfertaCurso(idTurma)
            If numeroOfertaCurso = 0 Then Return lAvaliacao

            ' Keeps only modules with a positive workload and a grade date. A null grade is
            ' returned as an empty string. The Turma label concatenates a computed year value in
            ' parentheses with the designation, and rows are later grouped by this label string.
            ' The offering number is passed as a parameter.
            Dim query As String = "select DISTINCT " & DAL.ModuloCurricular.CodigoColumn.QualifiedName & " Modulo , " & DAL.LinhaMatriculaModulo.Fk_SituacaoModuloColumn.QualifiedName & " SituacaoModulo , " & DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " SituacaoDisciplina , " & DAL.LinhaMatriculaModulo.NotaPorEquivalenciaColumn.QualifiedName & " Equivalencia , " & DAL.ComponenteFormacao.DesignacaoColumn.QualifiedName & " Componente , " & DAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.QualifiedName & "  IDComponenteFormacao , " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & "  IDDisciplina , " & DAL.Disciplina.SiglaColumn.QualifiedName & "  SiglaDisciplina , " & DAL.Disciplina.NomeExtensoColumn.QualifiedName & " NomeDisciplina , " & DAL.Curso.NomeColumn.QualifiedName & "  Curriculo , " & DAL.Matricula.Fk_AlunoColumn.QualifiedName & "  IDAluno ,  isnull(" & DAL.LinhaMatriculaModulo.NotaColumn.QualifiedName & ", '') Nota ,  '(' + cast((" & DAL.Turma.Columns.Fk_Ano & " - 4 ) as varchar) + ') ' + isnull(" & DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma, " & DAL.Turma.Pk_TurmaColumn.QualifiedName & " IdTurma" &
                                " from  " & DAL.Tables.Matricula &
                                " join " & DAL.Tables.LinhaMatricula & " on " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName &
                                " join " & DAL.Tables.OfertaTurno & " on " & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName &
                                " join " & DAL.Tables.OfertaCurricular & " on " & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName &
                                " join " & DAL.Tables.DistribuicaoCurricular & " on " & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName &
                                " join " & DAL.Tables.MatrizCurricular & " on " & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName &
                                " join " & DAL.Tables.Turma & " on " & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DAL.Turma.Pk_TurmaColumn.QualifiedName &
                                " join " & DAL.Tables.Curso & " on " & DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & DAL.Curso.Pk_CursoColumn.QualifiedName &
                                " join " & DAL.Tables.LinhaMatriculaModulo & " on " & DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn.QualifiedName & " = " & DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName &
                                " join " & DAL.Tables.DistribuicaoModulo & " on " & DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " = " & DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn.QualifiedName &
                                " join " & DAL.Tables.ModuloCurricular & " on " & DAL.ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " = " & DAL.DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName &
                                " join " & DAL.Tables.Disciplina & " on " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " = " & DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName &
                                " left join " & DAL.Tables.ComponenteFormacao & " on " & DAL.ComponenteFormacao.Pk_ComponenteFormacaoColumn.QualifiedName & " = " & DAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.QualifiedName &
                                " where " & DAL.DistribuicaoModulo.CargaHorariaColumn.QualifiedName & " > 0" &
                                " and " & DAL.LinhaMatriculaModulo.DataNotaColumn.QualifiedName & " is not null " &
                                " and " & DAL.Turma.NumeroOfertaCursoColumn.QualifiedName & " = @numeroOfertaCurso "

            ' The Using block disposes the DataTable once the tree is built, because everything
            ' needed is copied into the DTOs inside the loop.
            Using dt As DataTable = SQL.Q(BdItem.Galmelio, query, SQL.Parameter("@numeroOfertaCurso", numeroOfertaCurso))

                Dim Turmas As List(Of String) = dt.Distinct(Of String)("Turma")
                Dim alunos As List(Of Integer) = dt.Distinct("IDAluno")

                'Obter dados de aluno
                Dim dicAlunos As Dictionary(Of Integer, DTOAlunoIdentSimples) = New AlunoService().GetIdentificacoesSimples(alunos).
                GroupBy(Function(x) x.IdAluno).
                ToDictionary(Function(x) x.Key, Function(z) z.First)

                ' Builds one AvaliacaoTurmaModulos per distinct class label, using only the rows
                ' of that label.
                For Each turma In Turmas
                    Dim dr = (From x In dt
                              Where x.Try("Turma") = turma
                              Select x).ToList

                    '1 nova turma
                    Dim avalTurmaModulos As New AvaliacaoTurmaModulos
                    avalTurmaModulos.Turma = turma
                    ' The course name is taken from the class's first row.
                    avalTurmaModulos.Curso = dr.First.Try("Curriculo")
                    '2 siglas disciplinas
                    For Each sigla In dr.Select(Function(x) x.Try("SiglaDisciplina")).Distinct

                        Dim avalTDmodulos As DisciplinaModulos

                        Dim d = dr.First(Function(x) x.Try("SiglaDisciplina") = sigla)
                        Dim nome As String = d.Try("NomeDisciplina")
                        If String.IsNullOrWhiteSpace(nome) Then
                            nome = sigla
                        End If
                        avalTDmodulos = New DisciplinaModulos() With {
                        .PkDisciplina = d.Try("IDDisciplina", 0),
                        .AbrevDisciplina = sigla,
                        .NomeDisciplina = nome,
                        .Componente = d.Try("Componente"),
                        .PkComponenteFormacao = d.Try("IDComponenteFormacao", 0)
                        }

                        ' Rows of students without an identity record are skipped, so their grades
                        ' never reach any average.
                        For Each row In dr.Where(Function(x) x.Try("SiglaDisciplina") = avalTDmodulos.AbrevDisciplina)
                            Dim modulo As Integer = 0
                            Dim nomeModulo As String = ""
                            Dim IDAluno = row.Try("IDAluno", 0)
                            If dicAlunos.ContainsKey(IDAluno) = False Then
                                Continue For
                            End If
                            ' Despite their names, modulo receives the student's Processo and
                            ' nomeModulo the student's name.
                            modulo = dicAlunos(IDAluno).Processo
                            nomeModulo = dicAlunos(IDAluno).Nome

                            Dim situacao As Integer = row.Try("SituacaoDisciplina", 0)
                            ' SituacaoInvalida is True when the discipline situation is not
                            ' Aprovado, or when the module situation is not Concluido. A missing
                            ' module situation defaults to Concluido. Situacao holds the
                            ' discipline situation when it is not Aprovado, and the module
                            ' situation otherwise.
                            Dim LinMatMod As New LinhaNotaBase() With
                                {
                                        .Processo = modulo,
                                        .IdAluno = IDAluno,
                                        .Aluno = nomeModulo,
                                        .Nota = row.Try("Nota"),
                                        .Equivalencia = row.Try(Of Boolean)("Equivalencia", False),
                                        .SituacaoInvalida = If(situacao <> DTOLinhaMatricula.TodasSituacoesDisciplina.Aprovado OrElse row.Try("SituacaoModulo", DTOLinhaMatriculaModulo.TodasSituacoes.Concluido) <> DTOLinhaMatriculaModulo.TodasSituacoes.Concluido, True, False),
                                        .Situacao = If(situacao <> DTOLinhaMatricula.TodasSituacoesDisciplina.Aprovado, situacao, row.Try("SituacaoModulo", DTOLinhaMatriculaModulo.TodasSituacoes.Concluido))
                                    }

                            'Inclui modulo disciplina/módulo completo
                            Dim avalDisciplinaModulo = avalTDmodulos.Modulos.FirstOrDefault(Function(x) x.Codigo = row.Try("Modulo"))
                            ' The first row with a given module code creates the module, and later
                            ' rows with that code append to its grade list.
                            If Not avalDisciplinaModulo Is Nothing Then
                                avalDisciplinaModulo.Notas.Add(LinMatMod)
                            Else
                                avalTDmodulos.Modulos.Add(
                            New ModuloAproveitamento() With {
                               .Codigo = row.Try("Modulo"),
                                .Notas = New List(Of LinhaNotaBase)() From {
                                    LinMatMod
                                }
                            })
                            End If
                        Next
                        avalTurmaModulos.Disciplinas.Add(avalTDmodulos)
                    Next

                    'Incluir turma completo
                    lAvaliacao.Add(avalTurmaModulos)

                Next
            End Using

            'retirar turmas/disciplinas/módulos sem notas
            lAvaliacao.RemoveAll(
                Function(x)
                    ' Only whole classes are removed. A class stays if any module in any of its
                    ' disciplines has at least one grade that is numeric and not in
                    ' NotasInvalidas. Empty disciplines and modules inside a kept class remain.
                    Return x.Disciplinas Is Nothing OrElse
                    Not x.Disciplinas.Any(
                        Function(d)
                            Return d.Modulos IsNot Nothing AndAlso
                            d.Modulos.Any(
                                Function(m)
                                    Return m.Notas IsNot Nothing AndAlso
                                    m.Notas.Any(
                                        Function(n)
                                            Return Not NotasInvalidas.Contains(n.Nota) AndAlso IsNumeric(n.Nota)
                                        End Function
                                    )
                                End Function
                            )
                        End Function
                    )
                End Function
            )
            Return lAvaliacao
        End Function

    End Class

End Namespace
