' Reads the database for the professional-teaching subsystem and reshapes the rows into DTOs.
' These feed headers, class lists, timetable detail views, joint-lesson groups, student lookups
' and class-representative mailing lists. Queries are built with the DAL fluent query builder,
' with raw SQL in two places. The class has no fields, so the shared methods hold no state between
' calls. Several helpers are reused internally: the year-code offset feeds the three class-list
' builders, and DevolveHoraAtendimentoDT_Completo supplies their attendance hours.
' DaListaAulasConjuntasDoProfessor backs the other joint-lesson lookups. Most entry points return
' an empty result or 0 when SubSistema.TemProfissional(False) is false or a key argument is 0.
Namespace GLOBAL_.Profissional
  Public Class ProfisionalService

    ''' <summary>
    ''' Row DTO for one joint-lesson link, built from each result row of
    ''' DaListaAulasConjuntasDoProfessor. The ReadOnly auto-properties can only be set through the
    ''' constructors, which assign their underscore backing fields directly.
    ''' </summary>
    Public Class GruposAulasConjuntasProfissional

      Public ReadOnly Property PK_GrupoAulasConjuntas As Integer
      Public ReadOnly Property FK_OfertaCurricular As Integer
      Public ReadOnly Property FK_OfertaTurnoProfessor As Integer
      Public ReadOnly Property FK_Turma As Integer
      Public ReadOnly Property FK_Disciplina As Integer
      Public ReadOnly Property Grupo As Integer
      Public ReadOnly Property NumeroTurno As Integer
      Public ReadOnly Property FK_OfertaTurnoTurma As Integer
      Public ReadOnly Property Nome_Disciplina As String

      ''' <summary> Construtor parameterless </summary>
      ''' <remarks></remarks>
      Public Sub New()
        ' The empty instance uses 0 for every key and an empty string for the subject name, the
        ' same fallbacks the query reader uses when a column is missing.
        _PK_GrupoAulasConjuntas = 0
        _FK_OfertaCurricular = 0
        _FK_OfertaTurnoProfessor = 0
        _FK_Turma = 0
        _FK_Disciplina = 0
        _Grupo = 0
        _NumeroTurno = 0
        _FK_OfertaTurnoTurma = 0
        _Nome_Disciplina = ""
      End Sub

      ''' <summary> Construtor parameterizado </summary>
      ''' <remarks></remarks>
      Public Sub New(pkGrupoAulasConjuntas As Integer, fkOfertaCurricular As Integer, fkOfertaTurnoProfessor As Integer, fkTurma As Integer, fkDisciplina As Integer, grupo As Integer, numeroTurno As Integer, fkOfertaTurnoTurma As Integer, nomedisciplina As String)
        ' Argument order must match the order used in DaListaAulasConjuntasDoProfessor. There,
        ' fkOfertaTurnoProfessor receives the group's Fk_OfertaTurnoProfessor column and
        ' fkOfertaTurnoTurma receives the OfertaTurno primary key.
        _PK_GrupoAulasConjuntas = pkGrupoAulasConjuntas
        _FK_OfertaCurricular = fkOfertaCurricular
        _FK_OfertaTurnoProfessor = fkOfertaTurnoProfessor
        _FK_Turma = fkTurma
        _FK_Disciplina = fkDisciplina
        _Grupo = grupo
        _NumeroTurno = numeroTurno
        _FK_OfertaTurnoTurma = fkOfertaTurnoTurma
        _Nome_Disciplina = nomedisciplina
      End Sub
    End Class
    ''' <summary>
    ''' Builds a new list on each call, so a caller that adds or removes items does not affect later
    ''' callers. The content is a single fixed entry.
    ''' </summary>
    Public Shared Function ListaNIFsEscolasContextoEmpresarial() As IEnumerable(Of String)
      Dim listaNifs As New List(Of String)
      listaNifs.Add("509039812")
      Return listaNifs
    End Function

    ''' <summary>
    ''' Devolve o pk da oferta curricular 
    ''' </summary>
    ''' <param name="idOfertaTurno">pk da Oferta Turno</param>
    ''' <returns>Pk da Oferta Curricular</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIdOfertaCurricular(idOfertaTurno As Integer) As Integer

      ' Single scalar lookup: the Fk_OfertaCurricular of the OfertaTurno row whose primary key
      ' equals idOfertaTurno.
      Return BriteRix.DAL.DB.Select(BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular) _
                        .From(BriteRix.DAL.OfertaTurno.Schema) _
                        .Where(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(idOfertaTurno) _
                        .ExecuteScalar(Of Integer)

    End Function

    ''' <summary>
    ''' Verifica se todos os turnos estão selecionados para registo de Sumários
    ''' </summary>
    ''' <param name="idsOfertaTurno">lista de ofertaturno</param>
    ''' <param name="pkOfertaCurricular">oferta curricular a validar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsTodosTurnos(idsOfertaTurno As List(Of Integer), pkOfertaCurricular As Integer) As Boolean

      ' Guards run before any query. A zero curricular offer, or a null or empty selection, can
      ' never count as all shifts, so the result is False.
      If pkOfertaCurricular = 0 Then Return False
      If (idsOfertaTurno Is Nothing OrElse Not idsOfertaTurno.Any) Then Return False

      ' The join is a left outer join, but the WHERE filter on ProfessorTurno.Activo = 1 discards
      ' rows where that side is NULL. In effect, only shifts of this curricular offer with at
      ' least one active teacher link are returned.
      Dim qryTurnos = BriteRix.DAL.DB.Select(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno) _
                        .From(BriteRix.DAL.OfertaTurno.Schema) _
                        .LeftOuterJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, _
                                       BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                        .Where(BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
                        .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                        .ExecuteDataSet()

      ' A shift linked to several active teachers appears once per teacher in the join, so the
      ' rows are reduced to distinct shift keys before counting.
      Dim lstTodosTurnos = MilaLia.Core.Extensions.[Data].DataTables.Distinct(qryTurnos.Tables(0))

      ' Only the counts are compared, not the ids themselves. For example, two selected ids
      ' against an offer with two distinct active shifts gives True, and duplicates in
      ' idsOfertaTurno each add to the left-hand count.
      Return (idsOfertaTurno.Count = lstTodosTurnos.Count)

    End Function

    ''' <summary>
    ''' Verifica se todos os turnos estão selecionados para registo de Sumários
    ''' </summary>
    ''' <param name="idsOfertaTurno">lista de ofertaturno</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsTodosTurnos(idsOfertaTurno As List(Of Integer)) As Boolean

      ' A null or empty list returns False here, before the curricular offer is looked up.
      If (idsOfertaTurno Is Nothing OrElse Not idsOfertaTurno.Any) Then Return False

      ' The curricular offer is taken from the first id only. The other ids are assumed to belong
      ' to the same offer and are checked by count alone in the overload.
      Dim pkOferta As Integer = BriteRix.DAL.DB.Select(BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular) _
          .From(BriteRix.DAL.OfertaTurno.Schema) _
          .Where(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(idsOfertaTurno.First) _
          .ExecuteScalar(Of Integer)

      ' If the lookup yields 0, the overload's first guard returns False.
      Return IsTodosTurnos(idsOfertaTurno, pkOferta)

    End Function

    ''' <summary>
    ''' Loads the ProfessorSumario record by key and copies its identifying fields, dates and
    ''' start/end times into a DTOSumarios. Every other constructor argument is a fixed placeholder:
    ''' 0, 0.0, False or an empty string.
    ''' </summary>
    Public Shared Function GetSumario(idSumario As Integer) As DALDTOs.DTOSumarios

      Dim object_ As New BriteRix.DAL.ProfessorSumario(idSumario)
      Dim sumario = New DALDTOs.DTOSumarios(object_.Pk_ProfessorSumario, object_.Fk_Professor, object_.DataSumario, object_.Fk_Turma, _
                                                 object_.Fk_Disciplina, "", object_.DataGravacao, 0, False, 0, 0, 0, "", _
                                                 object_.HoraInicio, object_.HoraFim, 0, 0, 0, 0, 0.0, 0, 0)
      ' The unnumbered-summary field is overwritten only when the nullable column has a value;
      ' otherwise it keeps whatever the DTO constructor set.
      If object_.SumarioNaoNumeradoHasValue Then
        sumario.sumarioSemNumeracao = object_.SumarioNaoNumerado
      End If
      Return sumario
    End Function

    ''' <summary>
    ''' Two record loads in sequence: the class by pkTurma, then the professor referenced by its
    ''' Fk_ProfessorDirectorTurma. The DTO carries only the name, short name and professor key; -1,
    ''' False, 0 and empty strings fill the remaining slots.
    ''' </summary>
    Public Shared Function GetDirectorTurma(pkTurma As Integer) As BriteRix.DALDTOs.DTOProfessores
      Dim objTurma As New BriteRix.DAL.Turma(pkTurma)
      Dim objProfessor As New InovarDal.DALIDENT.Professor(objTurma.Fk_ProfessorDirectorTurma)
      Return New BriteRix.DALDTOs.DTOProfessores(objProfessor.Nome, objProfessor.NomeReduzido, "", "", -1, objProfessor.Pk_Professor, "", "", False, -1, False, 0, "")
    End Function

    ''' <summary>
    ''' Builds the header list of teaching units for a professor in four stages, appended to one
    ''' list in this order. First, one entry per shift the professor teaches. Second, optionally,
    ''' course-director rows. Third, TT entries that combine all shifts of a class/subject/option
    ''' group. Fourth, one entry per joint-lesson group.
    ''' </summary>
    Public Shared Function GetListaTurmaDisciplinasProfessorCabecalhoProfissional(pkProfessor As Integer, pkEscola As Integer, anoLectivo As Integer, IncluiTurmasDCSemDisciplinaLeccionadas As Boolean, AnoCurricular123 As Boolean) As List(Of DALDTOs.DTOIdentificadorUnidadeLectiva)

      ' This service instance is used only in the joint-lesson stage.
      Dim DAL As New BriteRix.DAL.ProfessorWebServise

      Dim returnList As New List(Of DALDTOs.DTOIdentificadorUnidadeLectiva)
      ' If any of professor, school or year is 0, no query runs and an empty list is returned.
      If {pkProfessor, pkEscola, anoLectivo}.Contains(0) Then Return returnList

      ' The inner joins restrict results to shifts where this professor has a ProfessorTurno row
      ' with Activo not equal to 0, in classes of the given year and school. The ordering (year,
      ' class, subject name, shift number) becomes the order of the per-shift entries in the
      ' result.
      Dim tableDisciplina = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, _
                                     BriteRix.DAL.Turma.Columns.Fk_Ano, _
                                     BriteRix.DAL.Turma.Columns.Designacao, _
                                     BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, _
                                     BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno, _
                                     BriteRix.DAL.OfertaTurno.Columns.Numero, _
                                     BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular, _
                                     BriteRix.DAL.Disciplina.Columns.NomeExtenso, _
                                     BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                                    .From(BriteRix.DAL.Turma.Schema) _
                                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, _
                                               BriteRix.DAL.Turma.Pk_TurmaColumn) _
                                    .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, _
                                               BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, _
                                               BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, _
                                               BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, _
                                               BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, _
                                               BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                    .And(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                    .And(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).IsEqualTo(pkEscola) _
                                    .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
                                    .OrderAsc(BriteRix.DAL.Turma.Columns.Fk_Ano) _
                                    .OrderAsc(BriteRix.DAL.Turma.Columns.Pk_Turma) _
                                    .OrderAsc(BriteRix.DAL.Disciplina.Columns.NomeExtenso) _
                                    .OrderAsc(BriteRix.DAL.OfertaTurno.Columns.Numero) _
                                    .ExecuteDataSet.Tables(0)

      ' Course-director rows are selected under the same column names as tableDisciplina, using
      ' constants: subject 0, shift 0, shift number 1, curricular offer 0, option group 0, and a
      ' fixed label. This lets them be merged and read by the same loop below.
      If IncluiTurmasDCSemDisciplinaLeccionadas Then

        Dim tableTurmasDC = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, _
                                     BriteRix.DAL.Turma.Columns.Fk_Ano, _
                                     BriteRix.DAL.Turma.Columns.Designacao, _
                                     "0 AS " & BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, _
                                     "0 AS " & BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno, _
                                     "1 AS " & BriteRix.DAL.OfertaTurno.Columns.Numero, _
                                     "0 AS " & BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular, _
                                     "'Direção de curso' AS " & BriteRix.DAL.Disciplina.Columns.NomeExtenso, _
                                     "0 AS " & BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                                    .From(BriteRix.DAL.Turma.Schema) _
                                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                    .And(BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(pkProfessor) _
                                    .And(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento).IsEqualTo(pkEscola) _
                                    .OrderAsc(BriteRix.DAL.Turma.Columns.Fk_Ano) _
                                    .OrderAsc(BriteRix.DAL.Turma.Columns.Pk_Turma) _
                                    .ExecuteDataSet.Tables(0)

        ' Merging only when rows exist leaves tableDisciplina untouched when the professor directs
        ' no course that year.
        If tableTurmasDC.Rows.Count > 0 Then tableDisciplina.Merge(tableTurmasDC)

      End If

      ' Each result row becomes its own DTOIdentificadorUnidadeLectiva holding exactly one detail.
      For Each row As DataRow In tableDisciplina.Rows

        ' Each column is read through DataRows.Try with a fallback value, 0 for the numeric
        ' columns, instead of indexing the row directly.
        Dim pkTurma As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Pk_Turma, 0)
        Dim fkAno As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_Ano, 0)
        Dim designacaoTurma = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Designacao)
        Dim fkDisciplina As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, 0)
        Dim pkOfertaTurno As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno, 0)
        Dim turnoNumero As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Numero, 0)
        Dim DesignacaoDisciplina = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Disciplina.Columns.NomeExtenso)
        Dim grupoOpcaoD As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
        Dim pkOfertaCurricular As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular, 0)
        ' Example: with AnoCurricular123 True, fkAno 12 gives "2"; with it False, fkAno 14 gives
        ' "10º".
        Dim designacaoAno = ProfisionalService.GetDescricaoAnoCurricular_Cabecalho(fkAno, AnoCurricular123)
        Dim iu As New DALDTOs.DTOIdentificadorUnidadeLectiva
        Dim TodosTurnos = BriteRix.DAL.DB.Select(SubsonicExtensions.Count(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, "tot")) _
                          .From(BriteRix.DAL.OfertaTurno.Schema) _
                          .Where(BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular).In(row("Fk_OfertaCurricular")) _
                          .ExecuteScalar(Of Integer) > 1

        ' Fixed arguments here are 0 for the two unused keys, an empty string, 0, and
        ' AppItem.Alunos as the application item.
        iu.AddDetails(New DALDTOs.DTOIdentificadoresDetalhadosUnidadeLectiva(fkAno, designacaoAno, pkTurma, designacaoTurma, fkDisciplina, pkOfertaTurno, 0, grupoOpcaoD,
                                                                             turnoNumero, DesignacaoDisciplina, pkOfertaCurricular, 0, TodosTurnos, "", 0, MilaLia.Core.Shared.AppItem.Alunos))
        returnList.Add(iu)

      Next row

      ' Collects the distinct (class, subject, option group) triples from all details gathered so
      ' far. Anonymous types with Key fields make Distinct compare by value. ToList runs
      ' immediately, so entries added to returnList inside the loop below do not change the set
      ' being iterated.
      Dim lstSuperset = returnList.SelectMany(Function(x) x.Detalhes).ToList _
                        .Select(Function(l) New With {Key l.PK_Turma, Key l.PK_Disciplina, Key l.PK_GrupoOpcaoDisciplinar}).Distinct

      '#### TT ###
      For Each lr In lstSuperset
        Dim _pkTurma As Integer = lr.PK_Turma
        Dim _pkDisciplina As Integer = lr.PK_Disciplina
        Dim _pkGrupoOpcaoDisciplinar As Integer = lr.PK_GrupoOpcaoDisciplinar

        Dim iuTT = New DALDTOs.DTOIdentificadorUnidadeLectiva

        ' Gathers every detail sharing the current triple, passing them through DeepClone before
        ' they are changed. The match uses And, so all three comparisons are evaluated.
        Dim lstFilteredTT = MilaLia.Core.Extensions.Objects.DeepClone(returnList.SelectMany(Function(x) x.Detalhes).ToList _
                            .Where(Function(f) f.PK_Turma = _pkTurma And f.PK_Disciplina = _pkDisciplina And f.PK_GrupoOpcaoDisciplinar = _pkGrupoOpcaoDisciplinar))

        ' A TT entry is created only when two or more details share the triple. For example, a
        ' class taught to shifts 1 and 2 of the same subject gives one TT entry holding both
        ' details with PK_OfertaTurno set to 0. A triple seen once produces nothing.
        If lstFilteredTT.Count > 1 Then
          iuTT.IsTT = True
          lstFilteredTT.ToList.ForEach(Sub(f)
                                         f.PK_OfertaTurno = 0
                                         iuTT.AddDetails(f)
                                       End Sub)
          ' TT entries are appended after all per-shift entries, in the order of the distinct
          ' triples.
          returnList.Add(iuTT)
        End If
      Next

      '******************************************
      '*** Aulas de grupo                       *
      '******************************************
      Dim AulasConjuntas = DAL.Check_ProfessorTemAulasConjuntas(pkProfessor, anoLectivo, pkEscola)
      ' Joint-lesson groups come back keyed by group number. Keys of 0 or below are skipped, so
      ' only real groups become entries.
      For Each kp As KeyValuePair(Of Integer, List(Of BriteRix.DALDTOs.DTOGrupoAulasConjuntas)) In AulasConjuntas.Where(Function(ac) ac.Key > 0)
        Dim iuAC = New DALDTOs.DTOIdentificadorUnidadeLectiva
        ' The entry's Grupo is the PK_GrupoAulasConjuntas of the first lesson; an empty group
        ' keeps the DTO's default Grupo and has no details.
        If kp.Value.Any Then iuAC.Grupo = kp.Value.First.PK_GrupoAulasConjuntas
        Dim lstAC = kp.Value.Select(Function(aula) New DALDTOs.DTOIdentificadoresDetalhadosUnidadeLectiva(aula.Fk_Ano, UtilService.GetAnoSecundario(aula.Fk_Ano),
                                                                                                           aula.PK_Turma, aula.Designacao, aula.PK_Disciplina,
                                                                                                           aula.FK_OfertaTurno, 0, 0, 1, aula.NomeExtenso,
                                                                                                           aula.PK_OfertaCurricular, aula.FK_OfertaProfessor, False, "", 0,
                                                                                                           MilaLia.Core.Shared.AppItem.Alunos))
        iuAC.Detalhes.AddRange(lstAC)
        returnList.Add(iuAC)
      Next

      ' The result order is per-shift entries, then TT entries, then joint-lesson groups; callers
      ' that display the list receive them in that order.
      Return returnList
    End Function

    ''' <summary>
    ''' When AnoCurricular123 is True, only the six listed year ids map to "1", "2" or "3"; any
    ''' other id, such as 20, falls through to the empty string at the end. When it is False, the
    ''' result is the id minus 4 with "º", for example 14 gives "10º".
    ''' </summary>
    Private Shared Function GetDescricaoAnoCurricular_Cabecalho(IDAno As Integer, AnoCurricular123 As Boolean) As String
      Select Case AnoCurricular123
        Case True
          'Devolver descrição ano Curricular 1-2-3
          Select Case True
            Case MilaLia.Core.Extensions.Collections.Lists.IsIn(IDAno, {11, 14}) : Return "1"
            Case MilaLia.Core.Extensions.Collections.Lists.IsIn(IDAno, {12, 15}) : Return "2"
            Case MilaLia.Core.Extensions.Collections.Lists.IsIn(IDAno, {13, 16}) : Return "3"
          End Select
        Case False
          Return (IDAno - 4).ToString() & "º" 'Devolver 11 -> 7º / 12-> 8º / 13-> 9º /
      End Select
      ' Reached only when AnoCurricular123 is True and IDAno is not one of the six listed ids.
      Return ""
    End Function

    ''' <summary>
    ''' Inverse of GetFKAnoDaTurmaProfissionalReal only for inputs 14 to 16, which land in 101 to
    ''' 103. For example, 14 becomes 101 and converts back to 14.
    ''' </summary>
    Private Shared Function GetFKAnoProfissionalMartelado(fkAno As Integer) As Integer
      Return fkAno + 87 'Soma 87 (id do ano->ensino profissional)
    End Function

    ''' <summary>
    ''' Only 101 to 103 are shifted back, so 102 gives 15, while 100 or 11 are returned unchanged.
    ''' </summary>
    Public Shared Function GetFKAnoDaTurmaProfissionalReal(fkAno As Integer) As Integer
      'Para 1-9ºAno, Ano limite que é real (turmas regulares). 
      'Maior que 1-9ºAno, foi martelado com + 87
      If (fkAno >= 101) AndAlso
         (fkAno <= 103) Then

        Return fkAno - 87 'Subtrai 87 pois no profissional estão somados 87 (id do ano->ensino profissional)
      Else
        Return fkAno 'anos regulares no profissional
      End If

    End Function

    Public Shared Function GetTurma(pkTurma As Integer, AnoCurricular123 As Boolean) As TalroZo.DALDTOs.DTOTurmas

      ' One record load per related entity, each by the key held on the class record.
      Dim object_ As New BriteRix.DAL.Turma(pkTurma)
      Dim objAno As New InovarDal.DALIDENT.NomeAnoEscolar(object_.Fk_Ano)
      Dim objEscola As New InovarDal.DALIDENT.EscolasAgrupamento(object_.Fk_EscolaAgrupamento)

      ' The DTO stores the shifted year code, while the description below is computed from the raw
      ' Fk_Ano plus 4. For example, Fk_Ano 8 is stored as 95 and described using 12.
      Dim codAnoProfissional = GetFKAnoProfissionalMartelado(object_.Fk_Ano)            'Coloca ID de ano Profissional
      Dim AnoCurricular = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(object_.Fk_Ano + 4, AnoCurricular123)

      ' A director key of 0 or less is normalised to 0 before it reaches the DTO.
      Return New TalroZo.DALDTOs.DTOTurmas(object_.Pk_Turma, codAnoProfissional, object_.Fk_EscolaAgrupamento, object_.Designacao, AnoCurricular,
                                               "Prof - " & AnoCurricular, objEscola.NomeEscola, True, 0, "",
                                               If(object_.Fk_ProfessorDirectorTurma > 0, object_.Fk_ProfessorDirectorTurma, 0),
                                               object_.DTDiaSemanaAtende, 0, "", "", object_.AnoLectivo, ModalidadeDeEnsino.Profissional)

    End Function

    ''' <summary>
    ''' Carrega turmas para Cabeçalho (apenas para Ano Letivo Actual)    
    ''' </summary>
    ''' <param name="EscolaID">ID Escola</param>                             
    ''' <returns>Lista de Turmas para Cabeçalho</returns>
    ''' <remarks>Devolve 1-9 anos</remarks>
    Public Shared Function DevolveTurmasProfissional(EscolaID As Integer, AnoLetivo As Integer, comHorarioAtendimentoDT As Boolean, AnoCurricular123 As Boolean) As IEnumerable(Of TalroZo.DALDTOs.DTOTurmas)

      ' The available classes drive everything else. When none are returned, the method exits
      ' before the school and sub-director queries run.
      Dim dalProfissional As New BriteRix.DAL.TurmaService
      Dim l_GerirTurma = dalProfissional.DaListaTurmasDisponiveis(EscolaID, AnoLetivo, MilaLia.Core.Shared.AppItem.Profissional, AnoCurricular123)
      Dim returnList As New List(Of TalroZo.DALDTOs.DTOTurmas)
      If Not l_GerirTurma.Any Then Return returnList

      Dim escolas = New BriteRix.DAL.EscolaService().DaListaEscolaAgrupamento(EscolaID)
      ' Grouping by school key and taking the first name per group prevents ToDictionary from
      ' throwing if the service returns the same school twice.
      Dim escolasDic = escolas.GroupBy(Function(x) x.Pk_EscolaAgrupamento).ToDictionary(Function(x) x.Key,
                                                                                        Function(z) z.First.NomeEscola)

      Dim dirTurmaHash As Dictionary(Of Integer, Integer) = Nothing
      Dim db As MilaLia.Core.Shared.BdItem = MilaLia.Core.Shared.BdItem.Profissional
      ' The IN list is built by joining the integer class keys. The early return above guarantees
      ' at least one key, so the list is never empty.
      Dim sqlstr = "select pk_turma, subdt from m_turma where pk_turma in (" & String.Join(", ", l_GerirTurma.Select(Function(x) x.PK_Turma)) & ")"
      ' Maps each class key to its subdt value, which becomes FK_SubDirectorTurma below.
      dirTurmaHash = MilaLia.Core.Extensions.[Data].DataTables.ToDictionary(Of Integer, Integer)(MilaLia.Core.SQL.Q(db, sqlstr, MilaLia.Core.SQL.EmptyParam), "pk_turma", "subdt")

      For Each item In l_GerirTurma

        ' Example: a class with _FKAnoTurma 15 is stored with year code 102.
        Dim codAnoProfissional = GetFKAnoProfissionalMartelado(item._FKAnoTurma)
        ' A class whose school is missing from escolasDic gets an empty school name.
        Dim NomeEscola = MilaLia.Core.Extensions.Collections.Dictionaries.Try(Of Integer, String)(escolasDic, item.FK_EscolaAgrupamento, "")

        Dim DTOT As New TalroZo.DALDTOs.DTOTurmas(item.PK_Turma, codAnoProfissional, item.FK_EscolaAgrupamento, item.Nome_Turma, item.Ano_Turma, _
                                                     "Prof - " & item.Ano_Turma, NomeEscola, True, item._FKCurso, item.Nome_Curso, _
                                                     item.FK_ProfessorDirectorTurma, item.DiaSemanaAtendeDT, _
                                                     0, "", "", item.AnoLectivo, ModalidadeDeEnsino.Profissional)

        ' A class absent from the sub-director map gets 0.
        DTOT.FK_SubDirectorTurma = MilaLia.Core.Extensions.Collections.Dictionaries.Try(Of Integer, Integer)(dirTurmaHash, item.PK_Turma, 0)
        DTOT.FK_NivelEnsino = 46

        ' Each class triggers its own director-data query when attendance hours are requested, so
        ' callers that do not need them pass False.
        If comHorarioAtendimentoDT Then
          Dim HoraAtendimentoDT = DevolveHoraAtendimentoDT_Completo(item.PK_Turma)
          DTOT.HoraInicioAtendimentoDT = HoraAtendimentoDT.Item1
          DTOT.HoraTermoAtendimentoDT = HoraAtendimentoDT.Item2
        End If

        returnList.Add(DTOT)

      Next

      Return returnList
    End Function

    ''' <summary>
    ''' The lookup is done entirely by CursoService.DaIDCursoPelaTurma.
    ''' </summary>
    Public Shared Function DevolvePKCurso(idTurma As Integer) As Integer

      Dim objCursoService As New BriteRix.DAL.CursoService()
      Return objCursoService.DaIDCursoPelaTurma(idTurma)

    End Function

    ''' <summary>
    ''' Loads the whole school list on every call and searches it in memory. An unknown key yields
    ''' an empty string.
    ''' </summary>
    Private Shared Function DevolveNomeEscola(id_escolaAgrupamento As Integer) As String

      Dim objEscolaService As New BriteRix.DAL.EscolaService()
      Dim listaEscolas As List(Of BriteRix.DALIDENT.EscolasAgrupamento) = objEscolaService.DaListaEscolaAgrupamento(MilaLia.Core.Shared.BdItem.Profissional)
      Dim escola As BriteRix.DALIDENT.EscolasAgrupamento
      Dim nomeEscola As String

      escola = listaEscolas.FirstOrDefault(Function(x) x.Pk_EscolaAgrupamento = id_escolaAgrupamento)

      If Not IsNothing(escola) Then
        nomeEscola = escola.NomeEscola
      Else
        nomeEscola = ""
      End If

      Return nomeEscola

    End Function

    ''' <summary>
    ''' Parses free-text attendance hours taken from the first director record of the class into a
    ''' start/end pair.
    ''' </summary>
    Private Shared Function DevolveHoraAtendimentoDT_Completo(idturma As Integer) As System.Tuple(Of String, String)

      Dim objTurmaService As New BriteRix.DAL.TurmaService
      Dim listDirectorTurma As New List(Of BriteRix.DALDTOs.DTODirectorTurma)
      listDirectorTurma = objTurmaService.DaDadosDirectorTurma(idturma)

      '** validar lista vazia
      If listDirectorTurma.Count = 0 OrElse listDirectorTurma(0).HoraAtendimento.Length < 6 Then
        ' Also covers text shorter than 6 characters, which is too short to hold a start time.
        Return New System.Tuple(Of String, String)("", "")
      End If
      '** Para pegar só a hora inicial - para limpar o que está a mais da base de dados
      Dim Hora_Inicial As String = listDirectorTurma(0).HoraAtendimento.Substring(0, 5)
      '** Para pegar só a hora final - para limpar o que está a mais da base de dados
      Dim Hora_Final As String = listDirectorTurma(0).HoraAtendimento.Replace("às", "").Replace("horas", "").Replace(" ", "")
      ' Example: "10:00 às 11:30 horas" has "às", "horas" and spaces removed, giving "10:0011:30".
      ' Dropping the first 5 characters leaves the end "11:30", while the start taken above is
      ' "10:00". If only "10:00" remains, removing 5 characters leaves an empty end time.
      If Hora_Final.Length > 4 Then Hora_Final = Hora_Final.Remove(0, 5)

      Return New System.Tuple(Of String, String)(Hora_Inicial, Hora_Final)

    End Function

    ''' <summary>
    ''' Devolve aluno
    ''' </summary>
    ''' <param name="idaluno">id</param>
    ''' <remarks>Devolve dados Tabela do dal base profissional</remarks>
    Public Shared Function CarregaAlunoParaCabecalho(idaluno As Integer, AnoLetivo As Integer) As DataTable

      ' Returns a one-row table with name, process number, class and situation, built fresh on
      ' each call.
      Dim dt = New DataTable
      Dim ObjAlunoService = New BriteRix.DAL.AlunoService

      dt.Columns.Add("Nome", GetType(String))
      dt.Columns.Add("Processo", GetType(Integer))
      dt.Columns.Add("Turma", GetType(String))
      dt.Columns.Add("Situacao", GetType(String))
      dt.AcceptChanges()

      Dim obj As New InovarDal.DALIDENT.IdentAluno(idaluno)
      Dim AnoTurma As List(Of String)
      ' Only the first returned entry is used. It is expected as "class#situation", and the text
      ' after the first "#" goes to Situacao.
      AnoTurma = ObjAlunoService.GetAnoTurmaSituacaoAluno(idaluno, AnoLetivo)
      ' A student with no class for that year still gets a row with name and process number, and
      ' empty class and situation.
      If AnoTurma.Count = 0 Then
        dt.Rows.Add(obj.Nome, obj.NumeroProcesso, "", "")
        dt.AcceptChanges()
        Return dt
      End If
      Dim anoTurmaSituacao() As String = Split(AnoTurma(0), "#")
      ' Example: "X#Y" gives class "X" and situation "Y"; "X" alone gives an empty situation.
      dt.Rows.Add(obj.Nome, obj.NumeroProcesso, anoTurmaSituacao(0), If(anoTurmaSituacao.Count = 1, "", anoTurmaSituacao(1)))
      dt.AcceptChanges()
      Return dt

    End Function


    ''' <summary>
    ''' For each timetable event of the class in the date range, lists every teacher assigned to the
    ''' event's curricular offer who is neither the event's own teacher nor one of its grouped
    ''' teachers. One entry is produced per such teacher per event.
    ''' </summary>
    Public Shared Function DaDocentesQueNaoLecionamAlgumEventoNoHorarioDuranteOIntervalo(dataInicio As Date, dataTermo As Date, pkTurma As Integer, anoLectivo As Integer) As List(Of TalroZo.EnsinoBasico.HorariosService.DocenteEventoNaoLeccionado)

      Dim ProfessorService = New BriteRix.DAL.ProfessorService
      Dim HorarioV = New TalroZo.Profissional.ViewModel.HorarioView
      Dim retList = New List(Of TalroZo.EnsinoBasico.HorariosService.DocenteEventoNaoLeccionado)
      Dim ListaProfessoresDaDisciplinaTurma As List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina)
      Dim professoresDaOferta As IEnumerable(Of Tuple(Of Integer, String))
      ' Caches the teacher list per curricular offer so ProfessorService is called at most once
      ' per offer, however many events share it.
      Dim professoresPorOfertaCurricular As New Dictionary(Of Integer, IEnumerable(Of Tuple(Of Integer, String)))
      For Each horario In HorarioV.Get_HorarioTurma(pkTurma, dataInicio, dataTermo, anoLectivo)

        If Not professoresPorOfertaCurricular.ContainsKey(horario.FK_OfertaCurricular) Then

          ListaProfessoresDaDisciplinaTurma = ProfessorService.DaListaProfessoresTurmaDisciplina(horario.FK_OfertaCurricular)
          ' The stored Select is a deferred projection over the already-loaded list, so reusing it
          ' does not call the service again.
          professoresPorOfertaCurricular(horario.FK_OfertaCurricular) = ListaProfessoresDaDisciplinaTurma.Select(Function(x) Tuple.Create(x.FK_Professor, x.Professor))

        End If

        professoresDaOferta = professoresPorOfertaCurricular(horario.FK_OfertaCurricular)
        ' The teachers counted as teaching the event are the distinct FK_Professor values of the
        ' grouped entries plus the event's own FK_Professor.
        Dim professoresDoEvento = MilaLia.Core.Extensions.Collections.Lists.Distinct(horario.Agrupado, Function(x) x.FK_Professor).Concat({horario.FK_Professor})

        For Each prof In professoresDaOferta.Where(Function(x) Not professoresDoEvento.Contains(x.Item1))
          retList.Add(New TalroZo.EnsinoBasico.HorariosService.DocenteEventoNaoLeccionado() With {
                        .Dia = horario.Dia, .HoraInicio = horario.HoraInicio, .HoraTermo = horario.HoraTermo,
                        .Professor = prof.Item2, .Disciplina = horario.Disciplina})
        Next

      Next

      Return retList

    End Function

    ''' <summary>
    ''' Lists the joint-lesson links of a professor in a year. The optional filters narrow results
    ''' by subject (only when above 0) and by group (only when 0 or more). The default of -1 applies
    ''' no group filter.
    ''' </summary>
    Public Shared Function DaListaAulasConjuntasDoProfessor(pkProfessor As Integer, anoLectivo As Integer, Optional pkDisciplina As Integer = 0, Optional grupo As Integer = -1) As List(Of GruposAulasConjuntasProfissional)

      Dim returnList = New List(Of GruposAulasConjuntasProfissional)
      ' Empty when the subsystem is absent, the professor is 0 or the year is 0.
      If Not (SubSistema.TemProfissional(False) AndAlso pkProfessor <> 0) OrElse anoLectivo = 0 Then Return returnList

      ' The "DISTINCT " prefix on the first column makes the whole select distinct, collapsing
      ' duplicate rows produced by the joins.
      Dim qALL = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas,
                                      BriteRix.DAL.GrupoAulasConjunta.Columns.Fk_OfertaTurnoProfessor,
                                      BriteRix.DAL.GrupoAulasConjunta.Columns.Grupo,
                                      BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular,
                                      BriteRix.DAL.OfertaTurno.Columns.Numero,
                                      BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma,
                                      BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina,
                                      BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno,
                                      BriteRix.DAL.Disciplina.NomeExtensoColumn.QualifiedName) _
                            .From(BriteRix.DAL.GrupoAulasConjunta.Schema) _
                            .InnerJoin(BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn, BriteRix.DAL.GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn) _
                            .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
                            .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                            .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                            .Where(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                            .And(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                            .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0)
      ' The extra conditions are added to qALL before it is executed below, so they are part of
      ' the single query.
      If pkDisciplina > 0 Then
        qALL.And(BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
      End If
      If grupo >= 0 Then
        qALL.And(BriteRix.DAL.GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo)
      End If

      Dim dt As DataTable
      dt = qALL.ExecuteDataSet.Tables(0)

      ' Each row becomes one GruposAulasConjuntasProfissional, with 0 or an empty string when a
      ' column is missing.
      For Each row As DataRow In dt.Rows
        returnList.Add(New GruposAulasConjuntasProfissional(MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Fk_OfertaCurricular, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.GrupoAulasConjunta.Columns.Fk_OfertaTurnoProfessor, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.GrupoAulasConjunta.Columns.Grupo, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Numero, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno, 0),
                                                            MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Disciplina.Columns.NomeExtenso, "")))
      Next
      Return returnList
    End Function

    ''' <summary>
    ''' Resolves a group key into its professor, year, subject and group number, then returns every
    ''' link the professor has with that subject and group number.
    ''' </summary>
    Public Shared Function DaListaAulasConjuntas(pkGrupoAulasConjuntas As Integer) As List(Of GruposAulasConjuntasProfissional)
      Dim returnList = New List(Of GruposAulasConjuntasProfissional)
      If Not SubSistema.TemProfissional(False) OrElse pkGrupoAulasConjuntas = 0 Then Return returnList

      Dim dt As DataTable
      dt = BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor,
                         BriteRix.DAL.Turma.Columns.AnoLectivo,
                         BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina,
                         BriteRix.DAL.GrupoAulasConjunta.Columns.Grupo) _
         .From(BriteRix.DAL.GrupoAulasConjunta.Schema) _
         .InnerJoin(BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn, BriteRix.DAL.GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn) _
         .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
         .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
         .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
         .Where(BriteRix.DAL.GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas).IsEqualTo(pkGrupoAulasConjuntas) _
         .ExecuteDataSet.Tables(0)
      ' An unknown group key yields an empty list.
      If dt.Rows.Count = 0 Then Return returnList

      ' Only the first row is used. Grupo falls back to -1, which is treated as not found and is
      ' distinct from a legitimate group 0.
      Dim pkProfessor As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](dt.Rows(0), BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, 0)
      Dim anoLectivo As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](dt.Rows(0), BriteRix.DAL.Turma.Columns.AnoLectivo, 0)
      Dim pkDisciplina As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](dt.Rows(0), BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina, 0)
      Dim grupo As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](dt.Rows(0), BriteRix.DAL.GrupoAulasConjunta.Columns.Grupo, -1)

      If pkProfessor = 0 OrElse anoLectivo = 0 OrElse anoLectivo = 0 OrElse grupo = -1 Then Return returnList

      ' Passing grupo (0 or more) and pkDisciplina restricts the reused query to the same subject
      ' and group.
      Return ProfisionalService.DaListaAulasConjuntasDoProfessor(pkProfessor, anoLectivo, pkDisciplina, grupo)

    End Function

    ''' <summary> Devolve o PK do Grupo de Aulas Conjuntas </summary>
    ''' <param name="horario">Horário de Docente para Aulas Conjuntas</param>
    ''' <returns>PK do Grupo de Aulas Conjuntas | 0, se insucesso</returns>
    Public Shared Function DaPk_GrupoAulasConjuntasPelaCelulaHorario(horario As DALDTOs.DTOHorarioDocenteConjunto, anoLectivo As Integer) As Integer
      ' Returns 0 without querying only when the cell is neither of the professional modality nor
      ' marked as joint; every other cell goes to the key-based overload.
      If horario.ModalidadeDeEnsino <> ModalidadeDeEnsino.Profissional AndAlso Not horario.EConjunto Then Return 0
      Return DaPk_GrupoAulasConjuntasPelaCelulaHorario(horario.FK_Professor, horario.FK_Disciplina, horario.FK_Turma, horario.NumeroTurno, anoLectivo)
    End Function

    ''' <summary> Devolve o PK do Grupo de Aulas Conjuntas </summary>
    ''' <param name="fkProfessor">PK do Professor</param>
    ''' <param name="fkDisciplina">PK da Disciplina</param>
    ''' <param name="fkTurma">PK da Turma</param>
    ''' <param name="numeroTurno">Ordem do Turno pretendido</param>
    ''' <param name="anoLectivo">Ano Lectivo</param>
    ''' <returns>PK do Grupo de Aulas Conjuntas | 0, se insucesso</returns>
    Public Shared Function DaPk_GrupoAulasConjuntasPelaCelulaHorario(fkProfessor As Integer, fkDisciplina As Integer, fkTurma As Integer, numeroTurno As Integer, anoLectivo As Integer) As Integer
      ' Among the professor's joint links for the subject, finds the first positive group number
      ' (in query order) that contains the given class and shift number. It returns the smallest
      ' PK_GrupoAulasConjuntas in that group, or 0 when none matches.
      Dim returnInt As Integer = 0
      ' Any of professor, subject, class or year being 0, or the subsystem being absent, gives 0.
      If Not (SubSistema.TemProfissional(False) AndAlso fkProfessor <> 0 AndAlso fkDisciplina <> 0 AndAlso fkTurma <> 0) OrElse anoLectivo = 0 Then Return returnInt

      Dim lcrc = ProfisionalService.DaListaAulasConjuntasDoProfessor(fkProfessor, anoLectivo, fkDisciplina)
      If lcrc.Count = 0 Then Return returnInt
      ' Group 0 rows are excluded, so links without a joint group never match.
      Dim lcrf As IEnumerable(Of Integer) = (From ac In lcrc Where ac.Grupo > 0 Select ac.Grupo).Distinct
      For Each row In lcrf
        Dim l4 As List(Of GruposAulasConjuntasProfissional) = (From ac In lcrc Where ac.Grupo = row).ToList
        ' Example: group 2 contains class 7 shift 1, and its rows have keys 40 and 38. The result
        ' is 38 and the loop stops there.
        If l4.Any(Function(ag) ag.FK_Turma = fkTurma AndAlso ag.NumeroTurno = numeroTurno) Then returnInt = l4.Min(Function(ag) ag.PK_GrupoAulasConjuntas) : Exit For
      Next row
      Return returnInt
    End Function

    ''' <summary>
    ''' Devolve as turmas em sessão e respectivos docentes associados, a cada qual, ao grupo de disciplinas pretendido;
    ''' Para prestação de serviço ao DetailView de Horários
    ''' </summary>
    ''' <param name="dia">Dia da Semana na grelha de Horário</param>
    ''' <param name="horaInicio">Hora de Inicio da Aula</param>
    ''' <param name="horaTermo">Hora de Termino da Aula</param>
    ''' <param name="pkDisciplina">PK do Grupo de Disciplinas</param>
    ''' <param name="AnoCurricular123">Mostra ano regular (1,2,3)</param>
    ''' <param name="PKTurma">PK da Turma</param>
    ''' <returns>Lista de Detalhe de Turmas e Docentes em conjunto, para Aulas Conjuntas</returns>    
    Public Shared Function ListarTurmasEDocentesDoConjunto(dia As Date, horaInicio As String, horaTermo As String, pkDisciplina As Integer, anoLectivo As Integer, AnoCurricular123 As Boolean, PKTurma As Integer) As IEnumerable(Of DetalhesTurmaConjuntoNoHorarioProfissional)
      ' Converts the start and end time strings into a timetable slot of the class's year, then
      ' delegates to the slot-based overload.
      If Not SubSistema.TemProfissional(False) Then Return (New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)()).AsEnumerable
      Dim ANS = New BriteRix.DAL.AnoLectivoService

      ' Both time strings must match exactly. When no slot matches, DefaultIfEmpty supplies a
      ' placeholder built from zeros and empty strings, and only a Tempo above 0 continues to the
      ' query.
      Dim tempoLectivo As Integer = ANS.DaListaTemposLectivosByAnoLectivo(anoLectivo, PKTurma).Where(Function(t) t.HoraInicio = horaInicio AndAlso t.HoraTermo = horaTermo).DefaultIfEmpty(New BriteRix.DALDTOs.DTOTemposLectivos(0, 0, 0, "", "")).FirstOrDefault.Tempo
      If tempoLectivo > 0 Then Return ListarTurmasEDocentesDoConjunto(dia, tempoLectivo, pkDisciplina, anoLectivo, AnoCurricular123)
      Return (New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)()).AsEnumerable

    End Function

    ''' <summary>
    ''' Devolve as turmas em sessão e respectivos docentes associados, a cada qual, ao grupo de disciplinas pretendido;
    ''' Para prestação de serviço ao DetailView de Horários
    ''' </summary>
    ''' <param name="dia">Dia da Semana na grelha de Horário</param>
    ''' <param name="tempoLectivo">Tempo Lectivo da Aula</param>
    ''' <param name="pkDisciplina">PK do Grupo de Disciplinas</param>
    ''' <param name="AnoCurricular123">Mostra ano regular (1,2,3)</param>
    ''' <returns>Lista de Detalhe de Turmas e Docentes em conjunto, para Aulas Conjuntas</returns>
    Public Shared Function ListarTurmasEDocentesDoConjunto(dia As Date, tempoLectivo As Integer, pkDisciplina As Integer, anoLectivo As Integer, AnoCurricular123 As Boolean) As IEnumerable(Of DetalhesTurmaConjuntoNoHorarioProfissional)
      Dim returnList = New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)
      ' Empty when the subsystem is absent, or the slot, subject or year is 0.
      If Not (SubSistema.TemProfissional(False) AndAlso tempoLectivo <> 0 AndAlso pkDisciplina <> 0) OrElse anoLectivo = 0 Then Return returnList

      ' The builder produces the SELECT and JOIN text, and a hand-written parameterised WHERE is
      ' appended. Columns are aliased so rows are read by alias below. Matching
      ' ProfessorTurno.Fk_Professor to the timetable's teacher keeps only that teacher's shift
      ' link. Grupo > 0 limits the rows to joint groups, and ISNULL turns a missing option group
      ' into 0.
      Dim dt As DataTable =
          MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional,
                BriteRix.DAL.DB.Select(BriteRix.DAL.HorarioData.Columns.Pk_HorarioDatas,
                              BriteRix.DAL.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " PK_Professor",
                              BriteRix.DAL.HorarioData.Fk_TurmaColumn.QualifiedName & " PK_Turma",
                              BriteRix.DAL.HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " PK_OfertaCurricular",
                              BriteRix.DAL.HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " PK_OfertaTurno",
                              BriteRix.DAL.OfertaTurno.Columns.Numero & " Turno",
                              BriteRix.DAL.HorarioData.Fk_SalaColumn.QualifiedName & " PK_Sala",
                              BriteRix.DAL.Turma.Fk_AnoColumn.QualifiedName & " FK_Ano",
                              BriteRix.DAL.Turma.DesignacaoColumn.QualifiedName & " DesignacaoTurma",
                              "ISNULL(" & BriteRix.DAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) FK_GrupoOpcaoDisciplinar",
                              BriteRix.DAL.GrupoAulasConjunta.GrupoColumn.QualifiedName & " Grupo") _
                   .From(BriteRix.DAL.HorarioData.Schema) _
                   .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.HorarioData.Fk_OfertaTurnoColumn) _
                   .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.HorarioData.Fk_OfertaCurricularColumn) _
                   .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.HorarioData.Fk_TurmaColumn) _
                   .InnerJoin(BriteRix.DAL.HorarioProfessore.Fk_HorarioDatasColumn, BriteRix.DAL.HorarioData.Pk_HorarioDatasColumn) _
                   .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                   .InnerJoin(BriteRix.DAL.GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn) _
                   .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                   .BuildSqlStatement &
                " WHERE " & String.Join(" AND ", {BriteRix.DAL.HorarioData.DataColumn.QualifiedName & " = @dia",
                                                  BriteRix.DAL.HorarioData.TempoLectivoColumn.QualifiedName & " = @tempoLectivo",
                                                  BriteRix.DAL.Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo",
                                                  BriteRix.DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = @pkDisciplina",
                                                  BriteRix.DAL.GrupoAulasConjunta.GrupoColumn.QualifiedName & " > 0",
                                                  BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = " & BriteRix.DAL.HorarioProfessore.Fk_ProfessorColumn.QualifiedName,
                                                  BriteRix.DAL.ProfessorTurno.ActivoColumn.QualifiedName & " <> 0"}),
                MilaLia.Core.SQL.Parameter("dia", MilaLia.Core.Extensions.Dates.ToSqlDate(dia)),
                MilaLia.Core.SQL.Parameter("tempoLectivo", tempoLectivo),
                MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo),
                MilaLia.Core.SQL.Parameter("pkDisciplina", pkDisciplina))

      ' Teacher identities are loaded in one batch for the distinct PK_Professor values, not once
      ' per row.
      Dim idProfessores = TalroZo.EnsinoBasico.UtilService.DaIdentProfs(MilaLia.Core.Extensions.[Data].DataTables.Distinct(dt, "PK_Professor"))

      For Each row As DataRow In dt.Rows

        Dim pkHorario As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.HorarioData.Columns.Pk_HorarioDatas, 0)
        Dim pkTurma As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "PK_Turma", 0)
        Dim fkano As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "FK_Ano", 0)
        Dim pkProfessor As Integer = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "PK_Professor", 0)
        ' A teacher missing from the batch gets a new empty Professor object, so the name comes
        ' from that object's default.
        Dim idProfessor = MilaLia.Core.Extensions.Collections.Dictionaries.Try(Of Integer, InovarDal.DALIDENT.Professor)(idProfessores, pkProfessor, New InovarDal.DALIDENT.Professor)

        ' PK_Disciplina is the requested subject for every row, and the year text comes from
        ' GetDescricaoAnoCurricular on the raw FK_Ano.
        returnList.Add(New DetalhesTurmaConjuntoNoHorarioProfissional() With {
                                 .Ano = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(fkano, AnoCurricular123), .PK_Ano = fkano, .PK_Horario = pkHorario,
                                 .PK_Turma = pkTurma, .Turma = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "DesignacaoTurma", ""), .PK_Professor = pkProfessor,
                                 .Professor = idProfessor.Nome, .PK_Disciplina = pkDisciplina, .PK_OfertaTurno = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "PK_OfertaTurno", 0),
                                 .PK_OfertaCurricular = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "PK_OfertaCurricular", 0),
                                 .Turno = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "Turno", 0), .Grupo = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "Grupo", 0),
                                 .PK_Sala = MilaLia.Core.Extensions.[Data].DataRows.[Try](row, "PK_Sala", 0)})
      Next

      ' Ordered by year key, then by class name.
      Return returnList.OrderBy(Function(x) x.PK_Ano).ThenBy(Function(x) x.Turma)

    End Function

    Public Shared Function DaNumeroTurno(PK_OfertaTurno As Integer) As Integer

      ' A key of 0 returns 0 without loading anything.
      If PK_OfertaTurno = 0 Then Return 0
      Dim oferta As New BriteRix.DAL.OfertaTurno(PK_OfertaTurno)
      ' When the record loads as new (no stored row for the key), the shift number is 0.
      If oferta.IsNew Then Return 0
      Return oferta.Numero

    End Function

    ''' <summary>
    ''' Mutable row for the joint-class detail view produced by ListarTurmasEDocentesDoConjunto.
    ''' </summary>
    Public Class DetalhesTurmaConjuntoNoHorarioProfissional

      Property PK_Horario As Integer
      Property PK_Turma As Integer
      Property PK_Ano As Integer
      Property PK_Professor As Integer
      Property PK_Disciplina As Integer
      Property PK_Sala As Integer
      Property PK_OfertaTurno As Integer
      Property PK_OfertaCurricular As Integer
      Property PK_GrupoOpcaoDisciplinar As Integer
      Property Grupo As Integer
      Property Professor As String
      Property Ano As String
      Property Turma As String
      Property Turno As Integer

      ''' <summary>
      ''' Overwrites every one of this instance's properties with those of value and returns this
      ''' same instance, not a new object. To get an independent copy, call it on a fresh instance.
      ''' </summary>
      Public Function GetCopy(value As DetalhesTurmaConjuntoNoHorarioProfissional) As DetalhesTurmaConjuntoNoHorarioProfissional

        PK_Horario = value.PK_Horario
        PK_Turma = value.PK_Turma
        PK_Ano = value.PK_Ano
        PK_Professor = value.PK_Professor
        PK_Disciplina = value.PK_Disciplina
        PK_OfertaTurno = value.PK_OfertaTurno
        PK_OfertaCurricular = value.PK_OfertaCurricular
        PK_GrupoOpcaoDisciplinar = value.PK_GrupoOpcaoDisciplinar
        Professor = value.Professor
        Ano = value.Ano
        Turma = value.Turma
        Turno = value.Turno
        PK_Sala = value.PK_Sala
        Grupo = value.Grupo
        Return Me

      End Function

    End Class

    ''' <summary>
    ''' Classe auxiliar para tratamento dos anos escolares e curso da turma
    ''' </summary>
    Public Class DadosAnosNomeEscolarTurma

      ''' <summary>
      ''' Course key used, either as passed in or looked up from the class when 0 was given.
      ''' </summary>
      Public Property IdCurso As Integer
      ''' <summary>
      ''' PK_NomeAnoEscolar of the class's own entry in ListaNomeAnoEscolar, or 0 when the class is
      ''' not in the list.
      ''' </summary>
      Public Property IdAno As Integer
      Public Property ListaNomeAnoEscolar As List(Of TalroZo.DALDTOs.DTONomeAnoEscolar)
    End Class

    ''' <summary>
    ''' Devolve Anos e Curso da turma
    ''' </summary>
    ''' <param name="idTurma">Pk da turma</param>
    ''' <param name="anoCurricular123">Flag que indica se a turma é ou não de 1 - 3º ano</param>
    ''' <returns>Objeto com idano e lista</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDadosAnosNomeEscolarTurma(idTurma As Integer, idCurso As Integer, anoCurricular123 As Boolean) As DadosAnosNomeEscolarTurma
      ' The course is looked up from the class only when idCurso is 0.
      Dim dto = New DadosAnosNomeEscolarTurma
      If idCurso = 0 Then idCurso = DevolvePKCurso(idTurma)
      ' The year id is the PK_NomeAnoEscolar of the first list entry whose IdTurma equals idTurma;
      ' 0 when no entry matches.
      Dim lista As List(Of TalroZo.DALDTOs.DTONomeAnoEscolar) = ProfissionalCursoService.GetNomesAnosEscolaresByCursoTurma(idCurso, idTurma, anoCurricular123)

      'idCurso necessário para formação dos anos dos Grupos de Disciplinas (via dropdown)
      Dim idAno As Integer = If(lista.Any(Function(x) x.IdTurma = idTurma),
                                lista.Find(Function(x) x.IdTurma = idTurma).PK_NomeAnoEscolar,
                                0)

      dto.IdCurso = idCurso
      dto.IdAno = idAno
      dto.ListaNomeAnoEscolar = lista
      Return dto
    End Function
