' Collects class data for a partial TurmasService: the pupils enrolled in a class, the classes at
' education levels 18 to 21, and the module shifts a teacher holds. Most methods build a SubSonic
' query, sometimes extended with raw SQL text. They then turn the DataTable rows into integer
' lists or DTOs, looking up names and codes through dictionaries that each method builds once from
' the distinct keys. VerificaSeProfTemTodosTurnosModulos joins two of these queries by comparing a
' teacher's shift count with the highest shift number. VerificaNivel and VerificaAnoTurmaPeloAno
' turn level or year keys into a dictionary of NivelEnsino flags.
Imports MilaLia.Core.SQL
Imports InovarDal
Imports MilaLia.Auxilio
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino
Namespace InovarProfij
Partial Public Class TurmasService
    
    ''' <summary>
    ''' Returns one DTO per pupil whose enrolment line points, through OfertaTurno and
    ''' OfertaCurricular, at the given class, even when the enrolment itself belongs to another
    ''' class.
    ''' </summary>
    Public Function DaListaAlunosTurma(pkTurma As Int32) As List(Of DTOAlunoDaTurmaEUnidadeCurricular)
        Dim lstRetorno As New List(Of DTOAlunoDaTurmaEUnidadeCurricular)
        ' The query groups by every selected column except the Min on the enrolment situation.
        ' Because of this, a pupil with several enrolment lines that differ only in TransitaAno
        ' yields several rows.
        Dim strSQL As String = DB.Select(
                             New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoMatricula", SubSonic.AggregateFunction.Min),
                             New SubSonic.Aggregate(Matricula.DataMatriculaColumn, "DataMatricula", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.AlunoPIEFColumn, "PIEF", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.AlunoComNEEColumn, "NEE", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(Matricula.Fk_TurmaColumn, "FK_TurmaNaMatricula", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn.QualifiedName, "Fk_Turma", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(LinhaMatricula.Columns.Fk_SituacaoMatricula, "Fk_SituacaoMatricula", SubSonic.AggregateFunction.GroupBy),
                             New SubSonic.Aggregate(LinhaMatricula.TransitaAnoColumn, "TransitaAno", SubSonic.AggregateFunction.GroupBy)
                            ) _
                    .From(Matricula.Schema) _
                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .BuildSqlStatement()

        ' HAVING is appended as text because the builder gives the grouped statement only. Sorting
        ' by pupil and then TransitaAno DESC puts a pupil's TransitaAno = true row first, so that
        ' row is the one kept by the loop below.
        strSQL = strSQL & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma" & _
            " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1" & _
            " ORDER BY " & Matricula.Columns.Fk_Aluno & ", " & LinhaMatricula.Columns.TransitaAno & " DESC "

        Dim u As New GLOBAL_.UtilService
        ' The class key goes in as the @pkTurma parameter rather than being concatenated into the
        ' SQL text.
        Dim dtTable As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                     strSQL,
                                     Parameter("pkTurma", pkTurma))
        ' Identity and situation records are loaded in one batch from the distinct keys, so the
        ' loop does not query per pupil.
        Dim hashIdent = EnsinoBasico.UtilService.DaIdentAlunos(dtTable.Distinct(Of Integer)("Fk_Aluno"))
        Dim hashSituacao = EnsinoBasico.UtilService.HashSituacao(dtTable.Distinct(Of Integer)("Fk_SituacaoMatricula"))
        ' Tracks pupils already emitted. With two rows for pupil 7 (TransitaAno true, then false),
        ' only the first produces a DTO.
        Dim lstPksAlunoJaAdicionados As New List(Of Integer)
        For Each dr As DataRow In dtTable.Rows
            Dim fkAluno As Integer = CInt(dr("Fk_Aluno"))
            If lstPksAlunoJaAdicionados.Contains(fkAluno) Then Continue For 'já está na lista
            lstPksAlunoJaAdicionados.Add(fkAluno)

            Dim idnt As DALIDENT.IdentAluno = hashIdent(fkAluno)
            ' Falls back to situation 1 when the column holds no usable value, so the dictionary
            ' lookup below has a key.
            Dim fkSituacao = u.TryGetValue(Of Integer)(dr("Fk_SituacaoMatricula"), 1)
            Dim situMatric As DALMISI.SituacaoMatricula = hashSituacao(fkSituacao)
            ' This is the order number in the enrolment's own class. It is replaced below when the
            ' pupil is enrolled in another class.
            Dim nrOrdemTurmaSec As Integer = u.TryGetValue(Of Integer)(dr("NumeroOrdemTurma"), Nothing)
            Dim Fk_Turma As Integer = dr("FK_TurmaNaMatricula")
            ' When the enrolment belongs to a different class than the one requested, the pupil's
            ' number in the requested class comes from MatriculaSecundarioExtra instead.
            If (pkTurma <> Fk_Turma) Then
                ' One extra query runs for each such pupil, filtered by both the requested class
                ' and the enrolment key. If no record matches, the enrolment's own number is kept.
                Dim boletimSec As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema) _
                           .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(CInt(dr("PK_Matricula"))).ExecuteSingle(Of MatriculaSecundarioExtra)()
                If boletimSec IsNot Nothing Then
                    nrOrdemTurmaSec = boletimSec.Numeracao
                End If
            End If

            ' The literal arguments (0, the class key, 1, empty strings, True) are fixed values
            ' for this list. Missing dates become empty strings, and missing flags become False.
            lstRetorno.Add(New DTOAlunoDaTurmaEUnidadeCurricular(fkAluno,
                                              idnt.Nome,
                                              CInt(dr("PK_Matricula")),
                                              idnt.NumeroProcesso,
                                              nrOrdemTurmaSec,
                                              fkSituacao,
                                              u.TryGetValue(Of String)(situMatric.Abreviatura, ""),
                                              u.TryGetValue(Of Boolean)(dr("TransitaAno"), False),
                                              0,
                                              pkTurma,
                                              1,
                                              "",
                                              "",
                                              0,
                                                          u.TryGetValue(Of String)(dr("DataMatricula"), ""),
                                                          u.TryGetValue(Of String)(dr("DataSituacao"), ""),
                                                          u.TryGetValue(Of Boolean)(dr("PIEF"), False),
                                                          u.TryGetValue(Of Boolean)(dr("NEE"), False),
                                                          True))


        Next

        Return lstRetorno

    End Function

    Public Function DaListaDeTurmasNivelPRofij() As List(Of Integer)
        ' Pre Escolar = 18
        ' 1 Ciclo = 19
        ' 2 Ciclo = 20
        ' 3 Ciclo = 21
        Dim lstNiveisProfij As List(Of Integer) = New Integer() {18, 19, 20, 21}.ToList()
        ' Returns the distinct class keys whose curricular offers belong to courses at levels 18
        ' to 21. VerificaNivel maps these same keys to NivelEnsino.Profij.
        Dim lstTurmasProfij As New List(Of Integer)
        ' The two joins go from offer to curricular matrix to course, which is where the level key
        ' lives.
        Dim dtDados As DataTable = DB.Select(OfertaCurricular.Columns.Fk_Turma).From(OfertaCurricular.Schema) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(Curso.Columns.Fk_NivelEnsino).In(lstNiveisProfij).ExecuteDataSet().Tables(0)
        For Each row As DataRow In dtDados.Rows
            ' Several offers can share a class, so duplicates are dropped here. A null class value
            ' is read as 0 and kept once.
            If Not lstTurmasProfij.Contains(row.[Try](OfertaCurricular.Columns.Fk_Turma, 0)) Then
                lstTurmasProfij.Add(row.[Try](OfertaCurricular.Columns.Fk_Turma, 0))
            End If
        Next
        Return lstTurmasProfij

    End Function

    ''' <summary>
    ''' Returns the distinct OfertaTurnoModulo keys a teacher is assigned to for one module in one
    ''' class, following the matrix, offer, shift and assignment tables.
    ''' </summary>
    Public Function DaListaPksOfertaTurnoProfModulos(pkProfessor As Int32, pkTurma As Int32, pkModulo As Int32) As List(Of Integer)
        ' GROUP BY on the shift key already yields one row per shift. Distinct then reads that
        ' column as integers into the list.
        Return DB.Select(New SubSonic.Aggregate(OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, "Fk_OfertaTurno", SubSonic.AggregateFunction.GroupBy)) _
                            .From(MatrizModular.Schema) _
                            .InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                            .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
                            .InnerJoin(OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn) _
                            .Where(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo) _
                            .And(OfertaModuloProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                            .And(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                            .ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_OfertaTurno").ToList
    End Function

    ''' <summary>
    ''' True when the number of distinct shifts the teacher holds equals the highest shift number
    ''' for that module and class. For example, shifts numbered 1 to 3 with the teacher on all three
    ''' gives 3 = 3, so True.
    ''' </summary>
    Public Function VerificaSeProfTemTodosTurnosModulos(idProf As Int32, idTurma As Int32, idDisciplina As Int32) As Boolean
        Dim lstTurnosProf As List(Of Integer) = DaListaPksOfertaTurnoProfModulos(idProf, idTurma, idDisciplina)
        ' A teacher with no shifts returns False at once, before any row of the second query is
        ' read.
        If lstTurnosProf.Count = 0 Then Return False

        ' If the teacher has at least one shift, the matching module-class pair exists in the
        ' joined tables, so the grouped query below returns a row for it.
        Dim dt As DataTable = DaNumeroMaximoTurnosModulos(New List(Of Integer) From {idDisciplina}, New List(Of Integer) From {idTurma})
        ' The comparison counts shifts rather than matching shift numbers. It relies on shifts
        ' being numbered consecutively from 1.
        Return lstTurnosProf.Count = CInt(dt.Rows(0)("Turnos"))
    End Function

    ''' <summary>
    ''' Returns one row per class and module pair, with columns Turnos (highest
    ''' OfertaTurnoModulo.Numero), Fk_Disciplina and Fk_Turma.
    ''' </summary>
    Public Function DaNumeroMaximoTurnosModulos(idsDisciplinas As List(Of Integer), idsTurmas As List(Of Integer)) As DataTable
        Dim u As New GLOBAL_.UtilService
        ' Only the SELECT and FROM come from the builder. The joins, filters and grouping are
        ' appended as text below.
        Dim sbtSQL As String = DB.Select("MAX(" & OfertaTurnoModulo.Columns.Numero & ") AS Turnos",
                                                   MatrizModular.Columns.Fk_Modulo & " AS Fk_Disciplina",
                                                   OfertaModular.Columns.Fk_Turma & " AS Fk_Turma") _
            .From(MatrizModular.Schema).BuildSqlStatement()
        ' These inner joins limit the result to modules that have both a modular offer and at
        ' least one shift in the class.
        sbtSQL = sbtSQL & " INNER JOIN " & Tables.OfertaModular & " ON " & MatrizModular.Columns.Pk_MatrizModular & " = " & OfertaModular.Columns.Fk_MatrizModular _
            & " INNER JOIN " & Tables.OfertaTurnoModulo & " ON " & OfertaModular.Columns.Pk_OfertaModular & " = " & OfertaTurnoModulo.Columns.Fk_OfertaModular

        ' The key lists are written directly into the SQL through BuildIN, which is why the query
        ' runs with EmptyParam.
        sbtSQL = sbtSQL & " WHERE " & OfertaModular.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(idsTurmas, "") & _
            " AND " & MatrizModular.Columns.Fk_Modulo & " IN " & GLOBAL_.UtilService.BuildIN(idsDisciplinas, "") & _
            " GROUP BY " & OfertaModular.Columns.Fk_Turma & ", " & MatrizModular.Columns.Fk_Modulo

        ' The query runs on the Basico connection, the same one DaListaAlunosTurma uses.
        Return MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                                         sbtSQL,
                                                         MilaLia.Core.SQL.EmptyParam)
    End Function

    ''' <summary>
    ''' Every NivelEnsino value starts as False, so callers can index any key. At most one specific
    ''' flag is then set for the level key, and a key with no matching case leaves all flags False.
    ''' </summary>
    Public Function VerificaNivel(pkNivelEnsino As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Dim retorno As New Dictionary(Of NivelEnsino, Boolean)
        ' Filling the dictionary first means the OrElse lines below never read a missing key.
        For Each itemNivel As NivelEnsino In System.Enum.GetValues(GetType(NivelEnsino))
            retorno(itemNivel) = False
        Next

        ' Several keys share one flag. Keys 14 to 17 and 23 to 25 all mean CEF, and keys 18 to 21
        ' mean Profij.
        Select Case pkNivelEnsino
            Case 1 '11-Pré-escolar = 1
                retorno(NivelEnsino.Pre) = True
            Case 2 '1-1ºciclo = 2
                retorno(NivelEnsino.PriCiclo) = True
            Case 3 '2-2ºciclo = 3
                retorno(NivelEnsino.SegCiclo) = True
            Case 4 '36-3ºciclo = 4
                retorno(NivelEnsino.TerCiclo) = True
            Case 5 '3-Cursos Científico-Humanísticos = 5
                retorno(NivelEnsino.Secundario) = True
            Case 7 '26-Cidadania - Socio Educativo = 7
                retorno(NivelEnsino.CidadaniaSocioEducativo) = True
            Case 14, 15, 16, 17, 23, 24, 25
                retorno(NivelEnsino.CEF) = True
            Case 6 '44-Oportunidade I = 6
                retorno(NivelEnsino.OportunidadeI) = True
            Case 11 '45-Oportunidade II = 11
                retorno(NivelEnsino.OportunidadeII) = True
            Case 12 '46-Oportunidade III = 12
                retorno(NivelEnsino.OportunidadeIII) = True
            Case 8 '35-Subprograma de Despiste/Orientação Vocacional = 8
                retorno(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional) = True
            Case 9 '43-Pré-Profissionalização = 9
                retorno(NivelEnsino.CidadaniaPreProfissionalizacao) = True
            Case 10 '42-Ocupacional = 10
                retorno(NivelEnsino.CidadaniaOcupacional) = True
            Case 18, 19, 20, 21
                retorno(NivelEnsino.Profij) = True
            Case 22
                retorno(NivelEnsino.Creche) = True
                
        End Select

        'não estando aqui presentes, não será considerado
        retorno(NivelEnsino.Oportunidade) = retorno(NivelEnsino.OportunidadeI) OrElse
                                            retorno(NivelEnsino.OportunidadeII) OrElse
                                            retorno(NivelEnsino.OportunidadeIII)
        ' Level 7 sets CidadaniaSocioEducativo, so Cidadania also becomes True here. Level 11 sets
        ' OportunidadeII, so Oportunidade becomes True in the line above.
        retorno(NivelEnsino.Cidadania) = retorno(NivelEnsino.CidadaniaOcupacional) OrElse
                                         retorno(NivelEnsino.CidadaniaPreProfissionalizacao) OrElse
                                         retorno(NivelEnsino.CidadaniaSocioEducativo) OrElse
                                         retorno(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional)

        Return retorno
    End Function

    ''' <summary>
    ''' Works like VerificaNivel but keys on the school year. No year sets Profij or Creche, so
    ''' those flags stay False here.
    ''' </summary>
    Public Function VerificaAnoTurmaPeloAno(pkAno As Integer) As Dictionary(Of NivelEnsino, Boolean)
        Dim retorno As New Dictionary(Of NivelEnsino, Boolean)
        For Each itemNivel As NivelEnsino In System.Enum.GetValues(GetType(NivelEnsino))
            retorno(itemNivel) = False
        Next

        ' Years 1 to 4 are Pre and 5 to 8 are PriCiclo. For example, year 10 marks SegCiclo only,
        ' and its group flags stay False.
        Select Case pkAno
            Case 1, 2, 3, 4
                retorno(NivelEnsino.Pre) = True
            Case 5, 6, 7, 8
                retorno(NivelEnsino.PriCiclo) = True
            Case 9, 10
                retorno(NivelEnsino.SegCiclo) = True
            Case 11, 12, 13
                retorno(NivelEnsino.TerCiclo) = True
            Case 14, 15, 16
                retorno(NivelEnsino.Secundario) = True
            ' Years 17 and 27 both map to CidadaniaSocioEducativo, which makes Cidadania True at
            ' the end.
            Case 17, 27
                retorno(NivelEnsino.CidadaniaSocioEducativo) = True
            Case 18, 19, 20, 21, 22, 23
                retorno(NivelEnsino.CEF) = True
            Case 24
                retorno(NivelEnsino.OportunidadeI) = True
            Case 25
                retorno(NivelEnsino.OportunidadeII) = True
            Case 26
                retorno(NivelEnsino.OportunidadeIII) = True
            Case 28
                retorno(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional) = True
            Case 29
                retorno(NivelEnsino.CidadaniaPreProfissionalizacao) = True
            Case 30
                retorno(NivelEnsino.CidadaniaOcupacional) = True
        End Select

        'não estando aqui presentes, não será considerado
        retorno(NivelEnsino.Oportunidade) = retorno(NivelEnsino.OportunidadeI) OrElse
                                            retorno(NivelEnsino.OportunidadeII) OrElse
                                            retorno(NivelEnsino.OportunidadeIII)
        retorno(NivelEnsino.Cidadania) = retorno(NivelEnsino.CidadaniaOcupacional) OrElse
                                         retorno(NivelEnsino.CidadaniaPreProfissionalizacao) OrElse
                                         retorno(NivelEnsino.CidadaniaSocioEducativo) OrElse
                                         retorno(NivelEnsino.CidadaniaSubprogramaDespisteOrientacaoVocacional)

        Return retorno
    End Function
    ''' <summary>
    ''' Lists the school's classes for one school year, limited to the years from
    ''' GetListOfAnosProfij. Each class comes with its year name, school name and course data.
    ''' </summary>
    Public Function GetListOfTurmas(pkEscola As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
        Dim listOfTurmas As List(Of DTOTurmas)
        Dim res As List(Of DTOTurmas) = New List(Of DTOTurmas)
        Dim utilsService As UtilsService = New UtilsService()
        ' Turma.Fk_Escola holds EscolasAgrupamento keys, so the school key is first turned into
        ' the list of its grouping entries.
        Dim lstEscolas As List(Of Integer) = DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).From(DALIDENT.EscolasAgrupamento.Schema) _
            .Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteDataSet().Tables(0).Distinct(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)

        ' When the school has no grouping entries, 0 is added so the In filter still has a value.
        If lstEscolas.Count = 0 Then lstEscolas.Add(0)
        ' Sorting by school, then year, then designation gives the order of the returned list.
        Dim tbTurmas As TurmaCollection = DB.Select().From(Turma.Schema).Where(Turma.Columns.Fk_Escola).In(lstEscolas).And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(utilsService.GetListOfAnosProfij()).OrderAsc(Turma.Columns.Fk_Escola).OrderAsc(Turma.Columns.Fk_Ano).OrderAsc(Turma.Columns.Designacao).ExecuteAsCollection(Of TurmaCollection)()
        Dim Util As GLOBAL_.UtilService = New GLOBAL_.UtilService()
        Dim serviceCurriculos As EnsinoBasico.CurriculosServiceNovoLayout = New EnsinoBasico.CurriculosServiceNovoLayout()
        ' The year names and school names are loaded once for all classes, keyed by the same
        ' foreign keys the loop reads.
        Dim hashNomeAnoEscolar As Dictionary(Of Int32, DALIDENT.NomeAnoEscolar) =
            EnsinoBasico.UtilService.HashNomeAnoEscolar(tbTurmas.Select(Function(x) x.Fk_Ano).ToList())
        Dim hashEscolaAgrupamento As Dictionary(Of Int32, DALIDENT.EscolasAgrupamento) =
            EnsinoBasico.UtilService.HashEscolaAgrupamento(tbTurmas.Select(Function(x) x.Fk_Escola).ToList())


        ' For each class key this returns a list of strings, where item 0 is read as an integer
        ' and item 1 as text when building the DTO.
        Dim hashCursoTurma As Dictionary(Of Integer, List(Of String)) =
            serviceCurriculos.DaDadosCursosPelasTurmas(tbTurmas.Select(Function(x) x.Pk_Turma).ToList())
        For Each item As Turma In tbTurmas
            Dim escolasAgrupamento As DALIDENT.EscolasAgrupamento = hashEscolaAgrupamento(item.Fk_Escola)
            Dim anoEscolar As DALIDENT.NomeAnoEscolar = hashNomeAnoEscolar(item.Fk_Ano)
            Dim infoCursos As List(Of String) = hashCursoTurma(item.Pk_Turma)
            ' Every lookup is indexed by the class's own key, taken from the batches loaded above.
            res.Add(New DTOTurmas(item.Pk_Turma, item.Fk_Ano, item.Fk_Escola, item.Designacao, anoEscolar.Designacao, anoEscolar.NomeAbreviadoParaTurma, escolasAgrupamento.NomeEscola, item.MigrouTurmaParaNovoAno, CInt(infoCursos(0)), infoCursos(1), item.Fk_ProfessorDirectorTurma, item.DTDiaSemanaAtende, item.Fk_Gestor, item.HoraInicioDTAtende, item.HoraTermoDTAtende, item.AnoLectivo))
        Next

        listOfTurmas = res
        Return listOfTurmas
    End Function


End Class
End Namespace
