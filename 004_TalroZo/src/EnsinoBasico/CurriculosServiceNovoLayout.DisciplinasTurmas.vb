Imports System.Collections.Generic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports i9.relatorios.consulta
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Converters
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports System.Collections

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>
        ''' For each selected class and each matrix entry, this creates one curricular offer and a
        ''' single shift numbered 1. It then enrols every enrolment of that class in the new shift,
        ''' unless the subject is one of the course's instrument subjects. Nothing happens when
        ''' either list is empty.
        ''' </summary>
        Public Sub AdicionaDisciplinasNasTurmasEMatriculaAlunos(lpksTurmas As IEnumerable(Of Integer), lpksMatrizCurricular As IEnumerable(Of Integer), user As String, ip As String)

            If lpksTurmas.Count() = 0 Then Return
            If lpksMatrizCurricular.Count() = 0 Then Return

            'Vai sacar as matriculas, das matriculas vai saber em que pk_curso, fk_modelo_ensino, fk_area_estudo, fk_grupo_opcao_disciplinar
            'esta, se for turma partilhada, cada disciplina partilhada pode ir a partir de grupos de opcao diferentes e modelos de ensino diferentes
            'assim, a melhor solucao para nao complicar muito, vamos tratar apenas de adicionar disciplinas existentes na matriz
            'continuando com oferta_curricular = 1 e oferta_turno = 1

            '2025/05/22 Já nao faz sentido adicionar disciplinas a partir de uma adesao a Matriz
            'Quando estimos a proatividade de marcar aos alunos do Galmelio+ todas as disciplinas que nao tem negativa, agora ja nao faz sentido ir buscar nos alunos
            'as disciplinas do percurso deles. Isto porque pode nao haver atualizacao de matriz com updates online e nesses casos o ficheiro de implementacao tb nao
            'cria disciplinas novas ou disciplinas para o percurso de certo aluno - ex: disciplinas por aluno para zonas piloto
            'Assim, criamos uma lista para as disciplinas da matriz, a partir dos Grupos de opcao das matrizes das turmas

            '1. Cruzar as turmas com as matriculas
            Dim dtMatriculas = DB.Select({Matricula.Columns.Pk_Matricula + " PK_Matricula",
                                          Matricula.Columns.Fk_Turma + " FK_Turma"}) _
                                .From(Matricula.Schema) _
                                .Where(Matricula.Columns.Fk_Turma).In(lpksTurmas) _
                                .ExecuteDataSet().Tables(0)

            Dim dicTransitaMatricula = New MatriculasNovoLayoutService().DaEstadoTransitaPelasMatriculas(dtMatriculas.Distinct(Matricula.Columns.Pk_Matricula))

            '2. Ir buscar as turmas que selecionamos e que vao ser as que vao levar com as disciplinas necessarias
            Dim collTurmas = New TurmaCollection().Where(Turma.Columns.Pk_Turma, SubSonic.Comparison.In, lpksTurmas).Load()

            '3. Ver que faltas existem dentro da tmcurricular
            Dim spDisciplinasExistentes = DB.Select({DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular + " PK_MatrizCurricular",
                                                     DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina + " FK_Disciplina",
                                                     DistribuicaoCurricular.Columns.CargaHoraria + " CargaHoraria",
                                                     DistribuicaoCurricular.Columns.Fk_Ano + " FK_Ano"}) _
                                                 .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                                                 .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                 .Where(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular).In(lpksMatrizCurricular).And(DistribuicaoCurricular.Columns.Fk_Ano) _
                                                 .In((From x In collTurmas Select x.Fk_Ano))
            Dim dtDisciplinasExistentes = spDisciplinasExistentes.ExecuteDataSet().Tables(0)

            ' Existing offers are read once, before the loop. An entry is skipped when the class
            ' already has an offer for the same matrix entry.
            Dim cOfertaExistente = New OfertaCurricularCollection().Where(OfertaCurricular.Columns.Fk_Turma, SubSonic.Comparison.In, lpksTurmas).Load()

            Dim linhasMatriculasInsert As LinhaMatriculaCollection = New LinhaMatriculaCollection()

            'anos que sao atribuidas por default disciplinas, quando nao estao definidas as ofertas das disciplinas
            Dim arrAnosPorDefaultParaAtribuirDisciplinas() As Integer = {1, 2, 3, 4, 39, 40, 41}

            For Each turma In collTurmas
                Dim idTurma = turma.Pk_Turma

                'segundo o id da turma vai perceber que disciplinas - as que o gabinete atribuiu -, podemos juntar a cada turma
                Dim lIdsDisciplinasAdicionaveisNaTurma As List(Of Integer) = TalroZo.CursoArtisticoHelper.IdsDisciplinasInstrumentoDoCurso(CurriculosService.GetCodigoInternoCursoDaTurma(idTurma))

                For Each iMC In lpksMatrizCurricular
                    'Se o aluno ja tiver esta disciplina, nao vamos adicionar o que ele tem dentro da linha de matricula
                    Dim idOfertaC = iMC

                    If cOfertaExistente.Where(Function(x) x.Fk_MatrizCurricular = idOfertaC AndAlso x.Fk_Turma = idTurma).Count > 0 Then _
                        Continue For

                    'Ver qual a disciplina que queremos adicionar
                    Dim dr = dtDisciplinasExistentes.Select("PK_MatrizCurricular = " & idOfertaC & " AND FK_Ano = " & (turma.Fk_Ano))
                    Dim cargaHoraria As Double = 0
                    ' The hours come from the distribution row of this matrix entry and the
                    ' class's year. With no such row, the hours stay 0 and the entry is skipped
                    ' below. Anything under 0.1 counts as no hours.
                    If dr.Length > 0 Then cargaHoraria = dr(0).Try("CargaHoraria", 0.0)

                    'se nao tiver nenhuma carga horaria nao se adicionada
                    If cargaHoraria < 0.1 Then
                        Continue For
                    End If

                    Dim pkDisciplinaAVerificar = If(dr.Length > 0, dr(0).Try("FK_Disciplina", 0), 0)

                    Dim podeAdicionarDiretaNaOT As Boolean = lIdsDisciplinasAdicionaveisNaTurma.Contains(pkDisciplinaAVerificar)

                    'como a matriz ja foi criada para cada disciplina em cada ano de escolaridade, entoa podemos transitar as disciplinas
                    Dim ofCur As New OfertaCurricular
                    ofCur.CargaHorariaSemanal = cargaHoraria
                    ofCur.Fk_MatrizCurricular = idOfertaC
                    ofCur.Fk_Turma = turma.Pk_Turma

                    ' The offer must be saved first. Its new key is what the shift refers to.
                    ofCur.Save(UtilService.BuildBySubSonic(user, ip, 50))

                    Dim otT As New OfertaTurno
                    otT.Fk_OfertaCurricular = ofCur.Pk_OfertaCurricular
                    otT.Numero = 1
                    ' The shift is saved before the enrolment lines, because they take its key.
                    otT.Save(UtilService.BuildBySubSonic(user, ip, 50))

                    ' Instrument subjects of the course get the offer and the shift, but no
                    ' student is enrolled in them here.
                    If podeAdicionarDiretaNaOT Then
                        Continue For
                    End If
                    'Queremos agora trasitar a disciplina du aos das turmas
                    For Each dRow In dtMatriculas.Select("FK_Turma = " & turma.Pk_Turma)
                        Dim lm As New LinhaMatricula
                        lm.DataSituacaoHasValue = False
                        lm.Fk_Matricula = dRow.Try("PK_Matricula", 0)
                        lm.Fk_OfertaTurno = otT.Pk_OfertaTurno
                        lm.Fk_SituacaoMatricula = 1

                        ' Transit defaults to true only for the years in the array above. A state
                        ' found for the enrolment in dicTransitaMatricula overrides that default.
                        Dim transita As Boolean = arrAnosPorDefaultParaAtribuirDisciplinas.Contains(turma.Fk_Ano)

                        If dicTransitaMatricula.ContainsKey(lm.Fk_Matricula) Then
                            transita = dicTransitaMatricula(lm.Fk_Matricula)
                        End If

                        lm.TransitaAno = transita

                        linhasMatriculasInsert.Add(lm)
                    Next
                Next
            Next

            ' Offers and shifts were already saved one by one in the loop. Only the enrolment
            ' lines are written in this single batch.
            linhasMatriculasInsert.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Each key of hashOferta must read "matrix#year", and each value is the new weekly hours
        ''' for that matrix in that year. For example, key "120#7" with value 2,5 updates matrix 120
        ''' in every class of year 7 for anoLectivo. A key without "#" throws when it is split.
        ''' </summary>
        Public Sub ActualizaCargaHorariaNasTurmas(hashOferta As Dictionary(Of String, Double), anoLectivo As Integer)
            If hashOferta.Count() = 0 Then Return
            Dim turmaService = New TurmaServiceNovoLayout()

            Dim iEnumerable = (From x In hashOferta.Keys Select x.Split("#"c)(1))

            Dim dt As Data.DataTable = DB.Select({Turma.Columns.Pk_Turma + " Pk_Turma",
                                                  Turma.Columns.Fk_Ano + " Fk_Ano"}).
                                                           From(Turma.Schema).
                                                           Where(Turma.Columns.Fk_Ano).
                                                           In(iEnumerable).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)

            Dim sqlUpdates = ""
            For Each item In hashOferta
                Dim pkMC = item.Key.Split("#"c)(0)
                Dim pkAno = item.Key.Split("#"c)(1)

                'ir a uma turma com o ano que definimos por pkAno e que tenha o nivel a partir do valor que vimos no dic
                Dim dic = turmaService.VerificaNivelPeloAno(CInt(pkAno))

                'saber se nesta turma nos vamos ter que ver as directivas do CEF
                Dim maxFaltas As Double = 0
                ' CEF years take their absence limit from the matrix entry. All other years derive
                ' it from the new weekly hours.
                If dic(NivelEnsino.CEF) Then
                    maxFaltas = New UtilService().DaNumeroMaximoFaltas_CEF(CInt(pkMC))
                Else
                    maxFaltas = New UtilService().DaNumeroMaximoFaltas(item.Value, 1)
                End If

                'Se estamos a alterar cargas horarias para uma disciplina x, temos de ir buscar o pkMC que temos no item.key e atualiza para alterar o item.value
                For Each dr In dt.Select("Fk_Ano = " & pkAno)
                    ' CStr follows the current culture, so a decimal comma is swapped for a dot
                    ' before going into the SQL text. For example, 2,5 becomes 2.5. Matrix and
                    ' class ids pass through CInt, so only integers reach the statement. One
                    ' UPDATE is built per matching class.
                    sqlUpdates += "UPDATE " & Tables.OfertaCurricular & " SET " &
                        OfertaCurricular.Columns.CargaHorariaSemanal & " = " & Replace(CStr(item.Value), ",", ".") & ", " &
                        OfertaCurricular.Columns.MaximoFaltas & " = " & Replace(CStr(maxFaltas), ",", ".") & ", " &
                        OfertaCurricular.Columns.ModifiedOn & " = GETDATE()" &
                        " WHERE " &
                        OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & CStr(CInt(pkMC)) &
                        " AND " & OfertaCurricular.Columns.Fk_Turma & " = " & CInt(dr("Pk_Turma")) & "; "
                Next
            Next

            ' If no class of the given years exists in anoLectivo, nothing is executed.
            If sqlUpdates = "" Then Return
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlUpdates, SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' A true value opens the course. Its start is pulled back to anoLectivo if it starts
        ''' later, and its end is set to 0. A false value closes it with the previous year as the
        ''' end, so anoLectivo 2024 gives 2023. The start is left as it is.
        ''' </summary>
        Public Sub AlteraEstadoCursos(cursos As Dictionary(Of Integer, Boolean), anoLectivo As Integer, user As String, ip As String)
            Dim coll = New CursoCollection()
            For Each item In cursos
                Dim curso = New Curso(item.Key)

                If item.Value AndAlso curso.AnoLectivoInicio > anoLectivo Then _
                    curso.AnoLectivoInicio = anoLectivo

                curso.AnoLectivoFim = If(item.Value, 0, anoLectivo - 1)

                coll.Add(curso)
            Next
            coll.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        Public Sub GravaMatrizEDistribuicaoNovasDisciplinas(lista As Dictionary(Of Integer, String), pkCurso As Integer, fkEscola As Integer, ordem As Integer, anoLectivo As Integer, pkTurma As Integer, user As String, ip As String)
            'Vamos usar para isto o matrizCursoService
            Dim mm = New MatrizCurricularCurso.Service(user, ip)
            ' Only the keys of lista are used, as subject ids. The service receives them for
            ' pkCurso and anoLectivo.
            mm.GravarNovasDisciplinasNoCurso((From x In lista Select New MatrizCurricularCurso.DTO.MatrizCurso With {.PK_Disciplina = x.Key}), pkCurso, anoLectivo)
        End Sub

        ''' <summary>
        ''' Returns 0 when the shift has no matching offer, because Nothing in an Integer function
        ''' is 0.
        ''' </summary>
        Public Function DaPKGrupoOpcaoDisciplinarPelaOfertaTurno(pkOfertaTurno As Integer) As Integer
            Dim spMatriz = DB.Select({DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar}) _
                               .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                               .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                               .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                               .Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno)
            Dim dt = spMatriz.ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return Nothing
            Return CInt(dt.Rows(0)(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar))
        End Function

        Public Function DaListaDistriucaoCurricular(idAno As Integer, lDisciplinas As List(Of Integer)) As List(Of Integer)
            Dim spMatriz = DB.Select({DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular}) _
                                .From(DistribuicaoCurricular.Schema) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(lDisciplinas) _
                                .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno)
            ' Duplicate distribution ids from the join are dropped.
            Return spMatriz.ExecuteDataSet().Tables(0).Distinct(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular).ToList()

        End Function

        ''' <summary>
        ''' Maps each distribution id for the given years and subjects to its subject. A repeated id
        ''' keeps the last row read.
        ''' </summary>
        Public Function DaDicIDDistriucaoCurricularIDDiciplina(lIdSAnos As List(Of Integer), lDisciplinas As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim dic As New Dictionary(Of Integer, Integer)
            Dim spMatriz = DB.Select({DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular,
                                      DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina}) _
                                .From(DistribuicaoCurricular.Schema) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(lDisciplinas) _
                                .And(DistribuicaoCurricular.Columns.Fk_Ano).In(lIdSAnos)
            Dim dt = spMatriz.ExecuteDataSet().Tables(0)
            For Each dr As DataRow In dt.Rows
                dic(dr.Try(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular, 0)) = dr.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Same map, but filtered by distribution ids instead of by years and subjects.
        ''' </summary>
        Public Function DaDicIDDistriucaoCurricularIDDiciplina(lDistribuicao As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim dic As New Dictionary(Of Integer, Integer)
            Dim spMatriz = DB.Select({DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular,
                                      DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina}) _
                                .From(DistribuicaoCurricular.Schema) _
                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .Where(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular).In(lDistribuicao)
            Dim dt = spMatriz.ExecuteDataSet().Tables(0)
            For Each dr As DataRow In dt.Rows
                dic(dr.Try(DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular, 0)) = dr.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Each subject's FK_OfertaTurno is a shift key. A line the student already has for that
        ''' shift is loaded and overwritten instead of duplicated.
        ''' </summary>
        Public Sub GravaDisciplinasDoCurriculoNoAluno(pkMatricula As Integer, pkAno As Integer, lDisciplinas As List(Of DTODisciplinaTurmaAluno))
            Dim linhasMatriculasInsert = New LinhaMatriculaCollection()
            Dim dicTransfer As New Dictionary(Of Integer, Integer)

            Dim lPKTurmas As New List(Of Integer)
            For Each dis In lDisciplinas
                lPKTurmas.Add(dis.FK_OfertaTurno)
            Next

            'para nao repetir linhas existentes no aluno
            Dim dtAlunoD As Data.DataTable = DB.Select({LinhaMatricula.Columns.Pk_LinhaMatricula, LinhaMatricula.Columns.Fk_OfertaTurno}).
                                                           From(LinhaMatricula.Schema).
                                                           Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                                           And(LinhaMatricula.Columns.Fk_OfertaTurno).
                                                           In(lPKTurmas).ExecuteDataSet().Tables(0)

            'para já existir no dic
            For Each row As DataRow In dtAlunoD.Rows
                ' If the enrolment holds several lines for the same shift, the last one read is
                ' the one reused.
                dicTransfer(CInt(row(LinhaMatricula.Columns.Fk_OfertaTurno))) = CInt(row(LinhaMatricula.Columns.Pk_LinhaMatricula))
            Next

            For Each dis In lDisciplinas

                ' A key of 0 makes a new line.
                Dim pkLinhaM = 0
                If dicTransfer.ContainsKey(dis.FK_OfertaTurno) Then _
                   pkLinhaM = dicTransfer(dis.FK_OfertaTurno)

                'vamos criar a disciplina no ano do aluno
                Dim lM = New LinhaMatricula(pkLinhaM)
                lM.Fk_SituacaoMatricula = 1
                lM.DataSituacaoHasValue = False
                lM.Fk_Matricula = pkMatricula
                lM.Fk_OfertaTurno = dis.FK_OfertaTurno

                'vai ver a partir do ano do aluno
                Select Case pkAno
                    ' Only years 1 to 4 transit by default here.
                    Case 1, 2, 3, 4
                        lM.TransitaAno = True
                    Case Else
                        lM.TransitaAno = False
                End Select

                linhasMatriculasInsert.Add(lM)
            Next

            linhasMatriculasInsert.BatchSave()
        End Sub

        Public Sub GravaNotasAdicaoCurricular(lAdicaoCurricular As List(Of DTOAlunosComNotas), user As String, ip As String)
            Dim mLog As New LogService(user, ip)
            Dim coll As New AdicaoCurriculoAlunoCollection
            For Each adi In lAdicaoCurricular

                ' PK_LinhaMatriculaNota is the key of the curriculum addition row that gets loaded
                ' and overwritten.
                Dim linha As New AdicaoCurriculoAluno(adi.PK_LinhaMatriculaNota)
                ' SetLog gets the row as loaded, before any field below is assigned. Keep it ahead
                ' of the assignments.
                mLog.SetLog(Of AdicaoCurriculoAluno)("53D16815-6A0A-4E01-921E-02DBBCC60723", linha)

                linha.Nota1P = adi.Nota1P
                linha.Nota1PDescricao = adi.Nota1PDescricao
                linha.Nota1PPositiva = adi.Nota1PPositiva

                linha.Nota2P = adi.Nota2P
                linha.Nota2PDescricao = adi.Nota2PDescricao
                linha.Nota2PPositiva = adi.Nota2PPositiva

                linha.Nota3P = adi.Nota3P
                linha.Nota3PDescricao = adi.Nota3PDescricao
                linha.Nota3PPositiva = adi.Nota3PPositiva

                linha.Fk_Alinea1Periodo = adi.FK_Alinea1P
                linha.Fk_Alinea2Periodo = adi.FK_Alinea2P
                linha.Fk_Alinea3Periodo = adi.FK_Alinea3P

                linha.Fk_Avaliacao = adi.Avaliacao

                linha.Nota1PFantasia = adi.Nota1PFantasia
                linha.Nota2PFantasia = adi.Nota2PFantasia
                linha.Nota3PFantasia = adi.Nota3PFantasia
                coll.Add(linha)
            Next
            ' All grade rows are saved together, after every entry has been filled in.
            coll.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))


        End Sub

    End Class
End Namespace