#Region "Horário de Docente"

#Region "Métodos do horário não associados ao ProfissionalHorariosService"

    ''' <summary>
    ''' The error flag True on Obsolete makes any call to this member a compile error. The body only
    ''' forwards to ProfissionalHorariosService.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Public Shared Function Get_HorarioDocente(pkProfessor As Integer, inicio As Date, fim As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As IEnumerable(Of DALDTOs.DTOHorarioDocente)
      Return ProfissionalHorariosService.Get_HorarioDocente(pkProfessor, inicio, fim, anoLetivo, SumariosPorHoraInicioFim)
    End Function

    ''' <summary>
    ''' Also marked as a compile error for callers; it forwards unchanged to
    ''' ProfissionalHorariosService.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Public Shared Function Get_HorarioDocenteConjuntoAgrupado(pkProfessor As Integer, inicio As Date, fim As Date, anoLetivo As Integer, SumariosPorHoraInicioFim As Boolean) As IEnumerable(Of DALDTOs.DTOHorarioDocenteConjunto)
      Return ProfissionalHorariosService.Get_HorarioDocenteConjuntoAgrupado(pkProfessor, inicio, fim, anoLetivo, SumariosPorHoraInicioFim)
    End Function

    ''' <summary>
    ''' Returns an empty list whatever the arguments.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Private Shared Function GetSumariosParaCelulas(idDocente As Integer, inicio As Date, termo As Date) As List(Of DALDTOs.DTOHorarioDocente)
      Return New List(Of DALDTOs.DTOHorarioDocente)()
    End Function

    ''' <summary>
    ''' Returns an empty list whatever the arguments.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Friend Shared Function GetSumariosTurmaParaCelulas(idTurma As Integer, inicio As Date, termo As Date) As List(Of DALDTOs.DTOHorarioDocente)
      Return New List(Of DALDTOs.DTOHorarioDocente)()
    End Function

    ''' <summary>
    ''' Returns an empty list whatever the arguments.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Private Shared Function GetSumariosParaCelulas_Common(WhereConditions As String) As List(Of DALDTOs.DTOHorarioDocente)
      Return New List(Of DALDTOs.DTOHorarioDocente)()
    End Function

    ''' <summary>
    ''' Forwards all nine arguments unchanged; calls to it are rejected at compile time.
    ''' </summary>
    <Obsolete("Esta função agora está em TalroZo.GLOBAL_.Profissional.ProfissionalHorariosService", True)>
    Public Shared Function Get_PkHorario(FK_Escola As Integer, AnoLectivo As Integer, Dia As Date, HoraInicio As String, HoraTermo As String, FK_Disciplina As Integer, FK_Professor As Integer, FK_Turma As Integer, NumeroTurno As Integer) As Integer
      Return ProfissionalHorariosService.Get_PkHorario(FK_Escola, AnoLectivo, Dia, HoraInicio, HoraTermo, FK_Disciplina, FK_Professor, FK_Turma, NumeroTurno)
    End Function

    ''' <summary>
    ''' Always returns 0 and cannot be called without a compile error.
    ''' </summary>
    <Obsolete("Os horários do profissional passaram a guardar a hora de Inicio/Termo. Usar Get_PkHorario pelas horas do horário.", True)>
    Public Shared Function Get_PkHorario(AnoLectivo As Integer, Dia As Date, TempoLectivo As Integer, FK_Disciplina As Integer, FK_Professor As Integer, FK_Turma As Integer, NumeroTurno As Integer) As Integer
      Return 0
    End Function

