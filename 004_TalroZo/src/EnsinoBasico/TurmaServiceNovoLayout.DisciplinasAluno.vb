' Builds a student's subject lists for a class in both the general and the vocational layouts. It
' also lists the class's subjects with a flag for whether the student attends each one. Both list
' builders join enrolment lines to their shift offer, curricular offer, curriculum matrix entry
' and subject, then filter by enrolment and class. They then call
' VerificaListaDisciplinasTeemTurno once to learn which shift offers share a curricular offer with
' another shift, so those names get a " (Tn)" suffix. Subjects added to the student's curriculum
' outside the matrix are appended last, skipping any subject already listed. The vocational
' builder also loads each line's modules and grades and averages them.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.EnsinoBasico.Vocacional.DTO
Imports TalroZo.GLOBAL_
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports LinhaMatricula = InovarDal.DALENSINOBASICO.LinhaMatricula
Imports GrupoOpcaoDisciplinar = TalroZo.Grupo
Namespace EnsinoBasico
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Returns one DTO per matching enrolment line, in matrix Ordem order, followed by the
        ''' extra subjects. When soMatriculado is True, lines in the Invalida situation are dropped.
        ''' When either mostrarTodas flag is False, only matrix entries whose grade-sheet or
        ''' assessment-record column is non-zero are kept.
        ''' </summary>
        Public Function DaListaDisciplinasAluno(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean, mostrarTodasDiscRegAval As Boolean) As List(Of DTODisciplinaAluno)

            Dim result As New List(Of DTODisciplinaAluno)

            Dim q As SubSonic.SqlQuery = DB.Select(
                Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                Disciplina.Columns.NomeReduzido & " AS NomeReduzido",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar",
                OfertaTurno.Columns.Pk_OfertaTurno & " AS Pk_OfertaTurno",
                OfertaTurno.Columns.Numero & " AS Numero",
                LinhaMatricula.Columns.Pk_LinhaMatricula & " AS Pk_LinhaMatricula",
                MatrizCurricular.Columns.Ordem,
                CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                LinhaMatricula.Columns.Grau & " AS Grau"
                     ).From(LinhaMatricula.Schema)
            q.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn)
            q.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            q.InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)
            q.InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
            ' This is a left join, so subjects without a secondary type correspondence still
            ' appear. Their Fk_TipoDisciplina comes back null and is later read with a default of
            ' 0.
            q.LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)
            q = q.Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula)
            q = q.And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            If soMatriculado Then
                q.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(SituacaoMatricula.Invalida)
            End If
            If Not mostrarTodasDiscPauta Then
                q.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
            End If
            If Not mostrarTodasDiscRegAval Then
                q.And(MatrizCurricular.Columns.MostraEmRegistosAvaliacao).IsNotEqualTo(0)
            End If
            q.OrderAsc(MatrizCurricular.Columns.Ordem)
            Dim t As DataTable = q.ExecuteDataSet.Tables(0)
            ' The lookup is built once, from the distinct shift offers in the result, so the loop
            ' makes no query per row. Every Pk_OfertaTurno in t is a key, because
            ' VerificaListaDisciplinasTeemTurno fills any id it cannot find with False.
            Dim hasDiscsTeemTurno As Dictionary(Of Integer, Boolean) = VerificaListaDisciplinasTeemTurno(t.Distinct("Pk_OfertaTurno"))
            For Each r As DataRow In t.Rows
                Dim nomeExtenso As String = r("NomeExtenso")
                Dim fkGrupoOpcaoDisciplinar = CInt(r("Fk_GrupoOpcaoDisciplinar"))
                Dim pkOfertaTurno As Integer = r("Pk_OfertaTurno")
                ' The option-group suffix is added before the shift suffix, and nomeAtual keeps
                ' the name at that point. For shift 2 of an offer with two shifts, nomeExtenso
                ' ends in " (T2)" and nomeAtual does not.
                nomeExtenso += UtilService.ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcaoDisciplinar, False)
                Dim nomeAtual As String = nomeExtenso
                ' The suffix is added only when the shift offer's curricular offer has more than
                ' one shift. A subject taught in a single shift therefore keeps its plain name
                ' even though its Numero is 1.
                If hasDiscsTeemTurno(pkOfertaTurno) Then nomeExtenso += " (T" & CInt(r("Numero")) & ")"
                ' Only the type column is read with a default, 0, since the left join can leave it
                ' null. NomeReduzido and Grau go through DataRows.Try without a default.
                result.Add(
                    New DTODisciplinaAluno(
                        CInt(r("Pk_Disciplina")),
                        nomeExtenso,
                        fkGrupoOpcaoDisciplinar,
                        pkOfertaTurno,
                        CInt(r("Pk_LinhaMatricula")),
                        nomeAtual,
                        CInt(r("Numero")),
                        DataRows.Try(r, "FK_TipoDisciplina", 0),
                        DataRows.Try(r, "NomeReduzido"),
                        DataRows.Try(r, "Grau")))
            Next

            'DisciplinasExtra 
            Dim tExtra As DataTable = DB.Select(
                Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                Disciplina.Columns.NomeReduzido & " AS NomeReduzido").From(AdicaoCurriculoAluno.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, AdicaoCurriculoAluno.Fk_DisciplinaColumn).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).NotIn(result.Select(Function(x) x.Pk_Disciplina).ToList()).ExecuteDataSet().Tables(0)

            ' Extra subjects come from AdicaoCurriculoAluno for this enrolment, excluding any
            ' subject already taken from the matrix. They have no option group, shift offer,
            ' enrolment line, shift number or type, so those are 0. The current name equals the
            ' full name and Grau is empty.
            For Each r As DataRow In tExtra.Rows
                result.Add(New DTODisciplinaAluno(CInt(r("Pk_Disciplina")),
                                                  CStr(r("NomeExtenso")),
                                                  0,
                                                  0,
                                                  0,
                                                  CStr(r("NomeExtenso")),
                                                  0,
                                                  0,
                                                  DataRows.Try(r, "NomeReduzido"),
                                                  ""))
            Next

            ' Matrix subjects always come first in Ordem order, and extra subjects follow in the
            ' order the database returns them.
            Return result
        End Function

        ''' <summary>
        ''' This overload passes True for mostrarTodasDiscRegAval, so matrix entries are never
        ''' filtered on the assessment-record flag.
        ''' </summary>
        Public Function DaListaDisciplinasVocacionalAluno(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean) As List(Of DTODisciplinaAlunoVocacional)
            Return DaListaDisciplinasVocacionalAluno(pkTurma, pkMatricula, soMatriculado, mostrarTodasDiscPauta, True)
        End Function
        ''' <summary>
        ''' The query matches DaListaDisciplinasAluno but leaves out the short name, type and Grau,
        ''' and has no join to the secondary type correspondence. Each row additionally carries the
        ''' modules and an average for its enrolment line.
        ''' </summary>
        Public Function DaListaDisciplinasVocacionalAluno(pkTurma As Integer, pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean, mostrarTodasDiscRegAval As Boolean) As List(Of DTODisciplinaAlunoVocacional)

            Dim result As New List(Of DTODisciplinaAlunoVocacional)
            Dim servicoMatricula As New MatriculaService

            Dim q As SubSonic.SqlQuery = DB.Select(
                Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " AS NomeExtenso",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS Fk_GrupoOpcaoDisciplinar",
                OfertaTurno.Columns.Pk_OfertaTurno & " AS Pk_OfertaTurno",
                OfertaTurno.Columns.Numero & " AS Numero",
                LinhaMatricula.Columns.Pk_LinhaMatricula & " AS Pk_LinhaMatricula").From(LinhaMatricula.Schema)
            q.InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn)
            q.InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn)
            q.InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)
            q.InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)
            q = q.Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula)
            q = q.And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            If soMatriculado Then
                q.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(SituacaoMatricula.Invalida)
            End If
            If Not mostrarTodasDiscPauta Then
                q.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsNotEqualTo(0)
            End If
            If Not mostrarTodasDiscRegAval Then
                q.And(MatrizCurricular.Columns.MostraEmRegistosAvaliacao).IsNotEqualTo(0)
            End If
            q.OrderAsc(MatrizCurricular.Columns.Ordem)
            Dim t As DataTable = q.ExecuteDataSet.Tables(0)
            Dim hasDiscsTeemTurno As Dictionary(Of Integer, Boolean) = VerificaListaDisciplinasTeemTurno(t.Distinct("Pk_OfertaTurno"))
            For Each r As DataRow In t.Rows
                Dim nomeExtenso As String = r("NomeExtenso")
                Dim fkGrupoOpcaoDisciplinar = CInt(r("Fk_GrupoOpcaoDisciplinar"))
                Dim pkOfertaTurno As Integer = r("Pk_OfertaTurno")
                nomeExtenso += UtilService.ConstroiGrupoOpcaoDisciplinar(fkGrupoOpcaoDisciplinar, False)
                If hasDiscsTeemTurno(pkOfertaTurno) Then nomeExtenso += " (T" & CInt(r("Numero")) & ")"
                ' Modules and grades are fetched per enrolment line, so each result row costs one
                ' extra service call.
                Dim modulos As List(Of ModuloAlunoDisciplina) = servicoMatricula.ListarModulosENotasDoAlunoEDisciplina(CInt(r("Pk_LinhaMatricula")), False)
                Dim util As New GLOBAL_.UtilService
                Dim numeroModulos As Integer = modulos.Count
                Dim numeroNotasAlunoAdicionadas As Integer = modulos.Where(Function(x) x.Nota IsNot Nothing).Count()
                Dim mediaDisciplina As Double = 0
                ' The average is computed only when every module has a grade; otherwise it stays
                ' 0. For example, 5 modules with 4 grades gives 0. With zero modules the condition
                ' also holds, so CalculaMediaDisciplina receives an empty sequence and a count of
                ' 0.
                If numeroModulos = numeroNotasAlunoAdicionadas Then
                    mediaDisciplina = VocacionalService.CalculaMediaDisciplina(modulos.Select(Function(x) CDbl(x.Nota)), numeroModulos)
                End If
                result.Add(
                    New DTODisciplinaAlunoVocacional(
                        CInt(r("Pk_Disciplina")),
                        nomeExtenso,
                        fkGrupoOpcaoDisciplinar,
                        pkOfertaTurno,
                        CInt(r("Pk_LinhaMatricula")),
                        mediaDisciplina,
                        modulos))
            Next

            'DisciplinasExtra 
            Dim tExtra As DataTable = DB.Select(
                Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " AS NomeExtenso").From(AdicaoCurriculoAluno.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, AdicaoCurriculoAluno.Fk_DisciplinaColumn).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).NotIn(result.Select(Function(x) x.Pk_Disciplina)).ExecuteDataSet().Tables(0)

            ' Extra subjects have no enrolment line to load modules from, so they get an average
            ' of 0 and an empty module list.
            For Each r As DataRow In tExtra.Rows
                result.Add(New DTODisciplinaAlunoVocacional(CInt(r("Pk_Disciplina")),
                                                            CStr(r("NomeExtenso")),
                                                            0,
                                                            0,
                                                            0,
                                                            0,
                                                            New List(Of ModuloAlunoDisciplina)))
            Next

            Return result
        End Function



        ''' <summary>
        ''' Maps each shift offer id to True when another OfertaTurno row has the same curricular
        ''' offer. The ids are processed in the chunks GetSplittedList yields for a size of 2000.
        ''' Each chunk takes two queries: one reads the chunk's curricular offers, and the other
        ''' reads every shift of those offers.
        ''' </summary>
        Function VerificaListaDisciplinasTeemTurno(pksOfertaTurno As IEnumerable(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim result As New Dictionary(Of Integer, Boolean)

            For Each lista In (New GLOBAL_.UtilService).GetSplittedList(pksOfertaTurno, 2000)
                'Ir buscar todas as ofertas turno da lista
                Dim tOfertasTurno As DataTable = DB.Select(
                    OfertaTurno.Columns.Pk_OfertaTurno & " AS Pk_OfertaTurno",
                    OfertaTurno.Columns.Fk_OfertaCurricular & " AS Fk_OfertaCurricular").From(OfertaTurno.Schema).
            Where(OfertaTurno.Columns.Pk_OfertaTurno).In(lista).ExecuteDataSet.Tables(0)
                'Ir buscar todos os Turnos das ofertascurriculares das ofertas turnos
                Dim tTodosOfertasTurno As DataTable = DB.Select(
                    OfertaTurno.Columns.Fk_OfertaCurricular & " AS Fk_OfertaCurricular").From(OfertaTurno.Schema).
                    Where(OfertaTurno.Columns.Fk_OfertaCurricular).In(tOfertasTurno.Distinct(Of Integer)("Fk_OfertaCurricular")).ExecuteDataSet.Tables(0)

                For Each rOrigem As DataRow In tOfertasTurno.Rows
                    ' A curricular offer appears once per shift, so more than one matching row
                    ' means it has several shifts. For example, offer 10 with shifts 31 and 32
                    ' marks both True, while offer 11 with only shift 40 marks it False.
                    Dim rFiltrados As DataRow() = tTodosOfertasTurno.Select("Fk_OfertaCurricular = " & CInt(rOrigem("Fk_OfertaCurricular")))
                    result(DataRows.Try(rOrigem, "Pk_OfertaTurno", 0)) = rFiltrados.Count > 1
                Next

                ' Ids with no OfertaTurno row are set to False, so the callers' direct indexer
                ' lookups do not raise KeyNotFoundException. The comparison uses the running total
                ' across chunks, so after the first chunk the fill loop usually runs, but
                ' ContainsKey keeps it from overwriting earlier values.
                If result.Count <> lista.Count Then
                    For Each pkOfertaTurno In lista
                        If Not result.ContainsKey(pkOfertaTurno) Then result(pkOfertaTurno) = False
                    Next
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Delegates to HorariosService.DaListaDatasETempos with the same arguments and returns its
        ''' table unchanged.
        ''' </summary>
        Function DaListaDatasETemposDoHorario(pkTurma As Integer, pksOfertaTurno As List(Of Integer), dataInicio As Date, dataTermo As Date) As DataTable
            Dim horarioService As New HorariosService
            Return horarioService.DaListaDatasETempos(pkTurma, pksOfertaTurno, dataInicio, dataTermo)
        End Function
        ''' <summary>
        ''' Lists the class's subjects in matrix Ordem order, whether or not the student is enrolled
        ''' in them. Only shift number 1 is joined, so each curricular offer yields one row and its
        ''' Pk_OfertaTurno is that first shift's id. Subjects in the LE1 or LE2 option groups get
        ''' that group appended to the name.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaEVerificaSeAlunoFrequenta(pkTurma As Integer, pkMatricula As Integer) As List(Of DTODisciplinaTurmaAluno)

            Dim tDiscs As DataTable = DB.Select(
                Disciplina.Columns.Pk_Disciplina,
                Disciplina.Columns.NomeExtenso,
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                MatrizCurricular.Columns.Pk_MatrizCurricular & " AS Pk_MatrizCurricular",
                OfertaTurno.Columns.Pk_OfertaTurno & " AS Pk_OfertaTurno"
                         ).From(OfertaCurricular.Schema).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).And(OfertaTurno.Columns.Numero).IsEqualTo(1).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)
            Dim dtos As List(Of DTODisciplinasTurma) = (New TurmaService).DaListaDisciplinasTurmaAlunosFrequentam(pkTurma, pkMatricula)

            Dim result As New List(Of DTODisciplinaTurmaAluno)
            For Each r As DataRow In tDiscs.Rows
                Dim pkDisciplina As Integer = CInt(r(Disciplina.Columns.Pk_Disciplina))
                Dim fkGrupoOpcaoDisciplinar As Integer = CInt(r(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar))
                ' The match needs both the subject and the option group, so the same subject
                ' offered in two groups, such as LE1 and LE2, is flagged separately for each.
                Dim aluFreq = dtos.FindAll(Function(x) x.Pk_Disciplina = pkDisciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar).Count > 0

                Dim nomeDisciplina As String = CStr(r(Disciplina.Columns.NomeExtenso))
                Select Case fkGrupoOpcaoDisciplinar
                    Case GrupoOpcaoDisciplinar.LE1
                        nomeDisciplina += " (LE1)"
                    Case GrupoOpcaoDisciplinar.LE2
                        nomeDisciplina += " (LE2)"
                End Select
                result.Add(New DTODisciplinaTurmaAluno(pkDisciplina, fkGrupoOpcaoDisciplinar, nomeDisciplina, aluFreq, CInt(r("Pk_MatrizCurricular")), CInt(r("Pk_OfertaTurno"))))
            Next

            Return result
        End Function
    End Class
End Namespace
