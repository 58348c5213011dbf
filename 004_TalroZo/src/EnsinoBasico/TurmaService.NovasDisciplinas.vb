Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient


Imports ICSharpCode
Imports ServiceStack.Text

Imports MilaLia.Core
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.TurmaDTO
Imports TalroZo.EnsinoBasico.Log
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DAL
Imports TalroZo.DALDTOS
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.DataTypes
Imports MilaLia.Core.Extensions.Collections
Imports GlobalBase
Imports TalroZo.EnsinoBasico.Vocacional
Imports SubSonic
Imports TalroZo.EnsinoBasico.Turma
Imports InovarDal.DALMISI

Namespace EnsinoBasico
    Partial Public Class TurmaService

#Region "Nova Carga horária dos Cursos (Cargas horárias diferentes)"

        ''' <summary>
        ''' Método que retorna um dicionário com o Token de Disciplinas deste Curso e o número de alunos dele (Respeitando os alunos matriculados) , para definir a Sala de aula.
        ''' </summary>
        Public Function DaDicComNumeroAlunosPorDisciplina(ByVal idTurma As Integer) As Dictionary(Of Int32, Int32)
            Dim situacoesMatriculado() As Int32 = (New GLOBAL_.UtilService).GetSituacoesMatriculado


            ' Distinct on matrix plus enrollment line counts each enrollment line once per matrix.
            ' Both the line's situation and the enrollment's situation must be in the enrolled
            ' set.
            Dim tabela = DALENSINOBASICO.DB.Select("Distinct " & OfertaCurricular.Columns.Fk_MatrizCurricular, LinhaMatricula.Columns.Pk_LinhaMatricula) _
                            .From(Turma.Schema) _
                            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                            .Where(Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(situacoesMatriculado) _
                            .And(Matricula.Columns.Fk_SituacaoDaMatricula).In(situacoesMatriculado) _
                            .ExecuteDataSet.Tables(0)

            Dim dic As New Dictionary(Of Int32, Int32)

            ' Counts rows per matrix. For example, rows (5,101), (5,102) and (7,103) give {5: 2,
            ' 7: 1}. Matrices with no enrolled students are left out of the dictionary.
            Dim lMatrizCurriculares = Distinct(Of Int32)(tabela, OfertaCurricular.Columns.Fk_MatrizCurricular)

            For Each item In lMatrizCurriculares
                ' The filter is built by concatenating the integer key into a DataTable.Select
                ' expression.
                dic.Item(item) = tabela.Select(OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & item).Length
            Next

            Return dic
        End Function

#End Region

#Region "Gravar Carga Horária do Curso"


#Region "Gravar nova disciplina na turma"

        ''' <summary>
        ''' é usado para gravar novas disciplinas num ano de escolaridade dentro das turmas.
        ''' esta método só é executado se a propriedade CurriculosService.CentroSobreposicoesEDisciplinasModificaveis = true (Está desligado por defeito)
        ''' </summary>
        ''' <param name="pksTurmas">pkTurmas</param>
        ''' <param name="disciplinas">Disciplinas que devem ser gravadas nas turmas, normalmente o resultado da comparação das disciplinas do Curso com a do ano de escolaridade</param>
        ''' <param name="forcarInsercaoNaTurma">Pode ter o valor False se e só se as disciplinas passadas tiverem carga horaria definida (Por ex as AECs não têm, é NULL)</param>
        ''' <param name="user">Utilizador para os Logs</param>
        ''' <param name="ip">IP do utilizador para os Logs</param>
        Public Sub GravarNovasDisciplinasNasTurmas(pksTurmas As IEnumerable(Of Int32), disciplinas As IEnumerable(Of TalroZo.EnsinoBasico.MatrizCurricularCurso.DTO.MatrizCurso), forcarInsercaoNaTurma As Boolean, user As String, ip As String)
            ' Each class is handled on its own with the same subject list and the same forcing
            ' flag.
            For Each pkTurma In pksTurmas
                GravarNovasDisciplinasNaTurma(pkTurma, disciplinas, forcarInsercaoNaTurma, user, ip)
            Next
        End Sub

        ''' <summary>
        ''' é usado para gravar novas disciplinas num ano de escolaridade dentro das turmas.
        ''' esta método só é executado se a propriedade CurriculosService.CentroSobreposicoesEDisciplinasModificaveis = true (Está desligado por defeito)
        ''' </summary>
        ''' <param name="anoLectivo">Ano lectivo a que as turmas pertencem</param>
        ''' <param name="disciplinas">Disciplinas que devem ser gravadas nas turmas, normalmente o resultado da comparação das disciplinas do Curso com a do ano de escolaridade</param>
        ''' <param name="forcarInsercaoNaTurma">Pode ter o valor False se e só se as disciplinas passadas tiverem carga horaria definida (Por ex as AECs não têm, é NULL)</param>
        ''' <param name="user">Utilizador para os Logs</param>
        ''' <param name="ip">IP do utilizador para os Logs</param>
        Public Sub GravarNovasDisciplinasNasTurmas(anoLectivo As Int32, nivel As NivelEnsino, disciplinas As IEnumerable(Of TalroZo.EnsinoBasico.MatrizCurricularCurso.DTO.MatrizCurso), forcarInsercaoNaTurma As Boolean, user As String, ip As String)
            ' Runs the per-class insertion for every class that DaListaTurmas returns for this
            ' school year and level.
            For Each pkTurma In DaListaTurmas(1, anoLectivo, nivel)
                GravarNovasDisciplinasNaTurma(pkTurma.PK_Turma, disciplinas, forcarInsercaoNaTurma, user, ip)
            Next
        End Sub

        Public Sub GravarNovasDisciplinasNaTurma(pkTurma As Integer, disciplinas As IEnumerable(Of TalroZo.EnsinoBasico.MatrizCurricularCurso.DTO.MatrizCurso), forcarInsercaoNaTurma As Boolean, user As String, ip As String)
            ' An empty list returns before the class and its services are loaded.
            If disciplinas.Count = 0 Then Return
            Dim svcCurriculo As New CurriculosService
            Dim svcNovoLayoutTurmas As New TurmaServiceNovoLayout
            Dim svcUtil As New UtilService
            Dim svcCurso As New TalroZo.EnsinoBasico.Vocacional.CursoService

            Dim aTurma As New Turma(pkTurma)
            Dim cursoDaTurma As DTOCursoTurma = svcCurriculo.DaCursoDaTurma(pkTurma)
            Dim disciplinasCurso As IEnumerable(Of DisciplinaDaMatrizCurricularDoAno) = svcCurriculo.ListarMatrizDisponivel(aTurma.Fk_Ano, cursoDaTurma.PK_Curso)

            Dim ofertasCurriculares As OfertaCurricularCollection = (New OfertaCurricularCollection).Where(OfertaCurricular.Columns.Fk_Turma, pkTurma).Load
            Dim hsLetivos As Dictionary(Of NivelEnsino, Boolean) = svcNovoLayoutTurmas.VerificaAnoTurmaPelaTurma(pkTurma)
            ' Minutes per lesson period, used to convert the course's hours into periods for
            ' CEF/UFCD and vocational subjects.
            Dim minutos As Integer = DaMinutosCadaTempoLectivo(pkTurma)

            For Each novaDisciplina In disciplinas
                'verificar se já não existe oferta curricular na turma
                Dim disciplinaMatrizCurr As DisciplinaDaMatrizCurricularDoAno = disciplinasCurso.FirstOrDefault(Function(x) x.PK_MatrizCurricular = novaDisciplina.PK_MatrizCurricular)
                ' A subject that is not in the year's available matrix for the class's course is
                ' ignored.
                If disciplinaMatrizCurr Is Nothing Then
                ElseIf Not forcarInsercaoNaTurma AndAlso disciplinaMatrizCurr.CargaHoraria < 0.1 Then
                    Continue For
                Else
                    ' The existing offers are loaded once before the loop. A subject that already
                    ' has an offer in the class is skipped, so repeating the call adds nothing
                    ' new.
                    Dim ofertasCurrExistentes As IEnumerable(Of OfertaCurricular) = From x In ofertasCurriculares Where x.Fk_MatrizCurricular = disciplinaMatrizCurr.PK_MatrizCurricular
                    If ofertasCurrExistentes.Count > 0 Then
                        Continue For
                    Else

                        Dim oferta As New OfertaCurricular
                        oferta.CargaHorariaSemanal = disciplinaMatrizCurr.CargaHoraria
                        ' When both flags are set, the CEF branch wins. Only vocational and CEF
                        ' classes replace the load copied from the matrix.
                        If hsLetivos(NivelEnsino.Vocacional) OrElse hsLetivos(NivelEnsino.CEF) Then
                            If hsLetivos(NivelEnsino.CEF) Then
                                ' A CEF subject with UFCDs takes its periods from the course
                                ' service. Otherwise the hours are converted with the class's
                                ' period length.
                                If ServiceCEF.GetCursoMatrizUsaUFCDs(cursoDaTurma.PK_Curso, disciplinaMatrizCurr.PK_MatrizCurricular) Then
                                    Dim cargaHoraria As CursoService.CargaHorasTempos = svcCurso.ListarCargaDaDisciplinaNoCurso(disciplinaMatrizCurr.PK_MatrizCurricular, minutos, hsLetivos(NivelEnsino.CEF))
                                    oferta.CargaHorariaSemanal = cargaHoraria.Tempos
                                Else
                                    oferta.CargaHorariaSemanal = svcUtil.CalculaTempoDaTurma(disciplinaMatrizCurr.CargaHoraria, pkTurma)
                                End If
                                oferta.MaximoFaltas = svcUtil.DaNumeroMaximoFaltas_CEF(disciplinaMatrizCurr.PK_MatrizCurricular)
                            Else
                                Dim cargaHoraria As CursoService.CargaHorasTempos = svcCurso.ListarCargaDaDisciplinaNoCurso(disciplinaMatrizCurr.PK_MatrizCurricular, minutos, hsLetivos(NivelEnsino.CEF))
                                oferta.CargaHorariaSemanal = cargaHoraria.Tempos
                                oferta.MaximoFaltas = svcCurso.ListarMaximoFaltas(disciplinaMatrizCurr.PK_MatrizCurricular, pkTurma)
                            End If
                        Else
                            ' Regular subjects allow twice the weekly load in absences, e.g. a
                            ' weekly load of 3 gives a limit of 6.
                            oferta.MaximoFaltas = disciplinaMatrizCurr.CargaHoraria * 2
                        End If

                        oferta.Fk_MatrizCurricular = disciplinaMatrizCurr.PK_MatrizCurricular
                        oferta.Fk_Turma = pkTurma
                        ' The offer is saved first so that Pk_OfertaCurricular exists before the
                        ' shift that references it is created.
                        oferta.Save(UtilService.BuildBySubSonic(user, ip, 50))

                        ' Every new offer gets a single shift numbered 1. Enrollment lines join to
                        ' OfertaTurno, so an offer without a shift cannot be counted in
                        ' DaDicComNumeroAlunosPorDisciplina.
                        Dim ofT As New OfertaTurno
                        ofT.Fk_OfertaCurricular = oferta.Pk_OfertaCurricular
                        ofT.Numero = 1
                        ofT.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    End If
                End If
            Next


        End Sub

        ''' <summary>
        ''' Método que para uma turma devolve para cada MatrizCurricular id a equivalente ofertaCurricular e turma
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ListarIDsReferentesAMatrizEOfertasDaTurma(ByVal pkTurma As Int32) As List(Of EnsinoBasico.TurmaDTO.MatrizOfertaCurricularDaTurma)

            ' One row per shift, so a subject offered in two shifts appears twice.
            Return DALENSINOBASICO.DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                                      OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                                      OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno",
                                      MatrizCurricular.Columns.Fk_Disciplina & " PK_Disciplina",
                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar",
                                      OfertaTurno.Columns.Numero & " NumeroTurno") _
                        .From(MatrizCurricular.Schema) _
                        .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                        .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                        .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                        .ExecuteTypedList(Of EnsinoBasico.TurmaDTO.MatrizOfertaCurricularDaTurma)()
        End Function

        ''' <summary>
        ''' Método que é chamado quando se altera a matriz Curricular no formulário
        ''' da turma por parte do boletim e do utilizador que não é técnico.
        ''' Só pode ser chamado por um projeto que seja execute com permissões de Admin
        ''' </summary>
        ''' <param name="pksTurmas"></param>
        ''' <remarks></remarks>
        Public Sub GravarCargaHorariaDoCursoNasTurmas(pksTurmas As IEnumerable(Of Integer), user As String, ip As String)
            ' The WHERE clause is added as raw SQL after BuildSqlStatement. Matching
            ' DistribuicaoCurricular's year to the class's year keeps only the load defined for
            ' the school year the class belongs to.
            Using t As DataTable = Q(CType(2, BdItem),
                                     DALENSINOBASICO.DB.Select(DistribuicaoCurricular.Columns.CargaHoraria & " CargaHoraria",
                                                          OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                                                          Turma.Columns.Pk_Turma & " PK_Turma",
                                                          MatrizCurricular.Columns.Fk_Curso & " FK_Curso",
                                                          MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina",
                                                          MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular") _
                                                   .From(MatrizCurricular.Schema) _
                                                   .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                   .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                   .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement &
                                                      " WHERE " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " = " & Turma.Fk_AnoColumn.QualifiedName & " AND " & Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas, ""),
                                     SQL.EmptyParam)


                Dim svcLog As New LogService(user, ip)
                Dim svcUtil As New UtilService
                Dim svcNovoLayoutTurmas As New TurmaServiceNovoLayout

                Dim svcCurso As New TalroZo.EnsinoBasico.Vocacional.CursoService

                For Each dr As DataRow In t.Rows
                    ' The level is worked out per row from that row's course, so one call can mix
                    ' classes from different courses.
                    Dim lHsLetivos As Dictionary(Of NivelEnsino, Boolean) = svcNovoLayoutTurmas.VerificaNivelPeloCurso(dr.Try("FK_Curso", 0))
                    Dim cargaHoraria As Double = dr.Try("CargaHoraria", 0.0)
                    Dim pkTurma As Int32 = dr.Try("PK_Turma", 0)


                    ' Rows outside vocational courses with a weekly load of zero are skipped, and
                    ' a missing CargaHoraria reads as 0.0 here. Vocational rows go on even at
                    ' zero, because their load and absence limit come from the course service
                    ' below.
                    If (Not lHsLetivos(NivelEnsino.Vocacional)) AndAlso (cargaHoraria = 0.0) Then
                        'Um CEF não tem CargaHoraria, nem maximo de faltas, cada ufcd tem e blá blá
                        ' Cargas nulas não devem contar no cálculo
                        Continue For
                    Else

                        ' The offer is reloaded by its key. IsNew means the key did not resolve to
                        ' a row, for example when it defaulted to 0.
                        Dim oferta As New OfertaCurricular(dr.Try("PK_OfertaCurricular", 0))
                        If oferta.IsNew Then
                            Continue For 'existe um erro
                        End If

                        Dim cargaLog As New CargaHorariaDoCursoGravadaNasTurmas

                        Dim DTO As New CargaHorariaDoCursoGravadaNasTurmas.DTO
                        Dim turmaDaOferta As New Turma(oferta.Fk_Turma)
                        Dim ano As New NomeAnoEscolar(turmaDaOferta.Fk_Ano)
                        DTO.ATurma.IdTurma = oferta.Fk_Turma
                        DTO.ATurma.DesignacaoTurma = turmaDaOferta.Designacao
                        DTO.ATurma.Ano = ano.NomeAbreviadoParaTurma
                        DTO.ATurma.IdAno = turmaDaOferta.Fk_Ano

                        Dim matriz As New MatrizCurricular(oferta.Fk_MatrizCurricular)
                        Dim disciplinaDaMatriz As New Disciplina(matriz.Fk_Disciplina)
                        DTO.ADisciplina.IdDisciplina = matriz.Fk_Disciplina
                        DTO.ADisciplina.NomeDisciplina = disciplinaDaMatriz.NomeExtenso
                        DTO.ADisciplina.IdGrupoOpcaoDisciplinar = matriz.Fk_GrupoOpcaoDisciplinar
                        ' This captures the weekly load before it is recalculated, so the log
                        ' entry keeps the previous value.
                        DTO.ACargaSemanal.CargaHorariaSemanal = oferta.CargaHorariaSemanal

                        Dim maximoFaltas As Double = 0
                        ' CEF takes its absence limit per matrix, and the rest derive it from the
                        ' weekly load.
                        If lHsLetivos(NivelEnsino.CEF) Then
                            maximoFaltas = svcUtil.DaNumeroMaximoFaltas_CEF(dr.Try("PK_MatrizCurricular", 0))
                        Else
                            maximoFaltas = svcUtil.DaNumeroMaximoFaltas(cargaHoraria, 1)
                        End If

                        oferta.MaximoFaltas = maximoFaltas
                        oferta.CargaHorariaSemanal = cargaHoraria

                        ' These branches overwrite the values set just above. Vocational replaces
                        ' both the weekly load and the absence limit. CEF replaces only the weekly
                        ' load and keeps the CEF absence limit from the previous step.
                        If lHsLetivos(NivelEnsino.Vocacional) Then
                            Dim cargaHoras As CursoService.CargaHorasTempos = svcCurso.ListarCargaDaDisciplinaNaTurma(
                                                                                                dr.Try("FK_Disciplina", 0),
                                                                                                pkTurma,
                                                                                                False)
                            Dim maximoFaltasVocacionais As Int32 = svcCurso.ListarMaximoFaltas(dr.Try("PK_MatrizCurricular", 0), pkTurma)
                            oferta.CargaHorariaSemanal = cargaHoras.Tempos
                            oferta.MaximoFaltas = maximoFaltasVocacionais
                        ElseIf lHsLetivos(NivelEnsino.CEF) Then
                            ' Here the UFCD check is keyed by class and subject, while adding a
                            ' new subject checks it by course and matrix.
                            If ServiceCEF.GetTurmaDisciplinaUsaUFCDs(pkTurma, dr.Try("FK_Disciplina", 0)) Then
                                'so no caso das turmas/classes/curso/oferta é que vão pela loucura das UFCDs
                                Dim cargaHoras As CursoService.CargaHorasTempos = svcCurso.ListarCargaDaDisciplinaNaTurma(
                                                                                                    dr.Try("FK_Disciplina", 0),
                                                                                                    pkTurma,
                                                                                                    True)
                                oferta.CargaHorariaSemanal = cargaHoras.Tempos
                            Else
                                oferta.CargaHorariaSemanal = svcUtil.CalculaTempoDaTurma(cargaHoraria, pkTurma)
                            End If
                        End If

                        ' The dirty check has to run before Save. Only offers whose values
                        ' actually changed get a log entry, but Save is still called for every
                        ' row.
                        If oferta.IsDirty Then
                            cargaLog.SetLog(DTO, user, ip)
                        End If
                        oferta.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    End If
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Método que é chamado quando se altera a matriz Curricular no formulário
        ''' da turma por parte do boletim e do utilizador que não é técnico
        ''' Só pode ser chamado por um projeto que seja execute com permissões de Admin
        ''' </summary>
        ''' <param name="anoLectivo"></param>
        ''' <param name="pkCurso"></param>
        ''' <remarks></remarks>
        Public Sub GravarCargaHorariaDoCursoNasTurmas(anoLectivo As Int32, pkCurso As Int32, user As String, ip As String)
            Using t As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma & " PK_Turma") _
                                .From(MatrizCurricular.Schema) _
                                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkCurso).ExecuteDataSet.Tables(0)

                ' Distinct makes each class get processed once, even when several of its matrices
                ' belong to the course. The overload that is called then recalculates every offer
                ' of those classes, not only this course's.
                GravarCargaHorariaDoCursoNasTurmas(Distinct(t, "PK_Turma"), user, ip)
            End Using
        End Sub