#End Region

#End Region

#Region "Actividades Abertas"
    ''' <summary>
    ''' Matches free-text class names against the professional classes of the school and year, then
    ''' lists the enrolled students of each matched class with its full class name.
    ''' </summary>
    Public Shared Function DaListaAlunosPeloNomeTurma(lstNomes As List(Of String), anoLetivo As Integer, escolaID As Integer, AnoCurricular123 As Boolean) As List(Of DALDTOs.DTOAlunosActividadeAberta)

      Dim DAL As New BriteRix.DAL.TurmaWebService
      Dim listStr As New List(Of String)
      ' Names are upper-cased with "%" and spaces removed, so "10 a%" becomes "10A". The class
      ' names below are normalised the same way before comparison.
      lstNomes.ForEach(Sub(x) listStr.Add(x.ToUpper.Replace("%", "").Replace(" ", "")))

      ' Attendance hours are not requested, which avoids one director-data query per class.
      Dim oTurmas = ProfisionalService.DevolveTurmasProfissional(escolaID, anoLetivo, False, AnoCurricular123)
      Dim listTurmas As List(Of TalroZo.DALDTOs.DTOTurmas) = (From t In oTurmas Where MilaLia.Core.Extensions.Collections.Lists.IsIn(t.NomeTurmaComNomeAnoEscolar.Replace(" ", "").ToUpper, listStr.ToArray)).ToList
      ' Distinct keeps each class key once even if several input names match it.
      Dim listaIdsTurma As List(Of Integer) = (From t As TalroZo.DALDTOs.DTOTurmas In listTurmas Select t.PK_Turma).Distinct.ToList
      Dim list As New List(Of DALDTOs.DTOAlunosActividadeAberta)

      If listaIdsTurma Is Nothing OrElse listaIdsTurma.Count = 0 Then Return list

      For Each item In listaIdsTurma
        Dim oList As New List(Of BriteRix.DALDTOs.DTOAlunoTurma_InovarAlunos)
        Dim idturma = item
        oList.AddRange(DAL.GetListaAlunosTurma_InovarAlunos(idturma))
        ' The full class name is taken from the class list already loaded, not from a new query.
        Dim NomeTurmaCompleto As String = (From Q In oTurmas Where Q.PK_Turma = idturma).FirstOrDefault.NomeTurmaComNomeAnoEscolar
        For Each row In oList
          list.Add(New DALDTOs.DTOAlunosActividadeAberta(row._FKAluno, row._NomeAluno, row._Processo, NomeTurmaCompleto, ModalidadeDeEnsino.Profissional))
        Next
      Next

      Return list

    End Function
