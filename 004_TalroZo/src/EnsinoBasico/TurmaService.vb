' Builds display and print names for school classes by joining a year name with the class
' designation, decides whether a class uses semesters, and lists classes as DTOTurmas for a school
' year. Most naming methods load a Turma by primary key and pass its Fk_Ano and AnoLectivo to
' GetNomeAnoAbreviadoTurma, or build a NomeAnoEscolar from the year id. The DaNomeTurmaComAno
' overloads all funnel into the separator-and-suffix version. Most listing methods first select
' class ids with the SubSonic query builder and hand them to Get_ListaTurmas.
' DaListaTurmasFiltroEscola instead builds each DTO itself from lookup dictionaries keyed by year,
' school and class.
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared.Extensions
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports TCD = InovarDal.DALENSINOBASICO.TipoConfiguracaoDadosExtraDaTurma
Imports TalroZo.GLOBAL_.NomeAnoEscolarService
Imports SDB = SisoDb

Namespace EnsinoBasico

    Partial Public Class TurmaService

#Region "Nomes de Turma"
        ''' <summary>
        ''' Long-form year name taken from NomeAnoEscolar on the class's Fk_Ano; unlike
        ''' DaNomeTurmaComAno there is no IsNew check before reading the class.
        ''' </summary>
        Public Function DaNomeAnoPelaTurma(pkTurma As Integer) As String
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            Dim nomeAno As New NomeAnoEscolar(turma.Fk_Ano)
            Return nomeAno.NomeExtensoParaTurma
        End Function
        ''' <summary>
        ''' Returns an empty string when no class row loads (IsNew), and the bare Designacao when
        ''' the abbreviated year name is null or empty. Otherwise it returns year &amp; separador
        ''' &amp; Designacao &amp; sufixo. Example: year "7", designation "B", separador "(", sufixo
        ''' ")" gives "7(B)"; with " - " and no suffix it gives "7 - B".
        ''' </summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer, separador As String, Optional sufixo As String = "") As String
            Dim turma = New Turma(pkTurma)
            If turma.IsNew Then Return String.Empty
            Dim ret As String = turma.Designacao
            Dim _nomeAno = GetNomeAnoAbreviadoTurma(turma.Fk_Ano, turma.AnoLectivo)
            If String.IsNullOrEmpty(_nomeAno) Then ret = turma.Designacao Else ret = _nomeAno & separador & turma.Designacao & sufixo
            Return ret
        End Function
        ''' <summary>
        ''' True gives "year - designation"; False puts the designation in parentheses right after
        ''' the year with no space, e.g. "7(B)".
        ''' </summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer, splitbyifen As Boolean) As String
            If splitbyifen Then
                Return DaNomeTurmaComAno(pkTurma, " - ")
            Else
                Return DaNomeTurmaComAno(pkTurma, "(", ")")
            End If
        End Function
        ''' <summary>
        ''' Default form uses the spaced hyphen separator with no suffix.
        ''' </summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer) As String
            Return DaNomeTurmaComAno(pkTurma, " - ")
        End Function
        ''' <summary>
        ''' Single space separator, e.g. "7 B".
        ''' </summary>
        Public Function DaNomeTurmaComAnoSimples(pkTurma As Integer) As String
            Return DaNomeTurmaComAno(pkTurma, " ")
        End Function
        ''' <summary>
        ''' No IsNew or empty-year check here, so an empty year name still yields a result starting
        ''' with " - ".
        ''' </summary>
        Public Function DaNomeTurmaComAnoPrimeiroCiclo(pkTurma As Integer) As String
            Dim turma = New Turma(pkTurma)
            Dim _nomeAno = GetNomeAnoAbreviadoTurma(turma.Fk_Ano, turma.AnoLectivo)
            Dim d = turma.Designacao
            Return _nomeAno & " - " & turma.Designacao
        End Function
        Public Function DaDesignacaoTurma(pkTurma As Integer) As String
            Dim turma = New Turma(pkTurma)
            Return turma.Designacao
        End Function
        ''' <summary>
        ''' Removes every occurrence of " ano" from the abbreviated name, so "7.º ano" becomes
        ''' "7.º"; VB Replace compares case-sensitively by default, so " Ano" stays.
        ''' </summary>
        Public Function DaNomeAnoTurma(pkTurma As Integer) As String
            Return Replace(DaNomeAbreviadoParaTurmaDoAno(pkTurma), " ano", "")
        End Function
        Public Function DaNomeAnoTurmaFormatado(pkTurma As Integer) As String
            ' Strips every "." and "º", trims, then appends ".º", so "7.º", "7º" and "7" all
            ' become "7.º"; an empty year name gives just ".º".
            Return DaNomeAnoTurma(pkTurma).Replace(".", "").Replace("º", "").Trim & ".º"
        End Function
        Public Function DaNomeAbreviadoParaTurmaDoAno(pkTurma As Integer) As String
            Dim turma As New Turma(pkTurma)
            Dim ret As String
            ret = GetNomeAnoAbreviadoTurma(turma.Fk_Ano, turma.AnoLectivo)
            Return ret
        End Function
