' Builds the student and professor lists behind a professor's attendance and class views, reading
' enrolment, offer and identity tables through SubSonic. Each student method runs one query whose
' rows are sorted by student id. It then resolves identities and enrolment situations in bulk into
' dictionaries keyed by id. Finally it walks the rows and keeps only the first row of each student
' to build one DTO per student. The professor methods return either a school's professors filtered
' on the Apagado flag or the professors assigned to a turma's modular offers. Each call creates
' its own helper services, and the methods share no state.
#Region "Imports"
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALIDENT
Imports InovarDal
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports TalroZo.DALDTOs
Imports SubSonic
#End Region

Namespace InovarProfij

    Partial Public Class ProfessorService


        ''' <summary>
        ''' Returns one absence DTO per student enrolled in module IDDisciplina across the turmas in
        ''' DicsIDsTurmaEIdsOfertaTurno (Item1 is a turma id, Item2 an offer id) that IDProfessor
        ''' teaches. Each DTO carries that student's absences for DiaFalta between horainicio and
        ''' horatermo. idOfertaTurno and aulasConjunta decide which turno-module offers are
        ''' included.
        ''' </summary>
        Public Function DaListaAlunosProfessorModulos(ByVal IDProfessor As Integer, DicsIDsTurmaEIdsOfertaTurno As  _
                                                      List(Of Tuple(Of Integer, Integer)), ByVal IDDisciplina As Integer, _
                                                      ByVal DiaFalta As Date, ByVal horainicio As String, ByVal horatermo As String, _
                                                      idsOfertaTurnoProfessor As List(Of Integer), aulasConjunta As Boolean, _
                                                      idOfertaTurno As Integer) As List(Of DTOFaltasAlunoAula)
            Dim result As New List(Of DTOFaltasAlunoAula)
            Dim facService As New TalroZo.EnsinoBasico.FaltasService
            Dim utilSer As New TalroZo.GLOBAL_.UtilService
            ' The SELECT is built by SubSonic and turned into text with BuildSqlStatement, so
            ' every condition below is appended as raw SQL. The joins chain from the professor's
            ' module offer through the turno-module offer and the modular offer to the enrolment
            ' lines, turma, matrícula and modular matrix.
            Dim QQuery As String = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.NumeroOrdemTurma & " AS NumeroOrdem", _
                                              Matricula.Columns.Fk_Aluno & " AS IDAluno", _
                                              LinhaMatriculaModulo.Fk_SituacaoMatriculaColumn.QualifiedName & " AS IDSituacao", _
                                              Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " AS IDSituacaoDaMatricula", _
                                              Matricula.Columns.Pk_Matricula & " AS IDMatricula", _
                                              LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " AS IDLinhaMatricula", _
                                              OfertaModuloProfessor.Columns.Fk_Professor, _
                                              Turma.Columns.Pk_Turma & " AS Pk_Turma", Turma.Columns.AnoLectivo & " AS AnoLectivo", _
                                              MatrizModular.Columns.Fk_Modulo, _
                                              OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo, _
                                              Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula").From(OfertaModuloProfessor.Schema). _
                                                                  InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn). _
                                                                  InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn). _
                                                                  InnerJoin(LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn). _
                                                                  InnerJoin(Turma.Pk_TurmaColumn, OfertaModular.Fk_TurmaColumn). _
                                                                  InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatriculaModulo.Fk_MatriculaColumn). _
                                                                  InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn). _
                                                                  BuildSqlStatement()
            ' The @IDProfessor, @IDDisciplina and @idOfertaTurno names must match the Parameter
            ' names passed to Q below. The turma and offer id lists are written into the SQL text
            ' by BuildIN and are not passed as parameters.
            QQuery += " WHERE " & OfertaModuloProfessor.Columns.Fk_Professor & " = @IDProfessor "
            QQuery += " AND " & Turma.Columns.Pk_Turma & " IN " & utilSer.BuildIN((From x In DicsIDsTurmaEIdsOfertaTurno Select x.Item1), "")
            QQuery += " AND " & MatrizModular.Columns.Fk_Modulo & " = @IDDisciplina "
            ' Module enrolment lines with situation id 5 are always excluded here, whereas
            ' DaListaAlunosProfessor excludes them only when excluiNF is set.
            QQuery += " AND " & LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " <> 5"
            ' An idOfertaTurno of 0 adds no offer filter, so every offer of the listed turmas for
            ' this module and professor is returned.
            If idOfertaTurno <> 0 Then
                If aulasConjunta = False Then
                    QQuery += " AND " & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " = @idOfertaTurno "
                Else
                    ' In joint-lesson mode the offer must be one of the Item2 ids or one of
                    ' idsOfertaTurnoProfessor, and @idOfertaTurno itself is not used. For example,
                    ' tuples (10,101),(11,102) with professor offers {200} accept offers 101, 102
                    ' and 200.
                    If (Not DicsIDsTurmaEIdsOfertaTurno.Exists(Function(x) x.Item2 = 0) Or DicsIDsTurmaEIdsOfertaTurno.Count <> 0) Then
                        QQuery += " AND (" & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " IN " & utilSer.BuildIN((From x In DicsIDsTurmaEIdsOfertaTurno Select x.Item2), "") & " OR " & OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " IN " & utilSer.BuildIN(idsOfertaTurnoProfessor, "") & ")"
                    End If
                End If
            End If
            ' Sorting by student is what lets the loop below drop a student's repeated rows by
            ' comparing each row with the previous one only.
            QQuery += " ORDER BY " & Matricula.Columns.Fk_Aluno & " ASC"
            ' @idOfertaTurno is passed even when the SQL text does not reference it.
            Dim dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, QQuery, Parameter("IDProfessor", IDProfessor), Parameter("IDDisciplina", IDDisciplina), Parameter("idOfertaTurno", idOfertaTurno))
            Dim LastIDAluno As Integer = 0
            ' Identities and situations are fetched once for all distinct ids, and the loop then
            ' reads them through the dictionary indexer, which throws KeyNotFoundException for any
            ' id the helper did not return.
            Dim dHashAlunos As Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(Distinct(dt, "IDAluno"))
            ' The line situation and the matrícula situation are both looked up in one dictionary,
            ' so their ids are concatenated before the call.
            Dim dHashSituacao As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = TalroZo.EnsinoBasico.UtilService.HashSituacao(Distinct(dt, "IDSituacao").Concat(Distinct(dt, "IDSituacaoDaMatricula")).ToList)
            Dim _sml As New EnsinoBasico.SumariosService
            For Each dr As DataRow In dt.Rows
                ' Only the first row of each student is used. A student on several matching lines
                ' gets the values of whichever of his rows the database returns first.
                If LastIDAluno = CInt(dr("IDAluno")) Then Continue For
                Dim Iden = CType(dHashAlunos(CInt(dr("IDAluno"))), DALIDENT.IdentAluno)
                Dim Sit As GalmelioDal.DALMISI.SituacaoMatricula = CType(dHashSituacao(CInt(dr("IDSituacao"))), GalmelioDal.DALMISI.SituacaoMatricula)
                Dim SitMat As GalmelioDal.DALMISI.SituacaoMatricula = CType(dHashSituacao(CInt(dr("IDSituacaoDaMatricula"))), GalmelioDal.DALMISI.SituacaoMatricula)
                Dim idadeAluno As Integer = 0
                ' The age is computed against the string "01-09-" plus the row's AnoLectivo, for
                ' example "01-09-2023". It stays 0 when Nascimento is not a date.
                If IsDate(Iden.Nascimento) Then idadeAluno = utilSer.CalculaIdade(Iden.Nascimento.Date, TalroZo.GLOBAL_.UtilService.CDateMinha("01-09-" & CInt(dr("AnoLectivo"))))
                ' Each call receives every matrícula id in the result set, not only the current
                ' one. Its result is then indexed by the current IDMatricula.
                Dim dt1 = (_sml.DaListaFaltasDiaModulo(Distinct(dt, "IDMatricula").ToList, DiaFalta, IDDisciplina, horainicio, horatermo))
                Dim ListaFaltasDia = dt1(CInt(dr("IDMatricula")))
                ' Element 0 of the day's list is passed as the attendance value and element 1 as
                ' the per-lesson absences object.
                Dim FaltasPres = ListaFaltasDia(0)
                Dim objFaltasPorAula = ListaFaltasDia(1)
                ' A missing or unreadable DataSituacaoDaMatricula falls back to 1/1/1900 through
                ' dr.Try.
                result.Add(New DTOFaltasAlunoAula(FaltasPres, CInt(dr("IDMatricula")), objFaltasPorAula, DiaFalta, IDDisciplina, CInt(dr("IDLinhaMatricula")), CInt(dr("NumeroOrdem")), CInt(dr("IDAluno")), Iden.Nome, idadeAluno, Sit.Abreviatura, Iden.NumeroProcesso, CInt(dr("Pk_Turma")), CInt(dr("IDSituacaoDaMatricula")), SitMat.Abreviatura, dr.Try(Of Date)("DataSituacaoDaMatricula", #1/1/1900#), horainicio, horatermo, 0))
                LastIDAluno = CInt(dr("IDAluno"))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns the students of turma pkTurma for a professor's discipline, one DTO per student
        ''' with situation, absence percentage and summed absences. When trazDaTurmaSeDT is set and
        ''' the professor passes VerificaProfDTTurma for the turma, it instead returns every student
        ''' of the turma regardless of discipline or professor.
        ''' </summary>
        Public Function DaListaAlunosProfessor(ByVal pkProfessor As Integer, ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pkOfertaTurno As Integer, ByVal excluiNF As Boolean, trazDaTurmaSeDT As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)
            Dim result As New List(Of DTOAlunosDaDisciplinaDoProfessor)
            Dim ProfService As New TalroZo.EnsinoBasico.ProfessorServiceNovoLayout()
            Dim IsDT As Boolean = False
            Dim Turma As New GalmelioDal.DALENSINOBASICO.Turma(pkTurma)

            ' Turmas whose Fk_Ano is in this list get their order number from
            ' MatriculaSecundarioExtra in the loop below.
            Dim lstAnosRegimeExterno As Integer() = {14, 15, 16}

            ' IsDT can only become true when trazDaTurmaSeDT is set; otherwise the professor check
            ' is never made.
            If trazDaTurmaSeDT = True Then
                IsDT = ProfService.VerificaProfDTTurma(pkProfessor, pkTurma)
            End If

            Dim Query As SqlQuery


            If IsDT = True Then

                ' This branch starts from Matricula and reaches every discipline offer of the
                ' turma without any OfertaProfessor join or matrícula situation filter. Grouping
                ' by every selected column makes the rows distinct.
                Query = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy), _
                              New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, AggregateFunction.GroupBy)). _
                  From(Matricula.Schema). _
                  InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn). _
                  InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn). _
                  InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn). _
                  InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
                  InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn). _
                  Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma)

            Else
                ' This branch starts from the professor's offers and keeps only matrículas whose
                ' situation is 1 or 6.
                Query = DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(OfertaProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, AggregateFunction.GroupBy)). _
                    From(OfertaProfessor.Schema). _
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn). _
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn). _
                    InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn). _
                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn). _
                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn). _
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn). _
                    Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma). _
                    And(Matricula.Columns.Fk_SituacaoDaMatricula).In(New Integer() {1, 6}.ToList)
            End If

            ' The condition is true exactly when IsDT is false, because IsDT is only set when
            ' trazDaTurmaSeDT is true. The professor and discipline filters are therefore added
            ' only to the OfertaProfessor query, which is the one that joins that table.
            If trazDaTurmaSeDT = False OrElse IsDT = False Then
                Query.And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor). _
                    And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
            End If

            ' The line situation 5 exclusion is optional here and applies to both branches.
            If excluiNF = True Then
                Query.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            End If
            ' A pkOfertaTurno of 0 or less leaves every offer of the turma included.
            If pkOfertaTurno > 0 Then
                Query.And(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno)
            End If


            ' The sort by student is required by the duplicate-skipping check in the loop.
            Query.OrderAsc(Matricula.Columns.Fk_Aluno)
            Dim dt = Query.ExecuteDataSet.Tables(0)
            Dim fakeAluno As Integer = 0
            Dim hashAlunos = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(Distinct(Of Integer)(dt, "IDAluno"))
            ' Only the matrícula situation column is resolved here, and it supplies both the
            ' abbreviation and the situation id of each DTO.
            Dim hashSituações As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = TalroZo.EnsinoBasico.UtilService.HashSituacao(Distinct(Of Integer)(dt, "IDSituacao"))
            Dim Util As New TalroZo.GLOBAL_.UtilService
            Dim IDsMat = Distinct(Of Integer)(dt, "IDMatricula").ToList

            ' Both dictionaries are keyed by IDMatricula and are read with the indexer when each
            ' DTO is built, so a matrícula missing from either one throws.
            Dim dPercentFalta As Dictionary(Of Integer, Integer) = New TalroZo.EnsinoBasico.MatriculaService().Get_PercentagemFaltas(pkTurma, 0)
            Dim FaltasJustInjusDisc As Dictionary(Of Integer, Integer) = New TalroZo.EnsinoBasico.FaltasService().DaSomaFaltasInjustificadaJustificadasDisciplinarAlunos(IDsMat)

            For Each dr As DataRow In dt.Rows
                ' A student with rows in several offers or disciplines is added once, using the
                ' first row met.
                If fakeAluno = CInt(dr("IDAluno")) Then Continue For
                fakeAluno = CInt(dr("IDAluno"))
                Dim Iden = CType(hashAlunos(fakeAluno), DALIDENT.IdentAluno)
                Dim SitMat As GalmelioDal.DALMISI.SituacaoMatricula = CType(hashSituações(CInt(dr("IDSituacao"))), GalmelioDal.DALMISI.SituacaoMatricula)
                Dim idadeAluno As Integer = 0
                ' Unlike the module method, the age reference year comes from the turma loaded for
                ' pkTurma, not from the row.
                If IsDate(Iden.Nascimento) Then idadeAluno = Util.CalculaIdade(Iden.Nascimento, TalroZo.GLOBAL_.UtilService.CDateMinha("01-09-" & Turma.AnoLectivo))
                Dim IDMatricula As Integer = CInt(dr("IDMatricula"))
                ' A null order number becomes 0 before any secondary override.
                Dim NumeroOrdem As Integer = Util.TryGetValue(dr("NumeroOrdem"), 0)

                'Ano Letivo 2021/2022 - #Decreto-Lei 54/2018 - Colocado o Id do numero de turma do ano escolar de nível secundário (que a Fk_Turma apresenta o ID da turma inserido em cada linha da matrícula) ao invés da FK_TUrma da própria tabela matrícula, que é atualizada com o pk da tabela da ofertaturno do próximo ano letivo.

                If lstAnosRegimeExterno.Contains(Turma.Fk_Ano) Then

                    Dim TurmaNaMatriculaExterna As Integer = CInt(dr("TurmaNaMatricula"))

                    ' The extra lookup runs only when the row's matrícula points to a turma other
                    ' than pkTurma, and it issues one query per such student.
                    If pkTurma <> TurmaNaMatriculaExterna Then
                        Dim dtExtra = DALENSINOBASICO.DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(IDMatricula).ExecuteSingle(Of MatriculaSecundarioExtra)()

                        If Not dtExtra Is Nothing Then
                            ' When no MatriculaSecundarioExtra row exists, the order number read
                            ' from Matricula is kept.
                            NumeroOrdem = dtExtra.Numeracao
                        End If
                    End If
                End If
                'FIm 2021-2022

                result.Add(New DTOAlunosDaDisciplinaDoProfessor(NumeroOrdem, fakeAluno, Iden.Nome, idadeAluno, SitMat.Abreviatura, Iden.NumeroProcesso, IDMatricula, CInt(dr("IDLinhaMatricula")), pkTurma, dr.Try("IDAnoEscolar", 0), dPercentFalta(IDMatricula), SitMat.Pk_SituacaoMatricula, FaltasJustInjusDisc(IDMatricula), AppItem.Turma))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Maps Pk_Professor to Nome for a school's professors. activos=True selects rows with
        ''' Apagado 0, and False selects rows with Apagado 1.
        ''' </summary>
        Public Function DaListaProfessores(ByVal pkEscola As Integer, ByVal activos As Boolean) As Dictionary(Of Integer, String)

            Dim dt = DALIDENT.DB.Select().From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Fk_Escola).IsEqualTo(pkEscola).
                   And(DALIDENT.Professor.Columns.Apagado).IsEqualTo(If(activos = True, 0, 1)).
                   OrderAsc(DALIDENT.Professor.Columns.Nome).ExecuteAsCollection(Of GalmelioDal.DALIDENT.ProfessorCollection)()
            ' Pk_Professor is the primary key, so ToDictionary meets no duplicate keys.
            Return dt.ToDictionary(Function(k) k.Pk_Professor, Function(v) v.Nome)
        End Function


        ''' <summary>
        ''' Lists, sorted by full name, the professors assigned to any turno-module offer of turma
        ''' pkTurma's modular offers.
        ''' </summary>
        Public Function DaListaProfessoresTurmaModulos(pkTurma As Integer) As List(Of DTOProfessores)
            Dim result As New List(Of DTOProfessores)
            Dim utilSer As New TalroZo.GLOBAL_.UtilService
            ' DISTINCT plus Distinct reduce the assignments to one id per professor before
            ' identities are fetched.
            Dim lstDPKP = Distinct(Of Integer)(DALENSINOBASICO.DB.Select("DISTINCT " & OfertaModuloProfessor.Columns.Fk_Professor & " FK_Professor"). _
                       From(OfertaModular.Schema). _
                       InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn). _
                       InnerJoin(OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn). _
                       Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma). _
                       ExecuteDataSet.Tables(0), "FK_Professor")
            Dim dHash As Dictionary(Of Integer, GalmelioDal.DALIDENT.Professor) = TalroZo.EnsinoBasico.UtilService.DaIdentProfs(lstDPKP)
            ' Entries whose Pk_Professor is 0 or less are skipped.
            For Each KVP In dHash.Values.Where(Function(x) x.Pk_Professor > 0)
                Dim nomeRedz As String = KVP.NomeReduzido
                ' In VB, comparing a Nothing string with "" using = is true, so a null
                ' NomeReduzido also falls back to the name reduced from Nome.
                If KVP.NomeReduzido = "" Then nomeRedz = utilSer.ReduzNomeEColocaPriLetraMaiuscula(KVP.Nome)
                Dim np As Integer = 0
                ' A professor without NumeroDeProcesso gets 0.
                If KVP.NumeroDeProcessoHasValue Then
                    np = KVP.NumeroDeProcesso
                End If
                result.Add(New DTOProfessores(KVP.Nome, nomeRedz, KVP.NumeroContribuinte, KVP.Email, KVP.Fk_Escola, KVP.Pk_Professor, KVP.Telefone, KVP.NumID, KVP.Apagado, KVP.Fk_Pessoal, utilSer.TryGetValue(Of Boolean)(KVP.ProfessorExternoEscola, False), np, ""))
            Next
            ' The sort happens after all DTOs are built, because the identity dictionary has no
            ' defined name order.
            Return result.OrderBy(Function(x) x.Nome).ToList
        End Function
    End Class

End Namespace
