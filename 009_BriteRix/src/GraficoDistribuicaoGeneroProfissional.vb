' Builds and caches, for each school year, a count of enrolled students by sex and enrolment
' situation for each class, and for each course. The shared Refresh runs one SQL query across the
' student and professional databases and groups the rows by class label. It tallies male and
' female counts per situation label and stores the result through ModelPersister under a key built
' from the year. Load reads that stored model and, when none exists, runs Refresh and reads it
' back. PorTurma and PorCurriculo present the stored rows sorted by class or summed per course,
' and GeneroPorCursoTurma turns tallies into counts and percentages for a chosen set of situation
' labels.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Public Class GraficoDistribuicaoGeneroProfissional


    ''' <summary>
    ''' Set to the current time by Refresh, so it records when the stored counts were computed.
    ''' </summary>
    Public Property DataGeracao As Date

    Public Property AnoLetivo As Integer

    ''' <summary>
    ''' Refresh adds one entry here for each distinct class label the query returns.
    ''' </summary>
    Public Property Dados As New List(Of GeneroPorCursoTurma)

    ''' <summary>
    ''' Read once, when the type is first used, from the default connection string of the provider
    ''' registered as SubSonicProvider.
    ''' </summary>
    Private Shared cnnProfissional As String = SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString


    ''' <summary>
    ''' Private, so outside code gets instances through Load rather than by construction.
    ''' </summary>
    Private Sub New(anoLetivo As Integer)
        Me.AnoLetivo = anoLetivo
    End Sub

    Public Shared Function Load(anoLetivo As Integer) As GraficoDistribuicaoGeneroProfissional
        ' Takes the value of the first model stored under this year's key, or Nothing when none is
        ' stored.
        Dim model = ModelPersister.GetModels(Of GraficoDistribuicaoGeneroProfissional)(GenerateKey(anoLetivo)).FirstOrDefault.Value
        If model Is Nothing Then
            model = New GraficoDistribuicaoGeneroProfissional(anoLetivo)
            ' The instance Refresh builds and stores a separate object rather than filling this
            ' one, so the stored model is read back by key below instead of returning this
            ' instance.
            model.Refresh()
            model = ModelPersister.GetModels(Of GraficoDistribuicaoGeneroProfissional)(GenerateKey(anoLetivo)).FirstOrDefault.Value
        End If
        Return model
    End Function

    Public Sub Refresh()
        Refresh(Me.AnoLetivo)
    End Sub


    Private Shared Function GenerateKey(anoLetivo As Integer) As String
        ' For year 2023 the key is the class's full type name followed by "#2023", so each year is
        ' stored under its own key.
        Return GetType(GraficoDistribuicaoGeneroProfissional).FullName & "#" & anoLetivo
    End Function


    Public Function PorTurma() As List(Of GeneroPorCursoTurma)
        ' Labels begin with "(n) ", so the string sort groups classes by that prefix, and "(10)"
        ' sorts before "(9)".
        Return Me.Dados.OrderBy(Function(x) x.Turma).ToList
    End Function

    Public Function PorCurriculo() As List(Of GeneroPorCursoTurma)
        ' Builds one aggregated entry per course. Turma is left unset on these entries.
        Dim cursos As IEnumerable(Of String) = Me.Dados.Select(Function(x) x.Curso).Distinct
        Dim lista As New List(Of GeneroPorCursoTurma)
        For Each curso In cursos
            Dim item As New GeneroPorCursoTurma
            item.Curso = curso
            ' Sums counts per situation label across all classes of the course. For example, "AM"
            ' with 3 M and 2 F in one class and 1 M and 4 F in another gives 4 M and 6 F.
            For Each model In Me.Dados.Clone.Where(Function(x) x.Curso = item.Curso)
                For Each situacao In model.Contagens
                    Dim current = item.Contagens.FirstOrDefault(Function(x) x.Situacao = situacao.Situacao)
                    If current Is Nothing Then
                        current = New GeneroPorCursoTurma.ContagensPorGeneroSituacao
                        current.Situacao = situacao.Situacao
                        current.Masculino = situacao.Masculino
                        current.Feminino = situacao.Feminino
                        item.Contagens.Add(current)
                    Else
                        current.Masculino += situacao.Masculino
                        current.Feminino += situacao.Feminino
                    End If
                Next
            Next
            lista.Add(item)
        Next
        Return lista
    End Function

    Public Shared Sub Refresh(anoLetivo As Integer)
        Dim grafico As New GraficoDistribuicaoGeneroProfissional(anoLetivo)


        Dim _bdalunos As String = MilaLia.Core.SQL.GetBdName([Shared].BdItem.AlunosGeral) & "."
        Dim _bdprofissional As String = MilaLia.Core.SQL.GetBdName([Shared].BdItem.Profissional) & "."
        ' The group by includes the student id, so a student yields one row per sex, situation,
        ' course and class combination. Repeated enrolment lines with the same values count once.
        ' The class label is "(Fk_Ano minus 4) " plus the designation, so year 14 and "A" give
        ' "(10) A". Rows with situation 5 are filtered out.
        Dim query = "select " & _bdalunos & DALIDENT.IdentAluno.SexoColumn.QualifiedName & " Sexo , " & _
                        _bdalunos & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " IDAluno , " & _
                        _bdprofissional & DAL.Curso.NomeColumn.QualifiedName & "  Curriculo , " & _
                        _bdprofissional & DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " IDSituacao , " & _
                        "'(' + cast((" & DAL.Turma.Columns.Fk_Ano & " - 4 ) as varchar) + ') ' + isnull(" & _bdprofissional & DAL.Turma.DesignacaoColumn.QualifiedName & ", '') Turma  " & _
                        "from " & DAL.Tables.Matricula & " join " & DAL.Tables.LinhaMatricula & " on " & _bdprofissional & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & _bdprofissional & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & _
                        " join " & DAL.Tables.OfertaTurno & " on " & _bdprofissional & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & _bdprofissional & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & _
                        " join " & DAL.Tables.OfertaCurricular & " on " & _bdprofissional & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & _bdprofissional & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & _
                        " join " & DAL.Tables.DistribuicaoCurricular & " on " & _bdprofissional & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & _bdprofissional & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & _
                        " join " & DAL.Tables.MatrizCurricular & " on " & _bdprofissional & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & _bdprofissional & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & _
                        " join " & DAL.Tables.Turma & " on " & _bdprofissional & DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & _bdprofissional & DAL.Turma.Pk_TurmaColumn.QualifiedName & _
                        " join " & DAL.Tables.Curso & " on " & _bdprofissional & DAL.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & _bdprofissional & DAL.Curso.Pk_CursoColumn.QualifiedName & _
                        " join " & _bdalunos & "dbo." & DALIDENT.Tables.IdentAluno & " on " & _bdalunos & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " = " & _bdprofissional & DAL.Matricula.Fk_AlunoColumn.QualifiedName & _
                        " where " & DAL.Turma.AnoLectivoColumn.QualifiedName & " = " & anoLetivo & " and " & DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <>  5 " & _
                        " group by " & _bdalunos & DALIDENT.IdentAluno.SexoColumn.QualifiedName & ", " & DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " , " & _bdprofissional & DAL.Curso.NomeColumn.QualifiedName & ", " & _bdprofissional & DAL.Turma.Pk_TurmaColumn.QualifiedName & ",  '(' + cast((" & DAL.Turma.Columns.Fk_Ano & " - 4 ) as varchar) + ') ' + isnull(" & _bdprofissional & DAL.Turma.DesignacaoColumn.QualifiedName & ", '') , " & _bdalunos & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName

        grafico.DataGeracao = Now
        grafico.Dados = New List(Of GeneroPorCursoTurma)
        Dim situacoes As Dictionary(Of Integer, String) = HashSituacao()
        Using dataTable = SQL.Q([Shared].BdItem.Profissional, query)
            ' Each distinct class label becomes one GeneroPorCursoTurma.
            For Each turma In dataTable.Distinct(Of String)("Turma")
                Dim item As New GeneroPorCursoTurma
                ' Single quotes are doubled to fit DataTable.Select filter syntax, and a null
                ' label is matched as an empty string.
                For Each row In (From x As DataRow In dataTable.Select("Turma like '{0}'".FormatWith(If(turma, "").Replace("'", "''"))))
                    ' Curso and Turma are overwritten on every row, so the item keeps the values
                    ' from the last row of the class.
                    item.Curso = row.Try(Of String)("Curriculo", "")
                    item.Turma = row.Try(Of String)("Turma", "")

                    Dim current As GeneroPorCursoTurma.ContagensPorGeneroSituacao
                    ' An id missing from the table gives a Nothing situation. Ids 0 and 1 share
                    ' the label "--", so their rows fall into the same tally.
                    Dim situacao = situacoes.Try(CInt(row.Try("IDSituacao")), Nothing)
                    current = item.Contagens.FirstOrDefault(Function(x) x.Situacao = situacao)
                    If current Is Nothing Then
                        current = New GeneroPorCursoTurma.ContagensPorGeneroSituacao
                        current.Situacao = situacao

                        ' Only "M" and "F" are counted. Any other value still creates the
                        ' situation entry, with both counts left at zero.
                        If row.Try("Sexo") = "M" Then
                            current.Masculino += 1
                        End If
                        If row.Try("Sexo") = "F" Then
                            current.Feminino += 1
                        End If

                        item.Contagens.Add(current)

                    Else
                        If row.Try("Sexo") = "M" Then
                            current.Masculino += 1
                        End If
                        If row.Try("Sexo") = "F" Then
                            current.Feminino += 1
                        End If
                    End If


                Next

                grafico.Dados.Add(item)
            Next

            ' Stores the model once, after all classes are built. It gets a new Guid and the
            ' year's key, which Load later looks up.
            ModelPersister.UpsertWithKeySuplement(grafico, Guid.NewGuid(), GenerateKey(anoLetivo))
        End Using
    End Sub

    ''' <summary>
    ''' Maps situation ids to the labels used in Contagens. Because the query excludes id 5, its
    ''' label never appears in data built by Refresh.
    ''' </summary>
    Private Shared Function HashSituacao() As Dictionary(Of Integer, String)
        Dim situacoes As New Dictionary(Of Integer, String)
        situacoes.Add(0, "--")
        situacoes.Add(1, "--")
        situacoes.Add(2, "AM")
        situacoes.Add(3, "TR")
        situacoes.Add(4, "EF")
        situacoes.Add(5, "NF")
        situacoes.Add(6, "MT")
        Return situacoes
    End Function


    Public Class GeneroPorCursoTurma


        Public Property Curso As String
        Public Property Turma As String

        Public Property Contagens As New List(Of ContagensPorGeneroSituacao)

        ''' <summary>
        ''' Percentages use only the situations whose labels are listed. With 3 M and 1 F in those
        ''' situations, this returns 75.00 and PercentagemFeminino returns 25.00, formatted with the
        ''' current culture. A zero total returns zero instead of dividing.
        ''' </summary>
        Public Function PercentagemMasculino(situacaoes As List(Of String)) As String
            Dim total = ContaPorSituacao(situacaoes)
            If total = 0 Then
                Return 0.ToString("0.00")
            End If
            Return ((ContaPorSituacaoGenero("m", situacaoes) / total) * 100).ToString("0.00")
        End Function
        Public Function PercentagemFeminino(situacaoes As List(Of String)) As String
            Dim total = ContaPorSituacao(situacaoes)
            If total = 0 Then
                Return 0.ToString("0.00")
            End If
            Return ((ContaPorSituacaoGenero("f", situacaoes) / total) * 100).ToString("0.00")
        End Function

        Public Function ContaMasculinos(situacoes As List(Of String)) As Integer
            Return ContaPorSituacaoGenero("m", situacoes)
        End Function
        Public Function ContaFemininos(situacoes As List(Of String)) As Integer
            Return ContaPorSituacaoGenero("f", situacoes)
        End Function

        ''' <summary>
        ''' Any genero other than "m", in any case, is counted as female.
        ''' </summary>
        Private Function ContaPorSituacaoGenero(genero As String, situacoes As List(Of String)) As Integer
            If genero.ToLower = "m" Then
                Return (From x In Contagens Where situacoes.Contains(x.Situacao)
                    Select x.Masculino).Sum
            End If
            Return (From x In Contagens Where situacoes.Contains(x.Situacao)
                    Select x.Feminino).Sum
        End Function

        ''' <summary>
        ''' Total of males plus females across the listed situations. PercentagemMasculino and
        ''' PercentagemFeminino use it as the denominator.
        ''' </summary>
        Private Function ContaPorSituacao(situacoes As List(Of String)) As Integer
            Dim total As Integer
            total = (From x In Contagens Where situacoes.Contains(x.Situacao)
                  Select x.Masculino).Sum
            total += (From x In Contagens Where situacoes.Contains(x.Situacao)
                  Select x.Feminino).Sum
            Return total
        End Function


        ''' <summary>
        ''' One tally of male and female students for a single situation label within a class or
        ''' course.
        ''' </summary>
        Public Class ContagensPorGeneroSituacao
            Public Property Situacao As String
            Public Property Masculino As Integer
            Public Property Feminino As Integer
        End Class


    End Class


End Class