#End Region

#Region "Nomes de Turma IMPRESSOS"

        ''' <summary>
        ''' Retorna o nome da turma com determinado formato para impresão
        ''' </summary>
        ''' <param name="IDTurma">Identificador da turma</param>
        ''' <returns>Nome: Nome do Ano + Designação da Turma</returns>
        Public Function DaNomeTurmaParaImpressao(IDTurma As Integer, Optional AbreviarNivel As Boolean = True) As String

            'Obtêm o ID do Ano da Turma Atual
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(IDTurma)
            ' This one NomeAnoEscolar serves both branches: it is passed to
            ' GetNomeAnoAbreviadoTurma when abbreviating and supplies NomeExtensoParaTurma
            ' otherwise.
            Dim nomeAno As New NomeAnoEscolar(turma.Fk_Ano)
            'Verifica se tem de abreviar o nome do ano da turma
            If AbreviarNivel Then
                Dim NomeAnoAbreviado As String = GetNomeAnoAbreviadoTurma(turma.Fk_Ano, turma.AnoLectivo, nomeAno)
                Return NomeAnoAbreviado + " - Turma " & turma.Designacao
            Else
                Return nomeAno.NomeExtensoParaTurma + " - Turma " & turma.Designacao
            End If

        End Function

        ''' <summary>
        ''' Variant for printing a pupil's class: the year shown can come from the enrolment instead
        ''' of the class, and the designation is always the class's.
        ''' </summary>
        Public Function DaNomeTurmaParaImpressao(IDTurma As Integer, FKMatricula As Integer, Optional AbreviarNivel As Boolean = True) As String

            Dim turma = New InovarDal.DALENSINOBASICO.Turma(IDTurma)
            'Obtêm o ID do Ano da Turma Atual
            'ver se é para o nível da matrícula ou para o nível
            Dim idAno As Integer = 0
            Dim nomeAno As NomeAnoEscolar
            ' For class year ids up to 8 the enrolment's Fk_Nivel replaces the class year; above 8
            ' the class's own Fk_Ano is kept. Example: class Fk_Ano 6 with enrolment level 7
            ' prints year 7.
            If turma.Fk_Ano <= 8 Then
                Dim mat = New InovarDal.DALENSINOBASICO.Matricula(FKMatricula)
                idAno = mat.Fk_Nivel
            Else
                idAno = turma.Fk_Ano
            End If
            nomeAno = New NomeAnoEscolar(idAno)
            'Verifica se tem de abreviar o nome do ano da turma
            If AbreviarNivel Then
                ' idAno, not turma.Fk_Ano, drives the abbreviated name, so a class year up to 8
                ' can print the enrolment's level.
                Dim NomeAnoAbreviado As String = GetNomeAnoAbreviadoTurma(idAno, turma.AnoLectivo, nomeAno)
                Return NomeAnoAbreviado + " - Turma " & turma.Designacao
            Else
                ' The long form also uses nomeAno built from idAno, so it follows the same
                ' enrolment rule as the abbreviated form.
                Return nomeAno.NomeExtensoParaTurma + " - Turma " & turma.Designacao
            End If

        End Function

        ''' <summary>
        ''' Thin wrapper exposing GetNomeAnoAbreviadoTurma when the caller already has the year id
        ''' and school year.
        ''' </summary>
        Public Function DaNomeAnoParaImpressao(pkAno As Integer, anoLectivo As Integer) As String
            Return GetNomeAnoAbreviadoTurma(pkAno, anoLectivo)
        End Function

        ''' <summary>
        ''' Reads only the year id through a scalar query, then returns NomeAnoEscolar.Designacao
        ''' rather than the abbreviated class-year name.
        ''' </summary>
        Public Function DaNomeAnoTurmaParaImpressao(pkTurma As Integer) As String
            'Obtêm o ID do Ano da Turma Atual
            Dim pkAno As Integer = DaIDAnoPeloIDTurma(pkTurma)
            Return DaNomeAnoAlunoParaImpressao(pkAno)
        End Function

        Public Function DaNomeAnoAlunoParaImpressao(pkAno As Integer) As String
            Dim nomeAno As New NomeAnoEscolar(pkAno)
            Return nomeAno.Designacao
        End Function

        ''' <summary>
        ''' Selects the single Fk_Ano column instead of loading a full Turma object.
        ''' </summary>
        Public Function DaIDAnoPeloIDTurma(idTurma As Integer) As Integer
            'Obtêm o ID do Ano da Turma Atual
            Return InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Fk_Ano) _
                     .From(Turma.Schema) _
                     .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                     .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' A tipoEnsino value of 1 reads the class through the BriteRix.DAL data source; any other
        ''' value uses the InovarDal one. Both apply the same school-level rule.
        ''' </summary>
        Public Shared Function UsaSemetres(pkTurma As Integer, tipoEnsino As AppItem) As Boolean
            If tipoEnsino = 1 Then
                Return UsaSemetresProfissional(pkTurma)
            Else
                Return UsaSemetresRegular(pkTurma)
            End If
        End Function
        Public Shared Function UsaSemetresRegular(pkTurma As Integer) As Boolean
            Dim ano As Integer = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.AnoLectivo).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)()

            Dim escola As New Escola(1)
            ' True only when school record 1 has UsaSemestres set and the class's school year is
            ' not earlier than AnoInicialSemestres. Example: start year 2020 gives False for 2019
            ' and True for 2020 or later.
            Return escola.UsaSemestres AndAlso Not ano < escola.AnoInicialSemestres
        End Function
        Public Shared Function UsaSemetresProfissional(pkTurma As Integer) As Boolean
            ' Same rule as the regular variant, but the class's AnoLectivo is read through
            ' BriteRix.DAL's DB and Turma schema.
            Dim ano As Integer = BriteRix.DAL.DB.Select(Turma.Columns.AnoLectivo).From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)()

            Dim escola As New Escola(1)
            Return escola.UsaSemestres AndAlso Not ano < escola.AnoInicialSemestres
        End Function