#End Region

#Region "EnviarMail - Encarregado de educação"

    ''' <summary>
    ''' Returns the parent representatives, delegates and sub-delegates enrolled in a class, each
    ''' with guardian and student name and email.
    ''' </summary>
    Public Shared Function DaDelegadosERepresentantesPais(idTurma As Integer) As IEnumerable(Of TalroZo.DALDTOs.DTORepresentanteTurma)

      Dim objUtilService As New UtilService
      Dim lista As New List(Of TalroZo.DALDTOs.DTORepresentanteTurma)

      ' A class key of 0 or an absent subsystem returns an empty list before any query.
      If idTurma = 0 OrElse Not SubSistema.TemProfissional(False) Then Return lista

      ' AndExpression and CloseExpression put the three role checks in parentheses, so the OR
      ' conditions stay within the class and enrolment-status filter. The left join keeps students
      ' with no guardian; their guardian name and email fall back to empty strings.
      Dim query = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Matricula.Columns.RepresentantePais, _
                                                    BriteRix.DAL.Matricula.Columns.DelegadoTurma, _
                                                     BriteRix.DAL.Matricula.Columns.SubDelegadoTurma, _
                                                    BriteRix.DAL.Matricula.Columns.Fk_Aluno, _
                                                    BriteRix.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, _
                                                    BriteRix.DAL.EncarregadoEducacao.Columns.Nome, _
                                                   BriteRix.DAL.EncarregadoEducacao.Columns.Email) _
                     .From(BriteRix.DAL.Matricula.Schema) _
                     .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn) _
                     .InnerJoin(BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                     .LeftOuterJoin(BriteRix.DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, BriteRix.DAL.Matricula.EncarregadoEducacaoColumn) _
                     .Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                     .And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(objUtilService.GetSituacoesMatriculado) _
                     .AndExpression(BriteRix.DAL.Matricula.Columns.RepresentantePais).IsEqualTo(1) _
                     .Or(BriteRix.DAL.Matricula.Columns.DelegadoTurma).IsEqualTo(1) _
                     .Or(BriteRix.DAL.Matricula.Columns.SubDelegadoTurma).IsEqualTo(1) _
                     .CloseExpression _
                     .ExecuteDataSet

      ' Student names and emails come from the identity database in one query over the distinct
      ' student keys of the first result.
      Dim dt As DataTable = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, InovarDal.DALIDENT.IdentAluno.Columns.Nome, InovarDal.DALIDENT.IdentAluno.Columns.Email) _
                               .From(InovarDal.DALIDENT.IdentAluno.Schema) _
                               .Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(MilaLia.Core.Extensions.[Data].DataTables.Distinct(query.Tables(0), BriteRix.DAL.Matricula.Columns.Fk_Aluno)) _
                               .ExecuteDataSet.Tables(0)
      ' Maps student key to (name, email); a key appearing twice keeps the last row.
      Dim dicAl As New Dictionary(Of Integer, Tuple(Of String, String))
      For Each dw As DataRow In dt.Rows
        dicAl(MilaLia.Core.Extensions.[Data].DataRows.[Try](dw, InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)) = Tuple.Create(MilaLia.Core.Extensions.[Data].DataRows.[Try](dw, InovarDal.DALIDENT.IdentAluno.Columns.Nome, ""), MilaLia.Core.Extensions.[Data].DataRows.[Try](dw, InovarDal.DALIDENT.IdentAluno.Columns.Email, ""))
      Next

      For Each dr As DataRow In query.Tables(0).Rows

        Dim dto_ As New TalroZo.DALDTOs.DTORepresentanteTurma
        dto_.idAluno = MilaLia.Core.Extensions.[Data].DataRows.[Try](dr, BriteRix.DAL.Matricula.Columns.Fk_Aluno, 0)
        dto_.idEncarregadoEducacao = MilaLia.Core.Extensions.[Data].DataRows.[Try](dr, BriteRix.DAL.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao, 0)
        ' The role flags are read as Boolean with False when the column is missing.
        dto_.E_Delegado = MilaLia.Core.Extensions.[Data].DataRows.[Try](Of Boolean)(dr, BriteRix.DAL.Matricula.Columns.DelegadoTurma, False)
        dto_.E_SubDelegado = MilaLia.Core.Extensions.[Data].DataRows.[Try](Of Boolean)(dr, BriteRix.DAL.Matricula.Columns.SubDelegadoTurma, False)
        dto_.E_RepresentantePais = MilaLia.Core.Extensions.[Data].DataRows.[Try](Of Boolean)(dr, BriteRix.DAL.Matricula.Columns.RepresentantePais, False)
        ' A student absent from the identity result gets an empty name and email.
        If dicAl.ContainsKey(dto_.idAluno) Then
          dto_.NomeAluno = dicAl(dto_.idAluno).Item1
          dto_.EMailAluno = dicAl(dto_.idAluno).Item2
        Else
          dto_.NomeAluno = ""
          dto_.EMailAluno = ""
        End If

        dto_.NomeEE = MilaLia.Core.Extensions.[Data].DataRows.[Try](dr, BriteRix.DAL.EncarregadoEducacao.Columns.Nome, "")
        dto_.EMailEE = MilaLia.Core.Extensions.[Data].DataRows.[Try](dr, BriteRix.DAL.EncarregadoEducacao.Columns.Email, "")

        lista.Add(dto_)

      Next

      Return lista

    End Function

