' Builds per-discipline grade listings for one student in one class, choosing a regular or a
' professional path by teaching type. LoadFromAll dispatches to LoadFromRegular or
' LoadFromProfissional. The regular path either reads vocational module grades for classes whose
' year is in ANOSVOCACIONAL, or calls LoadFromByIdMatricula, which collects per-period grades,
' applies each period's publish flag and fills exam and CIF texts before they are copied into
' Classificacao objects. The professional path reads module grades per discipline and can attach a
' completion percentage to each module. The constructor fills lookup dictionaries from the
' database, so what a loader holds depends on the teaching type it was built with.
#Region " Imports "

Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Semestres.Alunos
Imports DALPROF = BriteRix.DAL

#End Region

Namespace Semestres.Consulta
    ''' <summary>
    ''' Carregador de avalaiações por disciplina
    ''' </summary>
    ''' <remarks></remarks>
	Partial Public Class AvaliacoesPorDisciplinaLoader

        ''' <summary>
        ''' Regular loaders fill the grade and alinea dictionaries, and every loader fills the
        ''' enrolment-situation dictionary, so building any loader runs at least one query.
        ''' </summary>
        Public Sub New(tipo As Enumeracoes.TiposEnsino)
            If tipo = Enumeracoes.TiposEnsino.Regular Then
                LoadNotasToHash()
                LoadAlineasHash()
            End If
            LoadSituacoesHash()
        End Sub

        ''' <summary>
        ''' Retorna a lista de notas do aluno
        ''' </summary>
        ''' <param name="processo"></param>
        ''' <param name="idTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function LoadFromRegular(ByVal processo As String, ByVal idTurma As Integer, idMatricula As Integer) As IEnumerable(Of Classificacao)
            ' Loads the school record with key 1; ehacores is True only when its Fk_Dre is 6, and
            ' it is passed on as the acores argument of LoadFromByIdMatricula.
            Dim aeDre As New DALIDENT.Escola(1)
            Dim ehacores As Boolean = If(aeDre.Fk_Dre = 6, True, False)
            Dim turma As New DALENSINOBASICO.Turma(idTurma)
            Dim identAluno As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NumeroProcesso, processo)
            Dim ret As New List(Of Classificacao)()

            ' Classes whose Fk_Ano is in ANOSVOCACIONAL take the module-based route, and every
            ' other class goes through LoadFromByIdMatricula.
            If ANOSVOCACIONAL.Contains(turma.Fk_Ano) Then
                Dim tService As New TalroZo.EnsinoBasico.TurmaServiceNovoLayout()
                Dim service As New TalroZo.EnsinoBasico.MatriculaService()

                ' An idMatricula of zero means the enrolment is unknown, so it is looked up from
                ' the student's identity key and the class.
                If idMatricula = 0 Then
                    idMatricula = service.DaIDMatriculaAluno(identAluno.Pk_IdentAluno, turma.Pk_Turma)
                End If

                ' Each discipline becomes one Classificacao, with its average as NF and its
                ' periods as the module list.
                For Each disciplina In tService.DaListaDisciplinasVocacionalAluno(idTurma, idMatricula, True, True)
                    Dim Modulo As New Classificacao() With {.Disciplina = disciplina.NomeExtenso, .NF = disciplina.Media.ToString}

                    Dim modulos = New List(Of Classificacao.Modulos)

                    For Each periodo In disciplina.Modulos
                        ' A missing note date is stored as 1 January 1900 because Data is a
                        ' non-nullable DateTime.
                        modulos.Add(New Classificacao.Modulos With {.Modulo = periodo.ModuloVocacional,
                                                                    .Data = If(periodo.DataNota Is Nothing, New DateTime(1900, 1, 1),
                                                                       periodo.DataNota.Value),
                                                                    .Ano = periodo.Ano,
                                                                    .Nota = periodo.Nota})
                    Next

                    Modulo.NotasPorModulo = modulos
                    ret.Add(Modulo)
                Next


            Else
                ' Passing False for mostrarTodasDiscRegAval keeps only the disciplines returned by
                ' DaListaDisciplinasAlunoRegAvaliacoes.
                Dim lista = LoadFromByIdMatricula(idMatricula, idTurma, ehacores, False)
                ' Copies the period, trimester, semester, exam, final and CIF texts one to one.
                ' Only the three period positive flags are copied, so T1Positiva to T4Positiva,
                ' S1Positiva and S2Positiva stay False.
                ret = lista.Select(Function(x) New Classificacao With {
                    .Disciplina = x.Disciplina, .P1 = x.NotaPrimeiroPeriodo,
                    .P2 = x.NotaSegundoPeriodo, .P3 = x.NotaTerceiroPeriodo,
                    .T1 = x.NotaPrimeiroTrimestre, .T2 = x.NotaSegundoTrimestre,
                    .T3 = x.NotaTerceiroTrimestre, .T4 = x.NotaQuartoTrimestre,
                    .S1 = x.NotaPrimeiroSemestre, .S2 = x.NotaSegundoSemestre,
                    .Ex1 = x.NotaExame1, .Ex2 = x.NotaExame2,
                    .P1Positiva = x.Positiva1P, .P2Positiva = x.Positiva2P,
                    .P3Positiva = x.Positiva3P, .Situacao = x.Situacao, .NF = x.NotaFinal,
                    .CIF = x.CIF, .NotasPorFaseExame = x.CalulaExamesSecundario
                    }).ToList()
            End If

            Return ret

        End Function

        ''' <summary>
        ''' Calcula a percentagem de alunos que terminaram o módulo
        ''' </summary>
        ''' <param name="idLinhaMatriculaModulo">Identificador da linha da matricula do módulo</param>
        ''' <returns>Double: Percentagem</returns>
        ''' <remarks></remarks>
        Private Function CalulaPercentagemDeConclusao(idLinhaMatriculaModulo As Integer) As Double
            ' The module line is loaded only for its Fk_DistribuicaoModulo, which is then used to
            ' select every student line of the same module distribution.
            Dim lmm As New DALPROF.LinhaMatriculaModulo(idLinhaMatriculaModulo)

            ' Calcula a percentagem com base no número de alunos que fizeram o módulo
            Dim dtAlunos As DataTable = DALPROF.DB.Select("DISTINCT " & DALPROF.Matricula.Columns.Fk_Aluno,
                                                         DALPROF.LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                                         DALPROF.LinhaMatriculaModulo.Columns.Nota).
                                                From(DALPROF.Matricula.Schema).
                                                InnerJoin(DALPROF.LinhaMatricula.Fk_MatriculaColumn,
                                                          DALPROF.Matricula.Pk_MatriculaColumn).
                                                InnerJoin(DALPROF.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn,
                                                          DALPROF.LinhaMatricula.Pk_LinhaMatriculaColumn).
                                                Where(DALPROF.LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo).
                                                IsEqualTo(lmm.Fk_DistribuicaoModulo).ExecuteDataSet().Tables(0)

            ' Retorna um zero
            If (dtAlunos.Rows.Count = 0) Then Return 0

            Dim alunosComNotas As Integer = 0
            Dim alunosQueTransitaram As Integer = 0

            ' Missing situation or grade values are read as 0. A row counts toward the denominator
            ' when its grade is positive or its situation is 1, and toward the numerator only when
            ' its grade is positive. Example: grades 12, 0 and 0, where only the second row has
            ' situation 1, give 1 of 2, which is 50.
            For Each dr As DataRow In dtAlunos.Rows
                Dim sm As Integer = DataRows.Try(dr,
                                                 DALPROF.LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                                 0)

                Dim nota As Integer = DataRows.Try(dr, DALPROF.LinhaMatriculaModulo.Columns.Nota, 0)

                If nota > 0 OrElse sm = 1 Then
                    alunosQueTransitaram = alunosQueTransitaram + 1
                End If

                If nota > 0 Then alunosComNotas = alunosComNotas + 1

            Next

            ' Prevents a division by zero when no row has a positive grade or situation 1.
            If alunosQueTransitaram = 0 Then Return 0

            ' The integer product is taken first and `/` then yields a Double. Example: 2 of 3
            ' gives 66.666…, which becomes 66.67 below.
            Dim percentagem As Double = (alunosComNotas * 100) / alunosQueTransitaram

            ' Keeps two decimals, rounding an exact midpoint away from zero.
            Return Math.Round(percentagem, 2, MidpointRounding.AwayFromZero)

        End Function

        ''' <summary>
        ''' Carrega a lista de notas do profissional
        ''' </summary>
        ''' <param name="processo"></param>
        ''' <param name="idTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function LoadFromProfissional(ByVal processo As String, ByVal idTurma As Integer, CodigoEscolaMISI As String) As IEnumerable(Of Classificacao)
            Dim ret As New List(Of Classificacao)()
            Dim identAluno As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NumeroProcesso, processo)
            Dim turma As New DALPROF.Turma(idTurma)
            ' Configuration record with key 1; its UsaObjetivosDeAvaliacao flag decides below
            ' whether module percentages are computed.
            Dim config = New DALPROF.Configuracao(1)

            Dim anoLectivoConsulta = TalroZo.Consulta.AnosLetivosService.GetAnosLetivos(idTurma, Enumeracoes.TiposEnsino.Profissional)
            Dim p1 = anoLectivoConsulta.PublicarNotas1P
            Dim p2 = anoLectivoConsulta.PublicarNotas2P
            Dim p3 = anoLectivoConsulta.PublicarNotas3P


            ' Each final discipline grade from NotaFinalDaDisciplinaLoader, selected by the
            ' student's identity key, the class and the school code, becomes one Classificacao.
            For Each disciplina In New NotaFinalDaDisciplinaLoader().LoadFrom(identAluno.Pk_IdentAluno, idTurma, CodigoEscolaMISI)
                Dim dis As New Classificacao() With {.Disciplina = disciplina.NomeDisciplina, .NF = disciplina.NotaFinalDisciplina.ToString}

                Dim Modulos = New List(Of Classificacao.Modulos)

                ' carrega os módulos de uma disciplina
                For Each periodo In New ClassificacaoDoModuloLoader().LoadFrom(disciplina.idDisciplina, disciplina.PK_LinhaMatricula,
                                                                               disciplina.Pk_OfertaCurricular, identAluno.Pk_IdentAluno, True)

                    ' A module counts as evaluated only when DataNota parses as a date. Otherwise
                    ' Data stays 1 January 1900 and Avaliado stays False.
                    Dim d = New DateTime(1900, 1, 1)

                    Dim avaliado As Boolean = False

                    If (IsDate(periodo.DataNota)) Then
                        avaliado = True
                        d = CDate(periodo.DataNota)
                    End If

                    Dim amodulo = New Classificacao.Modulos With {.Ano = periodo.AnoModulo, .Modulo = periodo.NomeModulo,
                        .Nota = periodo.NotaDoModulo.ToString(), .Data = d, .Avaliado = avaliado, .NotaEquivalencia = periodo.NotaPorEquivalencia}

                    ' Runs one extra query per module, and only when the configuration enables
                    ' evaluation objectives. A result of 0 is shown as '--', and any '.' in the
                    ' text becomes ','. Example: 66.67 becomes '66,67'.
                    If config.UsaObjetivosDeAvaliacao Then
                        Dim percentagem = CalulaPercentagemDeConclusao(periodo.Pk_LinhaMatriculaModulo)
                        amodulo.PercentagemTerminaramModulo = If(percentagem = 0, "--", percentagem.ToString.Replace(".", ","))
                    End If

                    Modulos.Add(amodulo)

                Next

                ' Carrega as propriedade e define a lista de modulos
                dis.IDDisciplina = disciplina.idDisciplina
                dis.NotasPorModulo = Modulos
                ret.Add(dis)
            Next

            Return ret
        End Function


        ''' <summary>
        ''' Dispatches on teaching type. idMatricula is used only by the regular path and the school
        ''' code only by the professional path. Any other type returns the empty list.
        ''' </summary>
        Public Function LoadFromAll(ByVal processo As String, ByVal idTurma As Integer, ByVal tipo As Enumeracoes.TiposEnsino, ByVal idMatricula As Integer, CodigoEscolaMISIProfissional As String) As IEnumerable(Of Classificacao)
            Dim ret As New List(Of Classificacao)()
            If tipo = Enumeracoes.TiposEnsino.Regular Then
                Return LoadFromRegular(processo, idTurma, idMatricula)
            ElseIf tipo = Enumeracoes.TiposEnsino.Profissional Then
                Return LoadFromProfissional(processo, idTurma, CodigoEscolaMISIProfissional)
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Verifica a transição do aluno
        ''' </summary>
        ''' <param name="pkMatricula"></param>
        ''' <param name="idTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckTransicaoAluno(pkMatricula As Integer, idTurma As Integer) As String
            ' Busca a avaliação da matricula
            Dim avaliacao = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(
                       DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(
                           idTurma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)
            ' Returns an empty string when the enrolment has no evaluation row for this class.
            If avaliacao Is Nothing Then Return ""
            Dim avaliacaoMatricula As New DALENSINOBASICO.AvaliacaoMatricula(
                    avaliacao.Fk_AvaliacaoMatricula)
            ' Also returns an empty string when no evaluation record exists for the referenced
            ' key, so callers can read '' as no evaluation.
            If (avaliacaoMatricula.IsNew) Then
                Return ""
            End If

            Return avaliacaoMatricula.Avaliacao
        End Function
        ''' <summary>
        ''' Verifica a transição para o aluno visualizar as disciplinas 10, 11 e 12 na sua tabela de apresentação de notas, no caso dos secundários com habilitação
        ''' </summary>
        ''' <param name="fkaluno"></param>
        ''' <param name="fkanoescolar"></param>
        ''' <returns></returns>
        Public Function VerificaTransitaPorHabs(fkaluno As Integer, fkanoescolar As Integer, pkmatricula As Integer, pkturma As Integer) As Boolean
            ' An active secondary qualification row for the student takes precedence. For school
            ' years 14, 15 and 16, its matching Transita flag is returned directly.
            Dim RowHabs = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema) _
                .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkaluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)

            ' For any other school year, or with no active row, the result falls through to the
            ' class evaluation below.
            If RowHabs IsNot Nothing Then
                Select Case fkanoescolar
                    Case 14
                        Return RowHabs.Transita10Ano
                    Case 15
                        Return RowHabs.Transita11Ano
                    Case 16
                        Return RowHabs.Transita12Ano
                End Select
            End If

            Dim avaliacao = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(
                       DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(
                           pkturma).ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)
            If avaliacao IsNot Nothing Then
                Dim avaliacaoMatricula As New DALENSINOBASICO.AvaliacaoMatricula(
                    avaliacao.Fk_AvaliacaoMatricula)
                ' Only the exact texts 'Transita' and 'Concluiu' count. The comparison is
                ' case-sensitive, so any other text gives False.
                Return ({"Transita", "Concluiu"}).Contains(avaliacaoMatricula.Avaliacao)
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Delegates the transition text entirely to MatriculaService.GetTextoTransita.
        ''' </summary>
        Public Function VerifyTransita(pkMatricula As Integer, pkturma As Integer) As String
            Return (New TalroZo.EnsinoBasico.MatriculaService().GetTextoTransita(pkMatricula, pkturma))
        End Function

        ''' <summary>
        ''' Passing True shows every discipline and skips the register-of-evaluations filter.
        ''' </summary>
        Public Function LoadFromByIdMatricula(idMatricula As Integer, idTurma As Integer, acores As Boolean) As System.Collections.Generic.List(Of AvaliacoesPorDisciplinaLoader.AvaliacaoPorDisciplina)

            Return LoadFromByIdMatricula(idMatricula, idTurma, acores, True)

        End Function
        ''' <summary>
        ''' Returns one AvaliacaoPorDisciplina per discipline grade row of the enrolment, across one
        ''' class or several classes.
        ''' </summary>
        Public Function LoadFromByIdMatricula(ByVal idMatricula As Integer, ByVal pkTurma As Integer, ByVal acores As Boolean, mostrarTodasDiscRegAval As Boolean) As System.Collections.Generic.List(Of AvaliacoesPorDisciplinaLoader.AvaliacaoPorDisciplina)
            Dim matriculaService = New TalroZo.EnsinoBasico.MatriculaService
            Dim pkNivelEnsino As Integer = (New TalroZo.EnsinoBasico.TurmaService()).DaIDNivelEnsinoPelaTurma(pkTurma)
            Dim turmas As New List(Of Integer)
            ' For teaching level 5, every distinct class reached from the enrolment is processed,
            ' through its lines, shift offers and curricular offers. For any other level, only the
            ' given class is processed.
            If pkNivelEnsino = 5 Then

                Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                         .From(DALENSINOBASICO.Matricula.Schema).InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                         .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                         .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                         .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula) _
                         .ExecuteDataSet().Tables(0)
                turmas = DataTables.Distinct(dt, DALENSINOBASICO.Turma.Columns.Pk_Turma)
            Else
                turmas.Add(pkTurma)
            End If
            Dim avals As New List(Of AvaliacoesPorDisciplinaLoader.AvaliacaoPorDisciplina)
            For Each idTurma In turmas
                Dim turma As New DALENSINOBASICO.Turma(idTurma)
                Dim matricula As New DALENSINOBASICO.Matricula(idMatricula)
                Dim identAluno As New DALIDENT.IdentAluno(matricula.Fk_Aluno)
                Dim service As New DadosExtraTurmaService
                ' The class's extra data holds the semester configuration. Intercalary periods are
                ' dropped and the rest are sorted by start date, so a period's position in this
                ' list decides which slot its grade fills.
                Dim Configuracao = service.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(turma.DadosExtra)
                Dim periodos = Configuracao.Periodos.Where(Function(x) x.Intercalar = False).OrderBy(Function(x) x.Inicio).ToList


                ' Loads the student's grades in this class for the selected periods, using the
                ' class's school year and teaching level.
                Dim notas = AvaliacaoService.GetAvaliacoesPorAluno(turma.AnoLectivo, pkNivelEnsino, acores, turma.Pk_Turma, identAluno.Pk_IdentAluno, matricula.Pk_Matricula, periodos, False, True, "", "", True, False)

                'Este trecho de código é usado para eliminar precalencias
                Dim disciplinasquefazparte As List(Of DALDTOs.DTODisciplinaAluno)

                ' With mostrarTodasDiscRegAval False, grades whose discipline is missing from the
                ' student's list are removed. With True the list stays empty and nothing is
                ' removed.
                disciplinasquefazparte = If(mostrarTodasDiscRegAval, New List(Of DALDTOs.DTODisciplinaAluno), (New TalroZo.EnsinoBasico.TurmaServiceNovoLayout).DaListaDisciplinasAlunoRegAvaliacoes(idTurma, matricula.Pk_Matricula, True))
                If mostrarTodasDiscRegAval = False Then
                    Dim discideterminadas = disciplinasquefazparte.Select(Function(x) x.Pk_Disciplina).Distinct.ToList
                    notas.RemoveAll(Function(x) discideterminadas.Contains(x.IdDisciplina) = False)
                End If

                'Fim do código para eliminar as precalencias

                ' Obtem as disciplinas colocadas no repositório de aprovação por ingresso
                Dim disciplinasIngresso = (New TalroZo.EnsinoSecundario.ExamesSecundarioService()).DaExamesDoAluno(identAluno.Pk_IdentAluno, turma.AnoLectivo)

                ' Drops exam rows flagged Ingresso, so only the remaining rows can supply phase
                ' grades below.
                disciplinasIngresso.RemoveAll(Function(x) x.Ingresso)

                For Each disciplina In notas
                    Dim s1periodo, s2Periodo, s3periodo, s4periodo, notafinal As String
                    Dim positiva1p, positiva2p, positiva3p, positiva4p As Boolean
                    s1periodo = ""
                    s2Periodo = ""
                    s3periodo = ""
                    s4periodo = ""
                    positiva1p = False
                    positiva2p = False
                    positiva3p = False
                    positiva4p = False
                    notafinal = ""
                    Dim publicar = False
                    ' nummomentos is the 1-based slot of the current period. It also advances for
                    ' periods skipped for having no grade or no publication, so slots follow
                    ' period order. Example: with three periods where only the second is
                    ' published, its grade goes to s2Periodo and s1periodo stays empty.
                    Dim nummomentos As Integer = 1

                    For Each periodo In periodos
                        Dim nota = disciplina.Avaliacoes.FirstOrDefault(Function(x) x.Periodo.Id = periodo.Id)
                        If nota Is Nothing Then
                            nummomentos += 1
                            Continue For
                        End If
                        Dim configPeriodo = Configuracao.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = periodo.Id)
                        ' A period with no configuration entry is treated as unpublished.
                        If configPeriodo Is Nothing OrElse configPeriodo.Publicar = False Then
                            nummomentos += 1
                            Continue For
                        End If
                        ' A grade whose period has PeriodoClassico 3 also becomes notafinal.
                        ' Because unpublished periods were skipped above, publicar becomes True
                        ' here, and only then are the exam and CIF texts filled below.
                        If nota.Periodo.PeriodoClassico = 3 Then
                            notafinal = nota.Nota
                            publicar = configPeriodo.Publicar
                        End If
                        ' Only slots 1 to 4 are stored, so a fifth published period is read but
                        ' dropped.
                        Select Case nummomentos
                            Case 1
                                ' An empty grade with a non-zero alinea shows the alinea
                                ' description instead.
                                s1periodo = If(String.IsNullOrEmpty(nota.Nota) AndAlso nota.IdAlinea <> 0, nota.AlineaDescricao, nota.Nota)
                                positiva1p = nota.NotaPositiva
                            Case 2
                                s2Periodo = If(String.IsNullOrEmpty(nota.Nota) AndAlso nota.IdAlinea <> 0, nota.AlineaDescricao, nota.Nota)
                                positiva2p = nota.NotaPositiva
                            Case 3
                                s3periodo = If(String.IsNullOrEmpty(nota.Nota) AndAlso nota.IdAlinea <> 0, nota.AlineaDescricao, nota.Nota)
                                positiva3p = nota.NotaPositiva
                            Case 4
                                s4periodo = If(String.IsNullOrEmpty(nota.Nota) AndAlso nota.IdAlinea <> 0, nota.AlineaDescricao, nota.Nota)
                                positiva4p = nota.NotaPositiva
                        End Select
                        nummomentos += 1
                    Next
                    If pkNivelEnsino = 5 Then
                        Dim nota1f As String = ""
                        Dim nota2f As String = ""
                        Dim ext1f As String = ""
                        Dim ext2f As String = ""
                        Dim notaFinalDisciplina As String = ""
                        Dim nfinal As String = ""
                        If publicar Then
                            ' A numeric final grade below 8 with NotaCIF above 9 shows the CIF as
                            ' '--'. Example: notafinal '7' with NotaCIF 12 gives '--', while '14'
                            ' with NotaCIF 12 gives '12'. A NotaCIF of 0 or empty text leaves it
                            ' blank.
                            If IsNumeric(notafinal) AndAlso CInt(notafinal) < 8 AndAlso disciplina.NotaCIF > 9 Then
                                nfinal = "--"
                            Else
                                If ({"0", ""}).Contains(disciplina.NotaCIF.ToString) = False Then
                                    nfinal = disciplina.NotaCIF.ToString
                                End If
                            End If

                            ' Exam texts equal to '-1', '-2', '0' or '' are left blank.
                            If ({"-1", "-2", "0", ""}).Contains(disciplina.NotaExame) = False Then
                                nota1f = disciplina.NotaExame
                            End If
                            If ({"-1", "-2", "0", ""}).Contains(disciplina.NotaExameFaseDois) = False Then
                                nota2f = disciplina.NotaExameFaseDois
                            End If

                            If ({"-1", "-2", "0", ""}).Contains(disciplina.ExameExterno1F.ToString) = False Then
                                ext1f = disciplina.ExameExterno1F.ToString
                            End If
                            If ({"-1", "-2", "0", ""}).Contains(disciplina.ExameExterno2F.ToString) = False Then
                                ext2f = disciplina.ExameExterno2F.ToString
                            End If
                            If ({"-1", "-2", "0", ""}).Contains(disciplina.NotaFinal) = False Then
                                notaFinalDisciplina = disciplina.NotaFinal
                            End If
                        End If


                        ' The period texts and flags are passed again for the trimester and
                        ' semester slots, so s1periodo also fills NotaPrimeiroTrimestre and
                        ' NotaPrimeiroSemestre.
                        Dim notaController = New AvaliacoesPorDisciplinaLoader.AvaliacaoPorDisciplina(identAluno.NumeroProcesso, turma.AnoLectivo, disciplina.NomeDisciplina, disciplina.Situacao, s1periodo, s2Periodo, s3periodo, nfinal, nota1f, nota2f, notaFinalDisciplina, ext1f, ext2f, positiva1p, positiva2p, positiva3p,
                                                        positiva1p, positiva2p, positiva3p, positiva4p, positiva1p, positiva2p, s1periodo, s2Periodo, s3periodo, s4periodo, s1periodo, s2Periodo)

                        ' The exam row is matched first by discipline, option group and type, then
                        ' by discipline and group alone.
                        Dim dexame As DALDTOs.DTODisciplinaParaExame = disciplinasIngresso.FirstOrDefault(Function(x) x.Pk_Disciplina = disciplina.IdDisciplina AndAlso x.Fk_Grupo = disciplina.IdGrupoOpcaoDisciplinar AndAlso x.Fk_Tipo = disciplina.IdTipoDisciplina)
                        If dexame Is Nothing Then dexame = disciplinasIngresso.FirstOrDefault(Function(x) x.Pk_Disciplina = disciplina.IdDisciplina AndAlso x.Fk_Grupo = disciplina.IdGrupoOpcaoDisciplinar)

                        If dexame IsNot Nothing Then
                            ' Only non-empty phase grades are copied into the new
                            ' NotasPorFaseExame.
                            notaController.CalulaExamesSecundario = New NotasPorFaseExame
                            If Not String.IsNullOrEmpty(dexame.NotaFinal1F) Then notaController.CalulaExamesSecundario.Fase1 = dexame.NotaFinal1F
                            If Not String.IsNullOrEmpty(dexame.NotaFinal2F) Then notaController.CalulaExamesSecundario.Fase2 = dexame.NotaFinal2F
                            If Not String.IsNullOrEmpty(dexame.NotaFinal3F) Then notaController.CalulaExamesSecundario.Fase3 = dexame.NotaFinal3F
                        End If

                        avals.Add(notaController)
                    Else
                        ' Map specific properties        
                        Dim n1exame As String = ""
                        Dim n2exame As String = ""
                        Dim e1ext As String = ""
                        Dim e2ext As String = ""
                        Dim finlm As String = ""
                        Dim ncif As String = ""
                        ' In this branch, CIF and external exam texts stay empty. Exam texts are
                        ' filled only when a period with PeriodoClassico 3 was published.
                        If publicar Then
                            Dim examesService As New TalroZo.EnsinoBasico.ExamesService()
                            ' Item1 and Item2 are shown as the first and second exam. Together
                            ' with Item3, they feed the final-score calculation for this enrolment
                            ' and discipline.
                            Dim scores = examesService.GetScores(identAluno.Pk_IdentAluno, disciplina.IdDisciplina, turma.AnoLectivo, 1)
                            Dim notafinalexamespreguncreados = examesService.GetFinalScoreByMatricula(scores.Item1, scores.Item2, acores, pkNivelEnsino, scores.Item3, turma.AnoLectivo, idMatricula, disciplina.IdDisciplina, disciplina.IdGrupoOpcaoDisciplinar)
                            If ({"-1", "-2", "0", ""}).Contains(scores.Item1) = False Then
                                n1exame = scores.Item1
                            End If
                            If ({"-1", "-2", "0", ""}).Contains(scores.Item2) = False Then
                                n2exame = scores.Item2
                            End If
                            If ({"-1", "-2", "0", ""}).Contains(notafinalexamespreguncreados) = False Then
                                finlm = notafinalexamespreguncreados
                            End If
                        End If


                        avals.Add(New AvaliacoesPorDisciplinaLoader.AvaliacaoPorDisciplina(identAluno.NumeroProcesso,
                                                        turma.AnoLectivo, disciplina.NomeDisciplina, disciplina.Situacao, s1periodo,
                                                         s2Periodo, s3periodo, ncif, n1exame, n2exame, finlm, e1ext, e2ext,
                                                         positiva1p, positiva2p, positiva3p, positiva1p, positiva2p,
                                                         positiva3p, positiva4p, positiva1p, positiva2p, s1periodo, s2Periodo, s3periodo, s4periodo, s1periodo, s2Periodo))
                    End If


                Next
            Next


            Return avals
        End Function
        ''' <summary>
        ''' Lookup tables filled by the constructor. notas maps quantitative/qualitative evaluation
        ''' keys to their values, with key 0 set to '--' when absent. situacoes maps enrolment
        ''' situation keys to trimmed descriptions.
        ''' </summary>
        Dim notas As New Dictionary(Of Integer, String)
        Dim situacoes As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' alineas maps alinea keys to their values and stays empty for non-regular loaders.
        ''' </summary>
        Dim alineas As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' Fk_Ano values that LoadFromRegular sends down the module-based route.
        ''' </summary>
        Dim ANOSVOCACIONAL As Integer() = {48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60, 61, 62}

        ''' <summary>
        ''' Carrega a hash de notas
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadNotasToHash()
            ' Define as notas passiveis de estar pobulada
            notas = (DALENSINOBASICO.DB.Select(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa,
                                                DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor) _
                                          .From(DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa.Schema _
                                          ).ExecuteDataSet.Tables(0)).ToDictionary(Of Integer, String)()

            ' Atribui o zero caso não exista
            If (Not notas.ContainsKey(0)) Then notas.Add(0, "--")
        End Sub
        ''' <summary>
        ''' Carrega a hash de situações na BD
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadSituacoesHash()
            ' Key 0 is added as '--' before the rows. Dictionary.Add throws on a repeated key, so
            ' a row whose key is 0, or missing and read as 0, ends the load with an exception.
            Dim dtQuery As DataTable = _
                DALMISI.DB.Select(DALMISI.SituacaoMatricula.Columns.Pk_SituacaoMatricula,
                    DALMISI.SituacaoMatricula.Columns.Descricao) _
                    .From(DALMISI.SituacaoMatricula.Schema).ExecuteDataSet.Tables(0)

            ' Adiciona valor em branco
            situacoes.Add(0, "--")
            For Each dr As DataRow In dtQuery.Rows
                situacoes.Add(DataRows.Try(dr, "Pk_SituacaoMatricula", 0),
                              Trim(DataRows.Try(dr, "Descricao")))
            Next
        End Sub

        ''' <summary>
        ''' Replaces the alineas field with a new dictionary built from the alinea table's keys and
        ''' values.
        ''' </summary>
        Private Sub LoadAlineasHash()
            alineas = (DALENSINOBASICO.DB.Select(DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea,
                                                DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Valor) _
                                          .From(DALENSINOBASICO.TabelaAvaliacaoAlinea.Schema _
                                          ).ExecuteDataSet.Tables(0)).ToDictionary(Of Integer, String)()
        End Sub
    End Class
End Namespace