#Region "Turmas dos Alunos"
        Public Shared Function GetDirectorTurma(pkTurma As Integer) As DTOProfessores
            ' descrição: Obtêm o diretor de uma turma
            ' imtem: 2
            Dim turma As New Turma(pkTurma)
            ' GetProfessor is called even when the class has no director id set; its result
            ' decides the fallback below.
            Dim director As DTOProfessores = ProfessorService.GetProfessor(turma.Fk_ProfessorDirectorTurma)
            ' When no director is found, a placeholder DTO with empty strings and -1 ids is
            ' returned, so callers never receive Nothing.
            If director Is Nothing Then director = New DTOProfessores("", "", "", "", -1, -1, "", "", False, -1, False, 0, "")
            Return director
        End Function

        ''' <summary>
        ''' Obtêm as turmas de um grupo de alunos, num determinado ano letivo e nível de ensino
        ''' </summary>
        ''' <remarks>
        ''' Item 2
        ''' </remarks>
        Public Shared Function GetTurmasDosAlunos(idsAluno As IEnumerable(Of Integer), anoLetivo As Integer, nivel As NivelEnsino) As Dictionary(Of Integer, DTOTurmas)
            ' descrição: Obtêm as turmas de um grupo de alunos, num determinado ano letivo e nível de ensino
            ' item: 2
            Dim util As New UtilService

            'obtem os anos associados ao nivel de ensino
            Dim anos As List(Of Integer) = util.GetPKsAnosNiveisEscolares(nivel)

            ' DISTINCT rows of class, year, designation and pupil. Only enrolments with situation
            ' 1 or 8 count, in the given school year and among the year ids belonging to the
            ' level. A pupil enrolled in several matching classes produces several rows.
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Columns.Pk_Turma,
                                                Turma.Columns.Fk_Ano, Turma.Columns.Designacao, Matricula.Columns.Fk_Aluno) _
                                    .From(Matricula.Schema) _
                                    .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                    .Where(Matricula.Columns.Fk_Aluno).In(idsAluno) _
                                    .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 8) _
                                    .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                    .And(Turma.Columns.Fk_Ano).In(anos) _
                                    .ExecuteDataSet.Tables(0)
            ' Year names are resolved once per distinct year in the result instead of once per
            ' row; the Item lookup below throws KeyNotFoundException for any year missing from
            ' this dictionary.
            Dim dHashNomes As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)(Turma.Columns.Fk_Ano))
            Dim ret As New Dictionary(Of Integer, DTOTurmas)
            For Each row As DataRow In dt.Rows
                Dim pkAluno As Integer = row.Try(Matricula.Columns.Fk_Aluno, 0)
                Dim nomeano As NomeAnoEscolar = dHashNomes.Item(row.Try(Turma.Columns.Fk_Ano, 0))
                Dim nome As String = row.Try(Turma.Columns.Designacao, String.Empty)
                ' Only the first row seen per pupil is kept, so with several classes the one
                ' returned depends on row order, which the query does not set. The DTO carries
                ' only designation and year name, with zero ids.
                If Not ret.ContainsKey(pkAluno) Then _
                    ret.Item(pkAluno) = New DTOTurmas(0, 0, 0, nome, nomeano.Designacao, "", "", False, 0, "", 0, 0, 0, "", "", 0)
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Obtêm as turmas de um aluno, num ano letivo
        ''' </summary>
        ''' <remarks>
        ''' item 2
        ''' </remarks>
        Public Shared Function GetTurmasDoAluno(idAluno As Integer, anoLetivo As Integer) As Dictionary(Of Integer, String)
            ' descrição: Obtêm as turmas de um aluno, num determinado ano letivo
            ' item: 2

            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Columns.Pk_Turma,
                                                Turma.Columns.Fk_Ano, Turma.Columns.Designacao, Turma.Columns.Fk_ProfessorDirectorTurma) _
                                    .From(Matricula.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                    .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8) _
                                    .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                    .ExecuteDataSet().Tables(0)
            ' The query reaches the class through enrolment lines, shift offers and curricular
            ' offers, with the situation filtered on LinhaMatricula. The dictionary is keyed by
            ' class id, so repeated classes collapse into one entry valued "abbreviated year +
            ' space + designation".
            Dim dic As New Dictionary(Of Integer, String)
            For Each row As DataRow In dt.Rows
                Dim pk As Integer = row.Try(Turma.Columns.Pk_Turma, 0)
                ' NomeAnoEscolar is built per row here, with no shared lookup as in
                ' GetTurmasDosAlunos.
                Dim nomeano = New NomeAnoEscolar(row.Try(Turma.Columns.Fk_Ano, 0))
                Dim nome As String = nomeano.NomeAbreviadoParaTurma & " " & row.Try(Turma.Columns.Designacao, String.Empty)
                dic(pk) = nome
            Next
            Return dic
        End Function