#End Region

#Region "Directores de Curso"

    ''' <summary>
    ''' Instance method, so callers need an object of this class. It returns the distinct school
    ''' keys of classes in which idDocente is course director for the year.
    ''' </summary>
    Public Function GetEscolasDoDC(AnoLectivo As Integer, idDocente As Integer) As List(Of Integer)

      ' A year or teacher of 0 returns an empty list without querying.
      If AnoLectivo = 0 OrElse idDocente = 0 Then
        Return New List(Of Integer)
      End If

      Dim tb = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento) _
                                    .From(BriteRix.DAL.Turma.Schema) _
                                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                    .And(BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(idDocente) _
                                    .ExecuteDataSet.Tables(0)

      Return MilaLia.Core.Extensions.[Data].DataTables.Distinct(tb, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento)
    End Function

#End Region

    ''' <summary>
    ''' Instance method building class DTOs for the given keys. GROUP BY on every selected column
    ''' collapses the many rows produced by joining curricular offers. A class linked to matrices of
    ''' more than one course still yields one DTO per course.
    ''' </summary>
    Public Function Get_ListaTurmas(pksTurma As IEnumerable(Of Integer), AnoCurricular123 As Boolean, Optional comHorarioAtendimentoDT As Boolean = True) As List(Of TalroZo.DALDTOs.DTOTurmas)
      Dim returnList As New List(Of TalroZo.DALDTOs.DTOTurmas)

      ' Ordering by year order within the level, then class name, then course name fixes the order
      ' of the returned list.
      Dim dt = BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Columns.Pk_Turma, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Tables.NomeAnoEscolar & "." & BriteRix.DAL.NomeAnoEscolar.Columns.Designacao, "Ano", SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Curso.NomeColumn, "NomeCurso", SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Tables.Turma & "." & BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.Turma.Columns.Designacao, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.NomeAnoEscolar.OrdemNoNivelColumn, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_ProfessorDirectorTurmaColumn, BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Curso.Fk_SistemaEnsinoColumn, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.DTDiaSemanaAtendeColumn, BriteRix.DAL.Turma.Columns.DTDiaSemanaAtende, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_TempoLectivoDTTempoAtendeColumn, "TempoAtendeDT", SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_EscolaAgrupamentoColumn, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Curso.Pk_CursoColumn, BriteRix.DAL.Curso.Columns.Pk_Curso, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_AnoColumn, BriteRix.DAL.Turma.Columns.Fk_Ano, SubSonic.AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(BriteRix.DAL.Turma.AnoLectivoColumn, BriteRix.DAL.Turma.Columns.AnoLectivo, SubSonic.AggregateFunction.GroupBy)) _
                                    .From(BriteRix.DAL.Turma.Schema) _
                                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn) _
                                    .InnerJoin(BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(BriteRix.DAL.Curso.Pk_CursoColumn, BriteRix.DAL.MatrizCurricular.Fk_CursoColumn) _
                                    .InnerJoin(BriteRix.DAL.NomeAnoEscolar.Pk_NomeAnoEscolarColumn, BriteRix.DAL.Turma.Fk_AnoColumn) _
                                    .Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(pksTurma) _
                                    .OrderAsc(BriteRix.DAL.NomeAnoEscolar.Columns.OrdemNoNivel, BriteRix.DAL.Tables.Turma & "." & BriteRix.DAL.Turma.Columns.Designacao, BriteRix.DAL.Curso.Columns.Nome) _
                                    .ExecuteDataSet.Tables(0)

      ' School records are loaded once for all distinct school keys in the result.
      Dim dictEscolas = TalroZo.EnsinoBasico.UtilService.HashEscolaAgrupamento(MilaLia.Core.Extensions.[Data].DataTables.Distinct(dt, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento))
      For Each row As DataRow In dt.Rows
        ' The DTO year field uses the shifted code, while the description on the following lines
        ' uses the raw Fk_Ano.
        Dim FK_Ano As Integer = ProfisionalService.GetFKAnoProfissionalMartelado(MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_Ano, 0))
        ' An unknown school key falls back to a new empty school record, so the name comes from
        ' that record's default.
        Dim DescricaoEscola As String = MilaLia.Core.Extensions.Collections.Dictionaries.Try(Of Integer, InovarDal.DALIDENT.EscolasAgrupamento)(dictEscolas, MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, 0), New InovarDal.DALIDENT.EscolasAgrupamento).NomeEscola
        Dim DescricaoAno As String = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_Ano, 0), AnoCurricular123)
        Dim nomeCursoCompleto As String = MilaLia.Core.Extensions.[Data].DataRows.[Try](Of String)(row, "NomeCurso", "")
        ' The course name is cut before its first "(" and trimmed, so "ABC (DEF)" becomes "ABC". A
        ' name without "(" is only trimmed.
        Dim posParentese As Integer = InStr(nomeCursoCompleto, "(", CompareMethod.Text)
        Dim nomeCurso As String = Trim(If(posParentese > 0, Mid(nomeCursoCompleto, 1, posParentese - 1), nomeCursoCompleto))

        Dim DTOT As New TalroZo.DALDTOs.DTOTurmas(MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Pk_Turma, 0), FK_Ano, MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, 0), MilaLia.Core.Extensions.[Data].DataRows.[Try](Of String)(row, BriteRix.DAL.Turma.Columns.Designacao, ""), DescricaoAno, "Prof - " & DescricaoAno, _
                                                     DescricaoEscola, _
                                                     True, MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Curso.Columns.Pk_Curso, 0), nomeCurso, _
                                                     MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, 0), MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.DTDiaSemanaAtende, 0), 0, "", "", MilaLia.Core.Extensions.[Data].DataRows.[Try](row, BriteRix.DAL.Turma.Columns.AnoLectivo, 0), ModalidadeDeEnsino.Profissional)

        ' Attendance hours are loaded by default, one director-data query per class.
        If comHorarioAtendimentoDT Then
          Dim HoraAtendimentoDT = ProfisionalService.DevolveHoraAtendimentoDT_Completo(DTOT.PK_Turma)
          DTOT.HoraInicioAtendimentoDT = HoraAtendimentoDT.Item1
          DTOT.HoraTermoAtendimentoDT = HoraAtendimentoDT.Item2
        End If

        returnList.Add(DTOT)
      Next

      Return returnList
    End Function

    ''' <summary> Devolve a configuração de uma determinada escola </summary>
    ''' <param name="idEscola">PK da Escola</param>
    ''' <returns>Configuração</returns>
    ''' <remarks></remarks>
    Public Shared Function GetConfig(idEscola As Integer) As BriteRix.DAL.Configuracao
      ' Without the professional subsystem, returns an unloaded Configuracao instead of querying.
      If Not SubSistema.TemProfissional(False) Then Return New BriteRix.DAL.Configuracao()
      ' Loads the configuration record whose Fk_Escola column equals idEscola.
      Return New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, idEscola)
    End Function

  End Class
End Namespace
