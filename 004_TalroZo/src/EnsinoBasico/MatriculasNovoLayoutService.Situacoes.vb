' Looks up which classes (turmas) students belong to in a school year, and what their enrollments
' look like, in the basic-education database. Results come back as plain data objects. One query
' is raw SQL that runs from enrollment lines through shift and curricular offers to the class, and
' groups class ids by student. Another uses the SubSonic builder with MAX and GROUP BY to get a
' student's enrollments and classes, and DaDTOMatriculaTurma turns each row into a
' DTOMatriculaTurma. The nested classes are simple holders for grades, line situations, enrollment
' situations and enrolled disciplines.
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_


Namespace EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService


        ''' <summary>
        ''' Returns class ids keyed by student id, for the given students in the given school year.
        ''' Students with no matching rows get no key. Example: students [5, 7], where student 5 has
        ''' lines in classes 10 and 11 and student 7 has none, gives {0: [], 5: [10, 11]}.
        ''' </summary>
        Public Function GetPksTurmasAlunosAnoLetivo(LFKAlunos As List(Of Integer), AnoLetivo As Integer) As Dictionary(Of Integer, List(Of Integer))
            Dim result As New Dictionary(Of Integer, List(Of Integer))
            ' Key 0 is always present, even for empty input. Rows whose student column is null
            ' also land here, because Try falls back to 0.
            result.Item(0) = New List(Of Integer)
            ' Returning before the query avoids building an IN clause with nothing in it.
            If LFKAlunos.Count = 0 Then
                Return result
            End If
            ' DISTINCT collapses a student's several enrollment lines in the same class into one
            ' class/student pair. The student column is selected by its bare name because the loop
            ' below reads it by that name.
            Dim Select_ As String = "SELECT DISTINCT " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " "
            Select_ += "FROM " & DALENSINOBASICO.Tables.LinhaMatricula & " INNER JOIN "
            Select_ += DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " INNER JOIN "
            Select_ += DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
            Select_ += DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
            Select_ += DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " "
            ' The school year is passed as a named parameter. The student ids are written into the
            ' SQL text through BuildIN.
            Select_ += "WHERE (" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo ) AND (" & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LFKAlunos, "") & ") "
            ' Runs against the Basico provider connection and returns a table whose rows are read
            ' below.
            Dim q = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, Select_, SQL.Parameter("AnoLetivo", AnoLetivo))
            For Each row As DataRow In q.Rows
                Dim Aluno = row.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                Dim Turma = row.Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
                ' The first class seen for a student creates that student's list. Later rows
                ' append to the same list.
                If Not result.ContainsKey(Aluno) Then
                    result.Item(Aluno) = New List(Of Integer)
                End If
                result.Item(Aluno).Add(Turma)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Holds one grade for an enrollment line in one period. The grade and draft flag are kept
        ''' as strings, as stored.
        ''' </summary>
        Public Class NotaCriterios
            ''' <summary>
            ''' ID da linha de matricula
            ''' </summary>
            Public Property IDLinhaMatricula As Integer
            ''' <summary>
            ''' Identificação do período
            ''' </summary>
            Public Property Periodo As Integer
            ''' <summary>
            ''' Nota
            ''' </summary>
            Public Property Nota As String
            ''' <summary>
            ''' Indica se a nota é rascunho
            ''' </summary>
            Public Property Rascunho As String
        End Class

        ''' <summary>
        ''' Describes the qualitative situation of one discipline within an enrollment. It is
        ''' identified by enrollment, discipline and option-group ids together, not by a single key.
        ''' </summary>
        Public Class SituacaoDaLinhaMatricula
            Public Property IdMatricula As Integer
            Public Property IdDisciplina As Integer
            Public Property IdGrupoOpcaoDisciplinar As Integer
            ''' <summary>
            ''' Identifcação da situação qualitativa da disciplina na matrícula.
            ''' </summary>
            Public Property IdSituacao As Integer
            ''' <summary>
            ''' Data de definição da situação qualitativa da disciplina na matrícula.
            ''' </summary>
            Public Property DataSituacao As Date
            Public Property Situacao As String
            Public Property NumeroTurno As Integer

            ''' <summary>
            ''' True only when all three ids match this instance. A lookup that differs only in
            ''' option group does not match.
            ''' </summary>
            Public Function AmI(matriculaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer) As Boolean
                Return Me.IdMatricula = matriculaId AndAlso
                       Me.IdDisciplina = disciplinaId AndAlso
                       Me.IdGrupoOpcaoDisciplinar = grupoOpcaoDisciplinarId
            End Function
        End Class

        ''' <summary>
        ''' Holds an enrollment's situation id and date, with the situation's short and long text.
        ''' </summary>
        Public Class SituacaoDaMatricula
            Public Property IdMatricula As Integer
            Public Property IdSituacao As Integer
            Public Property DataSituacao As Date
            Public Property AbreviaturaSituacao As String
            Public Property DescricaoSituacao As String
        End Class

        ''' <summary>
        ''' Links an enrollment line to its shift offer, curricular offer, curricular matrix and
        ''' discipline, plus that discipline's situation and shift number.
        ''' </summary>
        Public Class DisciplinaMatricula
            Public Property LinhaMatriculaId As Integer
            Public Property OfertaTurnoId As Integer
            Public Property OfertaCurricularId As Integer
            Public Property MatrizCurricularId As Integer
            Public Property DisciplinaId As Integer
            Public Property GrupoOpcaoDisciplinarId As Integer
            Public Property SituacaoId As Integer
            Public Property DataSituacao As Date
            Public Property Turno As Integer
        End Class

        ''' <summary>
        ''' Reads the year-in-class foreign key of a single enrollment, selected by its primary key,
        ''' as an integer scalar.
        ''' </summary>
        Public Shared Function GetIdAnoAluno(idMatricula As Integer) As Integer
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma).From(DALENSINOBASICO.Matricula.Schema).
                Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).ExecuteScalar(Of Integer)
        End Function

        ''' <summary>
        ''' Lists a student's enrollments with their class data for one school year, one DTO per
        ''' grouped row.
        ''' </summary>
        Public Shared Function DaMatriculasETurmasDoAluno(idAluno As Integer, anoLetivo As Integer) As List(Of DTOMatriculaTurma)
            Dim result As New List(Of DTOMatriculaTurma)

            ' Every column except the enrollment key is grouped. Each distinct combination of
            ' class and enrollment values therefore gives one row, carrying the highest enrollment
            ' id in that combination. The aliases here are the names DaDTOMatriculaTurma reads, so
            ' renaming one breaks the mapping.
            Dim dt = DALENSINOBASICO.DB.Select(SubsonicExtensions.Max(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "Pk_Matricula"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Turma.Pk_TurmaColumn, "Pk_Turma"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Turma.Fk_AnoColumn, "Fk_Ano"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Turma.Fk_EscolaColumn, "Fk_Escola"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.RepresentanteDosPaisColumn, "RepresentanteDosPais"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.Fk_NivelColumn, "Fk_Nivel"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.AlunoComNEEColumn, "NEE"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.AlunoPIEFColumn, "PIEF"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataInicioContratoColumn, "DataInicioContrato"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataMatriculaColumn, "DataMatricula"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.DataConclusaoPIEFColumn, "DataConclusaoPIEF"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.CeiColumn, "Cei"),
                                               SubsonicExtensions.Group(DALENSINOBASICO.Matricula.ReduzTurmaColumn, "RedutorTurma")).From(DALENSINOBASICO.Matricula.Schema).
                     InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                     Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then
                Return result
            End If

            For Each r As DataRow In dt.Rows
                ' Every row is mapped with the same fixed AppItem value, which the DTO simply
                ' carries.
                result.Add(DaDTOMatriculaTurma(r, CType(2, MilaLia.Core.[Shared].AppItem)))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Builds a DTOMatriculaTurma from a row with the aliased columns of the query above.
        ''' Missing or null values fall back to defaults: ids to 0, booleans to False, and dates to
        ''' 1 January 1900. Most dates are stored as zero-padded day-month-year strings; the PIEF
        ''' conclusion date stays a Date.
        ''' </summary>
        Public Shared Function DaDTOMatriculaTurma(r As DataRow, appItem As MilaLia.Core.[Shared].AppItem) As DTOMatriculaTurma
            Dim utilService As New UtilService
            ' A missing enrollment situation defaults to 1. That value is also what
            ' SituacaoMatricula uses to supply the abbreviation and description.
            Dim f = r.Try("Fk_SituacaoDaMatricula", 1)
            Dim sm As New SituacaoMatricula(f)

            Dim tf = r.Try("Fk_Ano", 0)
            Dim desigTurma = r.Try("Designacao")
            ' NomeAnoEscolar is built from the year id. It provides the short and long class-year
            ' names and the education level id used below.
            Dim naet As New NomeAnoEscolar(tf)

            ' AnoTurma joins the short year name and the class designation with " - ". A short
            ' name X and designation "A" give "X - A".
            Return New DTOMatriculaTurma With {.Pk_Matricula = r.Try("Pk_Matricula", 0),
                                               .Pk_Turma = r.Try("Pk_Turma", 0),
                                               .TurmaDesignacao = desigTurma,
                                               .Fk_Ano = tf,
                                               .RepresentanteDosPais = r.Try(Of Boolean)("RepresentanteDosPais", False),
                                               .Fk_SituacaoDaMatricula = f,
                                               .DataSituacaoMatricula = r.Try(Of Date)("DataSituacao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded,
                                               .SituacaoMatricula = sm.Abreviatura,
                                               .SituacaoMatriculaDescricao = sm.Descricao,
                                               .AnoTurma = naet.NomeAbreviadoParaTurma & " - " & desigTurma,
                                               .Fk_Nivel = r.Try("Fk_Nivel", 0),
                                               .NumeroOrdem = r.Try("NumeroOrdem", 0),
                                               .DataMatricula = r.Try(Of Date)("DataMatricula", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded,
                                               .Fk_Escola = r.Try("Fk_Escola", 0),
                                               .NEE = utilService.TryGetValue(Of Boolean)(r("NEE"), False),
                                               .PIEF = utilService.TryGetValue(Of Boolean)(r("PIEF"), False),
                                               .DataInicioContrato = r.Try(Of Date)("DataInicioContrato", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded,
                                               .Fk_NivelEnsino = naet.Fk_NivelEnsino,
                                               .AnoNomeExtensoTurma = naet.NomeExtensoParaTurma,
                                               .DataConclusaoPIEF = r.Try(Of Date)("DataConclusaoPIEF", New Date(1900, 1, 1)),
                                               .CEI = utilService.TryGetValue(Of Boolean)(r("Cei"), False),
                                               .RedutorTurma = utilService.TryGetValue(Of Integer)(r("RedutorTurma"), 0) = 1,
                                               .AppItem = appItem
                                               }
        End Function


    End Class

End Namespace