#End Region


#End Region


#Region "Configurações de turma"

#Region "Comportamento"
        ''' <summary>
        ''' True when the class's extra data holds an entry under the COMPORTAMENTO key.
        ''' </summary>
        Public Function TurmaTemConfigComportamento(idTurma As Integer) As Boolean
            Dim dadosService As New DadosExtraTurmaService
            Dim key As IDadosExtraTurmaService.Key = IDadosExtraTurmaService.Key.COMPORTAMENTO
            Return dadosService.Exists(idTurma, key)
        End Function
        ''' <summary>
        ''' The query filters only by school year; pkEscola is passed on to Get_ListaTurmas, which
        ''' builds the DTOs.
        ''' </summary>
        Public Function DaListaTurmas(pkEscola As Integer, anoLectivo As Integer) As List(Of DTOTurmas)

            Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " Pk_Turma") _
            .From(Turma.Schema) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteDataSet.Tables(0)

                DaListaTurmas = Get_ListaTurmas(dt.Distinct("Pk_Turma"), pkEscola)

            End Using
        End Function
        ''' <summary>
        ''' Keeps only the given ids that belong to the school year, and passes 0 as the school to
        ''' Get_ListaTurmas.
        ''' </summary>
        Public Function DaListaTurmas(lTurmas As List(Of Integer), anoLectivo As Integer, Optional temProfissional As Boolean = False) As List(Of DTOTurmas)

            Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " Pk_Turma") _
                    .From(Turma.Schema) _
                    .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .And(Turma.Columns.Pk_Turma).In(lTurmas) _
                    .ExecuteDataSet.Tables(0)

                DaListaTurmas = Get_ListaTurmas(dt.Distinct("Pk_Turma"), 0)
            End Using

        End Function

        ''' <summary>
        ''' Turns the level into its year ids and delegates to the year-list overload.
        ''' </summary>
        Public Function DaListaTurmas(pkEscola As Integer, anoLectivo As Integer, nivel As NivelEnsino) As List(Of DTOTurmas)
            Dim util As New UtilService

            'obtém os anos associados ao nivel de ensino
            Dim anos As List(Of Integer) = util.GetPKsAnosNiveisEscolares(nivel)

            Return DaListaTurmas(pkEscola, anoLectivo, anos)
        End Function

        ''' <summary>
        ''' Restricts classes to the school year and the given year ids before building DTOs.
        ''' </summary>
        Public Function DaListaTurmas(pkEscola As Integer, anoLectivo As Integer, pksAnos As List(Of Integer)) As List(Of DTOTurmas)

            Dim util As New UtilService

            Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " Pk_Turma") _
                .From(Turma.Schema) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(Turma.Columns.Fk_Ano).In(pksAnos) _
                .ExecuteDataSet.Tables(0)

                DaListaTurmas = Get_ListaTurmas(dt.Distinct("Pk_Turma"), pkEscola)

            End Using
        End Function


        Public Function DaListaTurmas1Ciclo(pkEscola As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            ' Year ids 5 to 8 are fixed here, and rows are ordered by year and then designation
            ' before the distinct ids are taken.
            Using dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " Pk_Turma") _
                .From(Turma.Schema) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(Turma.Columns.Fk_Ano).In(5, 6, 7, 8) _
                .OrderAsc(Turma.Columns.Fk_Ano) _
                .OrderAsc(Turma.Columns.Designacao) _
                .ExecuteDataSet.Tables(0)

                DaListaTurmas1Ciclo = Get_ListaTurmas(dt.Distinct("Pk_Turma"), pkEscola)
            End Using
        End Function

        ''' <summary>
        ''' Gathers classes of every school returned for the coordinator in that year; Nothing for
        ''' niveis means no level filtering.
        ''' </summary>
        Public Function DaListaTurmasCoordenador(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Dim escService As New EscolaService()
            Dim agrupamentos As List(Of Integer) = escService.DaPKsEscolasAgrupamentosDoCoordenador(pkProfessor, anoLectivo)
            Dim toret = New List(Of DTOTurmas)
            For Each pkEsc As Integer In agrupamentos
                toret.AddRange(Me.DaListaTurmasFiltroEscola(pkEsc, anoLectivo, Nothing))
            Next

            Return toret
        End Function

        Public Function DaListaTurmasFiltroEscola(pkEscolaAgrupamento As Integer, anoLectivo As Integer, niveis() As NivelEnsino) As List(Of DTOTurmas)
            Dim toret As New List(Of DTOTurmas)
            ' Loads full Turma rows for one school and year, ordered by year then designation, so
            ' the DTO list below keeps that order.
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select() _
                .From(Turma.Schema) _
                .Where(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .OrderAsc(Turma.Columns.Fk_Ano) _
                .OrderAsc(Turma.Columns.Designacao) _
                .ExecuteDataSet.Tables(0)

            Dim idsTurma = dt.Distinct(Turma.Columns.Pk_Turma)

            ' The level filter runs only when at least one level is given; with Nothing or an
            ' empty array every class in the school stays.
            If niveis IsNot Nothing AndAlso niveis.Count > 0 Then
                'Verifica quais turmas obedecem ao critério acima
                Dim dTurmaEnsinoBasico = New TurmaServiceNovoLayout().VerificaAnoTurmaPelasTurmas(idsTurma)
                For Each kvTurma As KeyValuePair(Of Integer, Dictionary(Of NivelEnsino, Boolean)) In dTurmaEnsinoBasico
                    'Elimina a turma se esta não tem os níveis correspondentes
                    Dim linha As DataRow = dt.Select(Turma.Columns.Pk_Turma & " = " & kvTurma.Key)(0)

                    ' A class is dropped when none of the levels flagged True for it appears in
                    ' niveis. Example: true levels {A, B} and niveis {C} give an empty
                    ' intersection, so the class is removed.
                    Dim podeEliminar As Boolean = (From n In kvTurma.Value.Where(Function(x) x.Value)
                                                   Select n.Key).Intersect(niveis).Count = 0
                    If Not podeEliminar Then
                        Continue For
                    Else
                        ' Rows are removed from dt while the loop walks the dictionary, not
                        ' dt.Rows, so the enumeration is not disturbed; idsTurma is kept in step
                        ' so the course lookup asks only for surviving classes.
                        dt.Rows.Remove(linha)
                        idsTurma.Remove(kvTurma.Key)
                    End If
                Next
                ' Commits the removals before the lookup dictionaries are built from dt.
                dt.AcceptChanges()
            End If

            ' The year, school and course lookups are built after filtering, so they cover only
            ' the remaining rows, and each row's key is expected to be present.
            Dim dHashNomesAno As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dt.Distinct(Turma.Columns.Fk_Ano))
            Dim dHashEscolaAgrupamento As Dictionary(Of Integer, EscolasAgrupamento) = UtilService.HashEscolaAgrupamento(dt.Distinct(Turma.Columns.Fk_Escola))
            Dim dInfoCursos As Dictionary(Of Integer, List(Of String)) = New CurriculosService().DaIDNomeCursoPelasTurmas(idsTurma)
            Dim util As New UtilService
            For Each row As DataRow In dt.Rows
                Dim em As EscolasAgrupamento = dHashEscolaAgrupamento(row.Try(Turma.Columns.Fk_Escola, 0))
                Dim na As NomeAnoEscolar = dHashNomesAno(row.Try(Turma.Columns.Fk_Ano, 0))
                ' Each class's course list must hold at least two entries: index 0 is converted to
                ' an integer course id and index 1 is the course name.
                Dim cursos As List(Of String) = dInfoCursos(row.Try(Turma.Columns.Pk_Turma, 0))
                Dim nomeTurmaComAno = na.NomeAbreviadoParaTurma
                ' Id, year, school, designation and migration flag use the plain indexer with
                ' CInt, CStr and CBool, so those columns must not be DBNull. The director,
                ' attendance and manager fields fall back to 0 or "" through Try, and the school
                ' year comes from the parameter, not the row.
                toret.Add(New DTOTurmas(CInt(row("PK_Turma")),
                                    CInt(row("FK_Ano")),
                                    CInt(row("FK_Escola")),
                                    CStr(row("Designacao")),
                                    na.Designacao,
                                    nomeTurmaComAno,
                                    em.NomeEscola,
                                    CBool(row("MigrouTurmaParaNovoAno")),
                                    CInt(cursos(0)),
                                    cursos(1),
                                    row.Try(Turma.Columns.Fk_ProfessorDirectorTurma, 0),
                                    row.Try(Turma.Columns.DTDiaSemanaAtende, 0),
                                    row.Try(Turma.Columns.Fk_Gestor, 0),
                                    row.Try(Turma.Columns.HoraInicioDTAtende, ""),
                                    row.Try(Turma.Columns.HoraTermoDTAtende, ""),
                                    anoLectivo))
            Next

            Return toret
        End Function

#End Region

#End Region

    End Class

End Namespace