#End Region

#End Region


#Region "Listar Responsável pelo Curso das Turmas"

        ''' <summary>
        ''' Método que devolve o nome do delegado de turma.
        ''' Retornando apenas o primeiro encontrado, já que no backoffice só é permitido adicionar um delegado de turma.
        ''' </summary>
        ''' <param name="idTurma">Identificador da Turma</param>
        Public Function DaNomeDelegadoDeTurma(ByVal idTurma As Integer) As String
            ' ExecuteScalar takes the first row only. With no delegate it yields 0, which returns
            ' "".
            Dim pkAluno As Integer = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno) _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
                .And(Matricula.Columns.DelegadoTurma).IsNotEqualTo(0) _
                .And(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteScalar(Of Integer)()

            If pkAluno = 0 Then
                Return ""
            Else
                Dim aluno As New IdentAluno(pkAluno)
                Return aluno.Nome
            End If
        End Function

        ''' <summary>
        ''' Método que devolve o nome do subdelegado de turma.
        ''' Retornando apenas o primeiro encontrado, já que no backoffice só é permitido adicionar um delegado de turma.
        ''' </summary>
        ''' <param name="idTurma">Identificador da Turma</param>
        Public Function DaNomeSubDelegadoDeTurma(ByVal idTurma As Integer) As String
            ' Same as for the delegate, but filtered on SubdelegadoTurma. With no subdelegate it
            ' returns "".
            Dim pkAluno As Integer = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno) _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6) _
                .And(Matricula.Columns.SubdelegadoTurma).IsNotEqualTo(0) _
                .And(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteScalar(Of Integer)()

            If pkAluno = 0 Then
                Return ""
            Else
                Dim aluno As New IdentAluno(pkAluno)
                Return aluno.Nome
            End If
        End Function

#End Region


        Public Function ListarDisciplinasEModulosDaTurma(pkTurma As Int32) As IEnumerable(Of DTODisciplinaModuloDaTurma)
            Dim aTurma As New Turma(pkTurma)
            ' Inner joins to the modules and their distribution keep only subjects that have
            ' non-deleted modules with positive load in the class's year and are shown on the
            ' grade sheet. Subjects without modules are left out.
            Dim retorno = DALENSINOBASICO.DB.Select("DISTINCT " & OfertaCurricular.Columns.Fk_Turma & " PK_Turma",
                       Disciplina.Columns.Pk_Disciplina & " PK_Disciplina",
                       MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " PK_GrupoOpcaoDisciplinar",
                       MatrizCurricular.Columns.Pk_MatrizCurricular & " PK_MatrizCurricular",
                       OfertaCurricular.Columns.Pk_OfertaCurricular & " PK_OfertaCurricular",
                       OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno",
                       OfertaTurno.NumeroColumn.QualifiedName & " Turno",
                       Disciplina.Columns.NomeExtenso & " Disciplina",
                       Disciplina.Columns.Sigla & " SiglaDisciplina",
                       MatrizModuloVocacional.Columns.Pk_MatrizModuloVocacional & " PK_MatrizModuloVocacional",
                       MatrizModuloVocacional.NumeroColumn.QualifiedName & " NumeroModulo",
                       MatrizModuloVocacional.Columns.Descricao & " ModuloVocacional",
                       MatrizCurricular.Columns.Ordem & " Ordem"
                       ).
                From(Disciplina.Schema).
                InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(MatrizModuloVocacional.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(DistribuicaoModuloVocacional.Fk_MatrizModuloVocacionalColumn, MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn).
                Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                And(MatrizModuloVocacional.Columns.DeletedOn).IsNull.
                And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0).
                And(DistribuicaoModuloVocacional.Columns.Fk_Ano).IsEqualTo(aTurma.Fk_Ano).
                And(DistribuicaoModuloVocacional.Columns.CargaHoraria).IsGreaterThan(0).
                ExecuteTypedList(Of DTODisciplinaModuloDaTurma)()

            ' One lookup per distinct option group, instead of one per row.
            Dim dicGop As Dictionary(Of Integer, GrupoOpcaoDisciplinar) = UtilService.HashGrupoOpcaoDisciplinar(retorno.Distinct(Function(x) x.PK_GrupoOpcaoDisciplinar))

            For Each item In retorno
                Dim gop = dicGop.Try(item.PK_GrupoOpcaoDisciplinar, New GrupoOpcaoDisciplinar)
                ' A group missing from the lookup yields an empty object. In Visual Basic, Nothing
                ' compares equal to "", so a missing abbreviation is also skipped.
                If gop.Abreviatura = "" Then
                    Continue For
                End If
                ' Appends the group abbreviation to the name, e.g. "Inglês" with "A" becomes
                ' "Inglês (A)". The list items are changed in place.
                item.Disciplina &= " ({0})".FormatWith(gop.Abreviatura)
            Next

            Return From x In retorno Order By x.Ordem, x.NumeroModulo

        End Function

        Public Function VerificaSeTurmaEPrimeiroDeVariosAnosCEF(pkTurma As Int32) As Boolean
            Dim aTurma As New Turma(pkTurma)

            Return VerificaSeTurmaEPrimeiroDeVariosAnosCEFPeloPkAno(aTurma.Fk_Ano)
        End Function


        Public Function VerificaSeTurmaEPrimeiroDeVariosAnosCEFPeloPkAno(pkAno As Int32) As Boolean

            'Os codigos sao na ordem certa sao:
            '7 - 1 ano:      '7, 14, 42 (7ano, 8ano, 9ano), Codigo PorPortaria = 18
            '10 - 1 ano:     '10, 21 (10ano, 11ano)- Codigo PorPortaria= 21
            'A partir dai ja existe outra disciplina agora chamada PROGRAMA VIC FASES I, II e III - PorPortaria = 42 é o que esta nas turmas 1,2 e 3

            Return pkAno.IsIn(18, 21, 42)
        End Function

        Public Function ListarPKTurmaPelaOfertaTurno(pkOfertaTurno As Int32) As Int32
            Dim oferta As New OfertaTurno(pkOfertaTurno)
            Dim ofertaCurric As New OfertaCurricular(oferta.Fk_OfertaCurricular)

            Return ofertaCurric.Fk_Turma
        End Function

    End Class
End Namespace
