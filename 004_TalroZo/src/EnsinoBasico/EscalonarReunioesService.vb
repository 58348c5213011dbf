' Builds candidate schedules of teacher meetings, in which classes are grouped into numbered
' blocks, and stores, reads and deletes the chosen schedules. Class and teacher pairs come from
' the regular database (keys "R" + class id) and, when the constructor sets ComProfissional, from
' the professional database (keys "P" + class id); teachers are identified by their numeric
' NumeroContribuinte. GeraCalendario passes these pairs to a planner that places pinned classes
' first. The planner then fills blocks greedily once for each rotation of the class list, so it
' returns one candidate plan per rotation. SaveBlocosTurmas, GetCalendario, GetDicBlocosTempos and
' DeleteCalendario keep each chosen plan and its block times under an integer option.
Option Strict On
Imports System.Linq
Imports InovarDal
Imports DALIDENT = InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports BriteRix
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs

Namespace EnsinoBasico

    Public Class EscalonarReunioesService

        ''' <summary>
        ''' Model-persistence keys for the lists of RestricoesBlocosTurma. Entries marked not Ativo
        ''' name the regular (KeyRegular) or professional (KeyProfissional) classes that
        ''' GetTurmasProfessores leaves out.
        ''' </summary>
        Private Const KeyRegular As String = "RestricoesBlocosTurmaRegular"
        Private Const KeyProfissional As String = "RestricoesBlocosTurmaProfissional"

        ''' <summary>
        ''' Read once, when the object is built. Every professional branch below checks it, so a
        ''' False value limits all results to "R" keys.
        ''' </summary>
        Private ComProfissional As Boolean

        ''' <summary>
        ''' Captures whether the professional subsystem is present, because later calls need that
        ''' flag.
        ''' </summary>
        Public Sub New()
            ComProfissional = SubSistema.TemProfissional(False)
        End Sub

        ''' <summary>
        ''' Room id to name map, passed through from SalasService without change.
        ''' </summary>
        Public Shared Function GetSalas() As Dictionary(Of Integer, String)
            Return SalasService.HashSalasSimples()
        End Function

        ''' <summary>
        ''' Produces one block plan per rotation of l. Each pass rotates the list by one and then
        ''' puts every line into the lowest-numbered block it fits. The list is rotated in place,
        ''' and after the final rotation it is back in its starting order. With A,B,C the front goes
        ''' C, then B, then A, so there are three plans.
        ''' </summary>
        Private Function Planifica(l As LinkedList(Of LinhaTurmaProfessores)) As List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Dim lRestr As New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            ' The loop stops when this class returns to the front. For that reason l must hold at
            ' least one line.
            Dim fTurma = l.First.Value.Turma
            Dim lTurmasDesloc As IEnumerable(Of LinhaTurmaProfessores) = l.Reverse()
            Dim lTurmaActual As String
            ' Each pass builds a fresh dicBloco, so the plans are independent of each other.
            Do
                lTurmaActual = DeslocaElemetosLista(l)
                Dim dicBloco As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
                For Each linha As LinhaTurmaProfessores In l
                    Dim idBloco As Integer = 1
                    ' Starting at block 1, the search moves up while the block exists and
                    ' TurmaTemProfessoresNobloco returns True for it. For example, if blocks 1 and
                    ' 2 exist and only block 1 is rejected, the line joins block 2. If both are
                    ' rejected, block 3 is created.
                    While dicBloco.ContainsKey(idBloco) AndAlso linha.TurmaTemProfessoresNobloco(dicBloco(idBloco))
                        idBloco += 1
                    End While
                    ' The search stopped at a number that has no block yet, so a new block is
                    ' opened holding only this line.
                    If Not dicBloco.ContainsKey(idBloco) Then
                        dicBloco(idBloco) = {linha}.ToList
                    Else
                        dicBloco(idBloco).Add(linha)
                        idBloco = 1
                    End If
                Next
                lRestr.Add(dicBloco)
            Loop While fTurma <> lTurmaActual
            Return lRestr
        End Function

        ''' <summary>
        ''' Rotates the list one step by moving its last node to the front, then returns the Turma
        ''' of the new first node. The node must be removed before AddFirst, because a
        ''' LinkedListNode can belong to only one list position. The list must not be empty.
        ''' </summary>
        Private Function DeslocaElemetosLista(ByRef lista As LinkedList(Of LinhaTurmaProfessores)) As String
            Dim ultimo = lista.Last
            lista.RemoveLast()
            lista.AddFirst(ultimo)
            Return lista.First.Value.Turma
        End Function

        ''' <summary>
        ''' Collects the class and teacher pairs used by GeraCalendario. The regular query keeps
        ''' active teacher offerings for anoLetivo whose discipline is not in listaDisciplinas,
        ''' whose class is not excluded by the persisted restrictions and whose year is in
        ''' listaAnosEscolares. The professional query applies the matching filters. Each teacher id
        ''' becomes its NumeroContribuinte, and classes grouped into another class are recorded
        ''' under the target class.
        ''' </summary>
        Public Function GetTurmasProfessores(anoLetivo As Integer,
        listaAnosEscolares As List(Of Integer),
          listaAnosEscolaresProfissional As List(Of Integer),
        listaDisciplinas As List(Of Integer),
         listaDisciplinasPro As List(Of Integer)) As LinkedList(Of LinhaTurmaProfessores)

            Dim cRestricoes As New TurmasConfiguracoesService
            ' Either list may be Nothing when nothing has been stored under its key; the Nothing
            ' checks below cover that case.
            Dim lRestr = NewModelPersistence.DeSerializeModel(Of List(Of RestricoesBlocosTurma))(KeyRegular)
            Dim lRestr_Pro = NewModelPersistence.DeSerializeModel(Of List(Of RestricoesBlocosTurma))(KeyProfissional)
            ' Holds the ids of regular classes whose restriction entry is inactive. These ids feed
            ' the NOT IN clause on Pk_Turma.
            Dim lTurmasNaoConsider As New List(Of Integer)
            If lRestr IsNot Nothing Then
                For Each item In lRestr.Where(Function(x) Not x.Ativo)
                    lTurmasNaoConsider.Add(item.IDTurma)
                Next
            End If

            ' Only anoLetivo is sent as a parameter. The three id lists are written into the SQL
            ' text through UtilService.BuildIN, and the rows come back ordered by class id.
            Dim sSql As String = _
            DB.Select(OfertaCurricular.Columns.Fk_Turma, OfertaProfessor.Columns.Fk_Professor).From(OfertaProfessor.Schema) _
             .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
             .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
             .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
             .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).BuildSqlStatement() _
             & " Where " & Turma.Columns.AnoLectivo & " = @anoLetivo" _
             & " And " & OfertaProfessor.Columns.Activo & " <> 0 " _
             & " And " & Disciplina.Columns.Pk_Disciplina & " NOT IN " & UtilService.BuildIN(listaDisciplinas, "") _
             & " And " & Turma.Columns.Pk_Turma & " NOT IN " & UtilService.BuildIN(lTurmasNaoConsider, "") _
             & " And " & Turma.Columns.Fk_Ano & "  IN " & UtilService.BuildIN(listaAnosEscolares, "") _
             & " Order By  " & Turma.Columns.Pk_Turma

            ' Runs the assembled text on the Basico connection and binds @anoLetivo to the value
            ' passed in.
            Dim rst = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sSql, SQL.Parameter(Of Integer)("anoLetivo", anoLetivo))

            Dim lRR = New LinkedList(Of LinhaTurmaProfessores)
            ' Gets the distinct teacher ids first, so the numbers are looked up in one query
            ' rather than once per row.
            Dim lIDProfessores = rst.Distinct("fk_professor").ToList
            ' The map from teacher id to number. Teachers missing from it are skipped in the loop.
            Dim dicNIFProf = GetDicIDProfessorNIF(lIDProfessores)
            ' The grouping restrictions for the year are loaded once and searched for every row,
            ' for both regular (App = 2) and professional (App = 1) classes.
            Dim lRestricoesAgrTurma = RestricoesTurmasAgrupadasService.Get(anoLetivo)
            For Each dr As DataRow In rst.Rows

                Dim idTurma As Integer = dr.Try("fk_turma", 0)
                Dim idProf As Integer = dr.Try("fk_professor", 0)

                ' Skips teacher ids that returned no Professor row in GetDicIDProfessorNIF.
                If Not dicNIFProf.ContainsKey(idProf) Then Continue For

                Dim nif = dicNIFProf.Try(idProf, "")
                ' A blank or non-numeric NumeroContribuinte is skipped, because CInt below would
                ' fail on it.
                If Not IsNumeric(nif) Then Continue For
                ' If this regular class has a grouping restriction with Agrupada set, the teacher
                ' is recorded under the class it is grouped into (TurmaAgrupadaEm).
                Dim dtRestricaoAgrupada = lRestricoesAgrTurma.Find(Function(x) x.Turma.IdTurma = idTurma And x.Turma.App = 2 And x.Agrupada)
                If dtRestricaoAgrupada IsNot Nothing Then
                    idTurma = dtRestricaoAgrupada.TurmaAgrupadaEm.IdTurma
                End If
                ' Hands the teacher's number and the "R" key to AssociaProfessoresTurma, which
                ' receives the shared list lRR.
                LinhaTurmaProfessores.AssociaProfessoresTurma(lRR, CInt(nif), "R" & idTurma)
            Next

            ' Without the professional subsystem, only "R" keys are returned.
            If Not ComProfissional Then Return lRR
            ' An empty discipline list gets a 0 so that NotIn always has a value. This also adds
            ' the 0 to the caller's list.
            If listaDisciplinasPro.Count = 0 Then
                listaDisciplinasPro.Add(0)
            End If

            ' Holds the ids of professional classes marked inactive in the KeyProfissional
            ' restrictions.
            Dim lTurmasNaoConsiderPro As New List(Of Integer)
            If lRestr_Pro IsNot Nothing Then
                For Each item In lRestr_Pro.Where(Function(x) Not x.Ativo)
                    lTurmasNaoConsiderPro.Add(item.IDTurma)
                Next
            End If

            ' As with the disciplines, -1 keeps the NotIn list from being empty when there are no
            ' exclusions.
            If lTurmasNaoConsiderPro.Count = 0 Then
                lTurmasNaoConsiderPro.Add(-1)
            End If

            ' Builds the professional query with the query builder, so the values are passed by
            ' the builder and not concatenated. The teacher column is aliased IDProfessor for the
            ' lookups below.
            Dim lSQL =
                DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " IDProfessor") _
                .From(DAL.ProfessorTurno.Schema).InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .And(DAL.Turma.Columns.Fk_Ano).In(listaAnosEscolaresProfissional) _
                .And(DAL.MatrizCurricular.Columns.Fk_Disciplina).NotIn(listaDisciplinasPro) _
                .And(DAL.Turma.Columns.Pk_Turma).NotIn(lTurmasNaoConsiderPro) _
                .And(DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
                .ExecuteDataSet().Tables(0)


            ' Replaces the regular map with the numbers of the professional teachers. The regular
            ' rows have already been consumed.
            dicNIFProf = GetDicIDProfessorNIF(lSQL.Distinct("IDProfessor"))

            For Each dr As DataRow In lSQL.Rows

                Dim idTurma As Integer = dr.Try(BriteRix.DAL.Turma.Columns.Pk_Turma, 0)
                Dim idProf As Integer = dr.Try("IDProfessor", 0)

                If Not dicNIFProf.ContainsKey(idProf) Then Continue For

                Dim nif = dicNIFProf.Try(idProf, "")
                If Not IsNumeric(nif) Then Continue For
                ' This is the same grouping substitution as above, but it matches professional
                ' classes (App = 1).
                Dim dtRestricaoAgrupada = lRestricoesAgrTurma.Find(Function(x) x.Turma.IdTurma = idTurma And x.Turma.App = 1 And x.Agrupada)
                If dtRestricaoAgrupada IsNot Nothing Then
                    idTurma = dtRestricaoAgrupada.TurmaAgrupadaEm.IdTurma
                End If
                ' Professional classes go into the same lRR under "P" keys, so the regular and
                ' professional keys cannot collide.
                LinhaTurmaProfessores.AssociaProfessoresTurma(lRR, CInt(nif), "P" & idTurma)
            Next

            Return lRR
        End Function

        ''' <summary>
        ''' Runs the same filtered gathering as GeraCalendario and turns each line into a DTO keyed
        ''' by its Turma string.
        ''' </summary>
        Public Function GetDicDtoTurmaProfessores(anoLetivo As Integer,
        listaAnosEscolares As List(Of Integer),
         listaAnosEscolaresProfissional As List(Of Integer),
         listaDisciplinas As List(Of Integer),
        listaDisciplinasPro As List(Of Integer)) As Dictionary(Of String, DTOTurmaProfessores)

            Dim ltr = GetTurmasProfessores(anoLetivo,
              listaAnosEscolares,
                listaAnosEscolaresProfissional,
              listaDisciplinas,
              listaDisciplinasPro)

            ' Uses the indexer, so if a Turma key were repeated, the last line would win without
            ' an error.
            Dim d As New Dictionary(Of String, DTOTurmaProfessores)
            For Each tp As LinhaTurmaProfessores In ltr
                d(tp.Turma) = New DTOTurmaProfessores(tp.Turma, tp.ListaProfessores)
            Next

            Return d

        End Function

        ''' <summary>
        ''' Unfiltered variant. It takes its pairs from GetDicTurmasProfessores, which applies the
        ''' discipline restrictions stored for the year instead of lists supplied by the caller.
        ''' </summary>
        Public Function GetDicDtoTurmaProfessores(anoLetivo As Integer) As Dictionary(Of String, DTOTurmaProfessores)

            Dim dic = GetDicTurmasProfessores(anoLetivo)
            Dim d As New Dictionary(Of String, DTOTurmaProfessores)
            For Each kv As KeyValuePair(Of String, List(Of Integer)) In dic
                d(kv.Key) = New DTOTurmaProfessores(kv.Key, kv.Value)
            Next

            Return d

        End Function

        ''' <summary>
        ''' Adds each class's school year and a regular/professional flag to the pairs from
        ''' GetDicTurmasProfessores.
        ''' </summary>
        Public Function GetDicDtoTurmaAnoProfessores(anoLetivo As Integer) As Dictionary(Of String, DTOTurmaAnoProfessores)
            Dim dic = GetDicTurmasProfessores(anoLetivo)
            Dim dicAnos = GetDicTurmaAnoEscolarRegularEPro(anoLetivo)


            Dim d As New Dictionary(Of String, DTOTurmaAnoProfessores)
            For Each kv As KeyValuePair(Of String, List(Of Integer)) In dic
                ' The first character of the key gives the source. "R" marks regular, and any
                ' other value (in practice "P") marks professional.
                Dim tipo = kv.Key.Substring(0, 1).ToUpper
                ' dicAnos(kv.Key) throws if a key has no year. Both maps are built for the same
                ' anoLetivo, and both add "P" keys only when ComProfissional is set.
                d(kv.Key) = New DTOTurmaAnoProfessores(kv.Key, dicAnos(kv.Key), kv.Value, tipo = "R")
            Next

            Return d

        End Function


        ''' <summary>
        ''' Maps each teacher id to its NumeroContribuinte text through a single IN query. A missing
        ''' number comes back as "", and an empty input returns an empty map without querying.
        ''' </summary>
        Public Function GetDicIDProfessorNIF(lProfessores As List(Of Integer)) As Dictionary(Of Integer, String)

            ' Returns early so an empty IN list is never built.
            If Not lProfessores.HasItems Then Return New Dictionary(Of Integer, String)

            Dim rst = DALIDENT.DB.Select(DALIDENT.Professor.Columns.Pk_Professor, DALIDENT.Professor.Columns.NumeroContribuinte) _
           .From(DALIDENT.Professor.Schema) _
           .Where(DALIDENT.Professor.Columns.Pk_Professor).In(lProfessores) _
           .ExecuteDataSet.Tables(0)

            Dim d As New Dictionary(Of Integer, String)
            For Each dr As DataRow In rst.Rows
                ' An id that does not match a Professor row simply has no entry, which the callers
                ' test with ContainsKey.
                d(dr.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)) = dr.Try(DALIDENT.Professor.Columns.NumeroContribuinte, "")
            Next

            Return d
        End Function

        ''' <summary>
        ''' Returns the same map as GetDicIDProfessorNIF, but only when the professional subsystem
        ''' exists. Otherwise it returns an empty map.
        ''' </summary>
        Public Function GetDicIDProfessorNifPRo(lProfessores As List(Of Integer)) As Dictionary(Of Integer, String)

            If Not ComProfissional Then Return New Dictionary(Of Integer, String)

            Return GetDicIDProfessorNIF(lProfessores)
        End Function

        ''' <summary>
        ''' Builds display labels keyed like the planner's lines. Regular classes show the year
        ''' name, " º " and the designation. Professional classes show a number, the year name in
        ''' brackets and the designation.
        ''' </summary>
        Public Function GetDicIDTurmaNome(anoLectivo As Integer) As Dictionary(Of String, String)
            Dim lTurma = DALENSINOBASICO.DB.Select() _
         .From(DALENSINOBASICO.Turma.Schema) _
         .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
         .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)

            Dim d As New Dictionary(Of String, String)
            Dim dicNome = GetDicIDAnoNome()
            For Each t As DALENSINOBASICO.Turma In lTurma
                ' dicNome(t.Fk_Ano) throws if a class refers to a year that has no NomeAnoEscolar
                ' row.
                d("R" & t.Pk_Turma) = dicNome(t.Fk_Ano) & " º " & t.Designacao
            Next

            ' Without the professional subsystem, only regular labels are returned.
            If Not ComProfissional Then Return d
            Dim lAno = DAL.DB.Select() _
           .From(DAL.NomeAnoEscolar.Schema) _
            .ExecuteTypedList(Of DAL.NomeAnoEscolar)()

            Dim dicAno As New Dictionary(Of Integer, String)
            For Each ano As DAL.NomeAnoEscolar In lAno
                dicAno(ano.Pk_NomeAnoEscolar) = ano.Designacao
            Next

            Dim ltruma = DAL.DB.Select() _
           .From(DAL.Turma.Schema) _
           .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
           .ExecuteAsCollection(Of DAL.TurmaCollection)

            For Each t As DAL.Turma In ltruma
                ' The number shown is Fk_Ano minus 13. For example, Fk_Ano 14 gives "1(" followed
                ' by that year's designation, ") " and the class designation.
                d("P" & t.Pk_Turma) = CStr(t.Fk_Ano - 13) & "(" & dicAno(t.Fk_Ano) & ") " & t.Designacao
            Next

            Return d

        End Function

        ''' <summary>
        ''' Year id to designation. ToDictionary throws on a repeated Pk_NomeAnoEscolar, whereas
        ''' GetDicIDAnoNome keeps the last value.
        ''' </summary>
        Public Function GetDicAno() As Dictionary(Of Integer, String)
            Dim lAno = DALIDENT.DB.Select() _
                 .From(DALIDENT.NomeAnoEscolar.Schema) _
                  .ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection) _
            .ToDictionary(Function(k) k.Pk_NomeAnoEscolar, Function(x) x.Designacao)

            Return lAno

        End Function

        ''' <summary>
        ''' Class key ("R"/"P" + id) to its Fk_Ano for the given year. Professional classes are
        ''' added only when ComProfissional is set.
        ''' </summary>
        Public Function GetDicAnoTurmas(anoLectivo As Integer) As Dictionary(Of String, Integer)
            Dim lTurma = DALENSINOBASICO.DB.Select() _
         .From(DALENSINOBASICO.Turma.Schema) _
         .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
         .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)

            Dim d As New Dictionary(Of String, Integer)
            Dim dicNome = GetDicIDAnoNome()
            For Each t As DALENSINOBASICO.Turma In lTurma
                d("R" & t.Pk_Turma) = t.Fk_Ano
            Next

            If Not ComProfissional Then Return d
            Dim ltruma = DAL.DB.Select() _
           .From(DAL.Turma.Schema) _
           .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
           .ExecuteAsCollection(Of DAL.TurmaCollection)

            For Each t As DAL.Turma In ltruma
                d("P" & t.Pk_Turma) = t.Fk_Ano
            Next

            Return d

        End Function

        ''' <summary>
        ''' Class key to school label. The label is the school's Sigla when it is not blank;
        ''' otherwise it is NomeEscola.
        ''' </summary>
        Public Function GetDicIDTurmaSiglaEscola(anoLectivo As Integer) As Dictionary(Of String, String)
            Dim lTurma = DALENSINOBASICO.DB.Select() _
           .From(DALENSINOBASICO.Turma.Schema) _
           .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
           .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)

            Dim d As New Dictionary(Of String, String)
            Dim ldicEscola = DALIDENT.DB.Select _
                .From(DALIDENT.EscolasAgrupamento.Schema) _
                .ExecuteAsCollection(Of DALIDENT.EscolasAgrupamentoCollection) _
            .ToDictionary(Function(k) k.Pk_EscolaAgrupamento, Function(v) v)

            Dim tempEscola As DALIDENT.EscolasAgrupamento
            For Each t As DALENSINOBASICO.Turma In lTurma
                ' A class whose school is not in the map gets a placeholder with empty name and
                ' Sigla, so its label becomes "".
                tempEscola = ldicEscola.Try(t.Fk_Escola, New DALIDENT.EscolasAgrupamento With {.NomeEscola = "", .Sigla = ""})
                ' Nothing or a whitespace-only Sigla falls back to NomeEscola.
                d("R" & t.Pk_Turma) = If(tempEscola.Sigla IsNot Nothing AndAlso tempEscola.Sigla.Trim <> "", tempEscola.Sigla, tempEscola.NomeEscola)
            Next

            If Not ComProfissional Then Return d


            Dim lAno = DAL.DB.Select() _
                 .From(DAL.NomeAnoEscolar.Schema) _
                  .ExecuteTypedList(Of DAL.NomeAnoEscolar)()

            Dim dicAno As New Dictionary(Of Integer, String)
            For Each ano As DAL.NomeAnoEscolar In lAno
                dicAno(ano.Pk_NomeAnoEscolar) = ano.Designacao
            Next

            Dim ltruma = DAL.DB.Select() _
           .From(DAL.Turma.Schema) _
           .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
           .ExecuteAsCollection(Of DAL.TurmaCollection)

            For Each t As DAL.Turma In ltruma
                ' Professional classes are linked through Fk_EscolaAgrupamento rather than
                ' Fk_Escola, but the same fallback applies.
                tempEscola = ldicEscola.Try(t.Fk_EscolaAgrupamento, New DALIDENT.EscolasAgrupamento With {.NomeEscola = "", .Sigla = ""})
                d("P" & t.Pk_Turma) = If(tempEscola.Sigla IsNot Nothing AndAlso tempEscola.Sigla.Trim <> "", tempEscola.Sigla, tempEscola.NomeEscola)
            Next



            Return d
        End Function

        ''' <summary>
        ''' Year id to designation built with the indexer, so a repeated id keeps the last
        ''' designation. GetDicIDTurmaNome and GetDicAnoTurmas rely on it.
        ''' </summary>
        Public Function GetDicIDAnoNome() As Dictionary(Of Integer, String)
            Dim d As New Dictionary(Of Integer, String)
            Dim lAno = DALIDENT.DB.Select() _
           .From(DALIDENT.NomeAnoEscolar.Schema) _
           .ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)

            For Each t As DALIDENT.NomeAnoEscolar In lAno
                d(t.Pk_NomeAnoEscolar) = t.Designacao
            Next

            Return d

        End Function

        ''' <summary>
        ''' Entry point for generating schedules. It gathers the filtered class and teacher lines,
        ''' then returns every candidate plan from the pinned, exclusion- and capacity-aware
        ''' planner.
        ''' </summary>
        Public Function GeraCalendario(
        anoLetivo As Integer,
        listaAnosEscolares As List(Of Integer),
        listaAnosEscolaresProfissional As List(Of Integer),
        listaDisciplinas As List(Of Integer),
        listaDisciplinasPro As List(Of Integer)) As List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))


            Dim l = GetTurmasProfessores(anoLetivo,
              listaAnosEscolares,
                listaAnosEscolaresProfissional,
              listaDisciplinas,
              listaDisciplinasPro)

            ' The planner removes pinned classes from l and rotates the rest, so l is not reused
            ' afterwards.
            Dim lRestr = PlanificaRestricoesTurmasProfessoresMaximosreunioes(l, anoLetivo)
            ' Callers always receive a list, which may be empty.
            If lRestr Is Nothing Then Return New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Return lRestr

        End Function

        ''' <summary>
        ''' Stores one chosen plan under opcao. Each block number is linked to a Bloco row for that
        ''' option, and each line is saved pointing to it.
        ''' </summary>
        Public Sub SaveBlocosTurmas(d As Dictionary(Of Integer, List(Of LinhaTurmaProfessores)), opcao As Integer)
            Dim dBlocos = GetDicBlocoPKBloco(opcao)

            For Each numero As Integer In d.Keys
                For Each l As LinhaTurmaProfessores In d(numero)

                    'Criar se nao existir
                    Dim fkBloco As Integer
                    ' Block rows are created lazily and cached in dBlocos. A new block number is
                    ' inserted once, even when several lines share it.
                    If dBlocos.ContainsKey(numero) Then
                        fkBloco = dBlocos(numero)
                    Else
                        fkBloco = SaveBloco(numero, opcao)
                        dBlocos(numero) = fkBloco
                    End If

                    ' Gives the line its block key, its existing IDBlocoTurma and the option
                    ' before it saves itself.
                    l.SetFields(fkBloco, l.IDBlocoTurma, opcao)
                    l.Save()
                Next
            Next

        End Sub

        ''' <summary>
        ''' Reads the stored plan for opcao back into the block number to lines shape that
        ''' SaveBlocosTurmas takes.
        ''' </summary>
        Public Function GetCalendario(opcao As Integer) As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            Dim u As New UtilService
            Dim d As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            ' Distinct is prefixed to the first column. This keeps a class-block row from
            ' repeating when the outer join matches several rows.
            Dim dt = DB.Select("Distinct " & BlocosTrumasReunio.Columns.Pk_BlocosTrumasReunioes,
                               BlocosTrumasReunio.Columns.Turma,
                               BlocosTrumasReunio.Columns.Fk_Blocos,
                               Bloco.Columns.BlocoX,
                               Bloco.Columns.Opcao) _
            .From(BlocosTrumasReunio.Schema) _
            .InnerJoin(Bloco.Pk_BlocosColumn, BlocosTrumasReunio.Fk_BlocosColumn) _
            .LeftOuterJoin(BlocosTempo.Fk_BlocosColumn, BlocosTempo.Fk_BlocosColumn) _
            .Where(Bloco.Columns.Opcao).IsEqualTo(opcao) _
            .OrderAsc(Bloco.Columns.BlocoX).ExecuteDataSet.Tables(0)

            dt.UnNullify(False)
            ' The distinct block numbers come from rows already sorted by BlocoX, so the blocks
            ' are filled in ascending order.
            Dim lBlocoX = dt.Distinct(Bloco.Columns.BlocoX)
            For Each BlocoX As Integer In lBlocoX
                Dim lLinhasTurmaProfessores As New List(Of LinhaTurmaProfessores)
                ' Filters the loaded table once per block number, without another query.
                For Each dr As DataRow In UtilService.SelectToDT(dt, Bloco.Columns.BlocoX & " = " & BlocoX).Rows
                    lLinhasTurmaProfessores.Add(New LinhaTurmaProfessores(
                    dr.Try(BlocosTrumasReunio.Columns.Turma),
                    dr.Try(Bloco.Columns.BlocoX, 0),
                    dr.Try(BlocosTrumasReunio.Columns.Pk_BlocosTrumasReunioes, 0),
                    dr.Try(Bloco.Columns.Opcao, 0),
                    dr.Try(BlocosTrumasReunio.Columns.Fk_Blocos, 0)))
                Next

                d(BlocoX) = lLinhasTurmaProfessores
            Next
            Return d
        End Function

        ''' <summary>
        ''' True when at least one class-block row is linked to a block of this option.
        ''' </summary>
        Public Function ExistsCalendario(opcao As Integer) As Boolean
            ' ExecuteScalar(Of Boolean) converts the count, so zero gives False and any positive
            ' count gives True.
            Dim bExists As Boolean = DB.Select("Count(*)") _
            .From(BlocosTrumasReunio.Schema) _
            .InnerJoin(Bloco.Pk_BlocosColumn, BlocosTrumasReunio.Fk_BlocosColumn) _
            .Where(Bloco.Columns.Opcao).IsEqualTo(opcao) _
            .ExecuteScalar(Of Boolean)
            Return bExists
        End Function

        ''' <summary>
        ''' Block number to Bloco key for one option. SaveBlocosTurmas uses it to reuse existing
        ''' blocks.
        ''' </summary>
        Public Function GetDicBlocoPKBloco(opcao As Integer) As Dictionary(Of Integer, Integer)
            Dim l = DB.Select() _
            .From(Bloco.Schema) _
            .Where(Bloco.Columns.Opcao).IsEqualTo(opcao) _
            .ExecuteAsCollection(Of BlocoCollection)

            Dim d As New Dictionary(Of Integer, Integer)
            For Each b As Bloco In l
                ' If two blocks of the option share a BlocoX, the one read last is kept.
                d(b.BlocoX) = b.Pk_Blocos
            Next
            Return d
        End Function
        ''' <summary>
        ''' Inserts a new Bloco for the given number and option, and returns the key it has after
        ''' Save.
        ''' </summary>
        Public Function SaveBloco(numeroBloco As Integer, opcao As Integer) As Integer
            ' Key 0 makes a new record rather than loading an existing one.
            Dim b As New Bloco(0)
            b.BlocoX = numeroBloco
            b.Opcao = opcao
            b.Save()
            Return b.Pk_Blocos
        End Function

        ''' <summary>
        ''' Moves an already stored class line to another block by rewriting only its Fk_Blocos.
        ''' </summary>
        Public Sub SaveTurmaBloco(l As LinhaTurmaProfessores)
            Dim bt As New BlocosTrumasReunio(l.IDBlocoTurma)
            bt.Fk_Blocos = l.FkBloco
            bt.Save()
        End Sub
        ''' <summary>
        ''' Inserts or updates a block's time slot and returns the same DTO carrying the stored key.
        ''' </summary>
        Public Function SaveBlocoTempo(d As DTOBlocoTempo_) As DTOBlocoTempo_
            Dim bt As New BlocosTempo(d.IDBlocoTempo)
            bt.Fk_Blocos = d.IDBloco
            ' An empty Data clears the day. Any other text is converted with CDate, which uses the
            ' current culture and throws on text it cannot read.
            If d.Data = "" Then
                bt.DiaDoAnoHasValue = False
            Else
                bt.DiaDoAno = CDate(d.Data)
            End If
            bt.HoraInicio = d.HoraInicio
            bt.HoraFim = d.HoraFim
            bt.Save()

            ' Writing the key back lets the caller save the same DTO again as an update.
            d.IDBlocoTempo = bt.Pk_BlocosTempos

            Return d

        End Function

        ''' <summary>
        ''' Block number to its time slot for one option. The outer join keeps blocks that have no
        ''' time row; those get an id of 0, an empty date and a default Date.
        ''' </summary>
        Public Function GetDicBlocosTempos(opcao As Integer) As Dictionary(Of Integer, DTOBlocoTempo_)
            Dim u As New UtilService
            Dim d As New Dictionary(Of Integer, DTOBlocoTempo_)
            ' If a block has several BlocosTempo rows, the indexer below keeps the last one read.
            Dim dt = DB.Select(Bloco.Columns.Pk_Blocos,
                               BlocosTempo.Columns.Pk_BlocosTempos,
                               BlocosTempo.Columns.HoraInicio,
                               BlocosTempo.Columns.HoraFim,
                               BlocosTempo.Columns.DiaDoAno,
                               Bloco.Columns.BlocoX) _
            .From(Bloco.Schema) _
              .LeftOuterJoin(BlocosTempo.Fk_BlocosColumn, Bloco.Pk_BlocosColumn) _
            .Where(Bloco.Columns.Opcao).IsEqualTo(opcao) _
            .ExecuteDataSet.Tables(0)
            dt.UnNullify()

            For Each dr As DataRow In dt.Rows
                ' A missing day stays Nothing, so the date text and dtTemp keep their empty
                ' defaults.
                Dim diaDoAno = dr.Try(Of Nullable(Of Date))(BlocosTempo.Columns.DiaDoAno, Nothing)
                Dim sDiaMes As String = ""
                Dim dtTemp As New Date
                Dim s = dr.Try(BlocosTempo.Columns.HoraInicio)
                ' Only when a day exists is it formatted as text and combined with HoraInicio into
                ' dtTemp.
                If diaDoAno.HasValue Then
                    sDiaMes = diaDoAno.To_ddmmyyyy_ZeroPadded("")
                    dtTemp = diaDoAno.Value
                    dtTemp.SetTimeTo(s)
                End If
                ' Keyed by BlocoX, so the result lines up with GetCalendario's keys.
                d(dr.Try(Bloco.Columns.BlocoX, 0)) = _
                New DTOBlocoTempo_(
                dr.Try(BlocosTempo.Columns.Pk_BlocosTempos, 0),
                dr.Try(Bloco.Columns.Pk_Blocos, 0),
                sDiaMes, s,
                dr.Try(BlocosTempo.Columns.HoraFim),
                dtTemp)
            Next

            Return d
        End Function

        ''' <summary>
        ''' Removes every class-block row of the option, one Delete per key. Bloco and BlocosTempo
        ''' rows are left in place.
        ''' </summary>
        Public Sub DeleteCalendario(opcao As Integer)
            Dim dt = DB.Select(BlocosTrumasReunio.Columns.Pk_BlocosTrumasReunioes) _
            .From(BlocosTrumasReunio.Schema) _
             .InnerJoin(Bloco.Pk_BlocosColumn, BlocosTrumasReunio.Fk_BlocosColumn) _
            .Where(Bloco.Columns.Opcao).IsEqualTo(opcao) _
            .ExecuteDataSet.Tables(0)
            ' The keys are loaded first and then deleted, so the loop does not run over rows that
            ' are being removed.
            For Each dr As DataRow In dt.Rows
                Dim idBlocoTurma = dr.Try(BlocosTrumasReunio.Columns.Pk_BlocosTrumasReunioes, 0)
                DeleteLinhaCalendario(idBlocoTurma)
            Next

        End Sub

        ''' <summary>
        ''' Deletes a single class-block row by its key.
        ''' </summary>
        Public Sub DeleteLinhaCalendario(idBlocoTurma As Integer)
            BlocosTrumasReunio.Delete(idBlocoTurma)
        End Sub

        ''' <summary>
        ''' Builds the class key to teacher number map without lists from the caller. Disciplines
        ''' whose stored block restriction is inactive are left out, as are two Fk_NivelEnsino
        ''' values. Grouping is not applied here, so every class keeps its own key.
        ''' </summary>
        Public Function GetDicTurmasProfessores(anoLetivo As Integer) As Dictionary(Of String, List(Of Integer))
            Dim oService As New ResticoesDisciplinasBlocosService
            Dim rest = oService.GetDicAnoDTORestricoesBlocosDisciplina(anoLetivo).Values
            ' Collects the ids of inactive disciplines once; Distinct stops the NOT IN list from
            ' repeating ids.
            Dim lDisciplinas = rest.Where(Function(x) Not x.Ativo).Select(Function(x) x.FK_Disciplina).Distinct.ToList


            Dim dicTurmasProfessores As New Dictionary(Of String, List(Of Integer))
            ' Unlike GetTurmasProfessores, this query has no year-of-school or excluded-class
            ' filter.
            Dim sSql As String = _
                 DB.Select(OfertaCurricular.Columns.Fk_Turma, OfertaProfessor.Columns.Fk_Professor).From(OfertaProfessor.Schema) _
                  .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                  .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                  .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                  .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                  .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).BuildSqlStatement() _
                  & " Where " & Turma.Columns.AnoLectivo & " = @anoLetivo" _
                  & " And " & Disciplina.Columns.Pk_Disciplina & " NOT IN " & UtilService.BuildIN(lDisciplinas, "") _
                  & " And " & Curso.Columns.Fk_NivelEnsino & " NOT IN " & UtilService.BuildIN(New Integer() {22, 1}, "") _
                  & " And " & OfertaProfessor.Columns.Activo & " <> 0 " _
                  & " Order By  " & Turma.Columns.Pk_Turma

            ' anoLetivo is the only bound parameter. The discipline and level lists are written
            ' inline by BuildIN.
            Dim rst = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sSql, SQL.Parameter(Of Integer)("anoLetivo", anoLetivo))

            Dim lRR = New LinkedList(Of LinhaTurmaProfessores)
            Dim lIDProfessores = rst.Distinct("fk_professor").ToList
            Dim dicNIFProf = GetDicIDProfessorNIF(lIDProfessores)

            For Each dr As DataRow In rst.Rows

                Dim idProf As Integer = dr.Try("fk_professor", 0)

                If Not dicNIFProf.ContainsKey(idProf) Then Continue For

                Dim nif = dicNIFProf.Try(idProf, "")
                If Not IsNumeric(nif) Then Continue For
                ' The rows are ordered by class, and each teacher number is handed to
                ' AssociaProfessoresTurma under the "R" key.
                LinhaTurmaProfessores.AssociaProfessoresTurma(lRR, CInt(nif), "R" & dr.Try("fk_turma", 0))
            Next

            ' Without the professional subsystem, the map is flattened from the regular lines
            ' only.
            If Not ComProfissional Then
                For Each tp As LinhaTurmaProfessores In lRR
                    dicTurmasProfessores(tp.Turma) = tp.ListaProfessores
                Next
                Return dicTurmasProfessores
            End If

            ' The professional inactive disciplines come from their own restriction set.
            Dim rest_pro = oService.GetDicAnoDTORestricoesBlocosDisciplinaPro(anoLetivo).Values
            Dim lDisciplinas_pro = rest_pro.Where(Function(x) Not x.Ativo).Select(Function(x) x.FK_Disciplina).Distinct
            ' Falls back to -1 so that NotIn always has at least one value.
            If Not lDisciplinas_pro.Any Then
                lDisciplinas_pro = {-1}.ToList
            End If
            ' Professional pairs for the year. Unlike the regular query, no year-of-school or
            ' class exclusion is applied here.
            Dim lSQL = _
       DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma,
                 DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " IDProfessor") _
       .From(DAL.ProfessorTurno.Schema) _
       .InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
       .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
       .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn) _
       .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
       .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
       .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
       .And(DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
       .And(DAL.MatrizCurricular.Columns.Fk_Disciplina).NotIn(lDisciplinas_pro) _
       .ExecuteDataSet().Tables(0)

            For Each dr As DataRow In lSQL.Rows


                ' Loads each teacher separately rather than through GetDicIDProfessorNIF, so each
                ' row costs one lookup.
                Dim prof = New DALIDENT.Professor(dr.Try("IDProfessor", 0))
                If prof.IsNew Then Continue For
                Dim nc As String = prof.NumeroContribuinte

                ' IsNew means no Professor row was found; that case and a non-numeric number both
                ' skip the row.
                If Not IsNumeric(nc) Then Continue For
                LinhaTurmaProfessores.AssociaProfessoresTurma(lRR, CInt(nc), "P" & dr.Try(BriteRix.DAL.Turma.Columns.Pk_Turma, 0))
            Next

            For Each tp As LinhaTurmaProfessores In lRR
                dicTurmasProfessores(tp.Turma) = tp.ListaProfessores
            Next
            Return dicTurmasProfessores
        End Function

        ''' <summary>
        ''' Class key to Fk_Ano for the regular classes of the year, plus the professional classes
        ''' when ComProfissional is set. GetDicDtoTurmaAnoProfessores indexes into it.
        ''' </summary>
        Public Function GetDicTurmaAnoEscolarRegularEPro(anoLetivo As Integer) As Dictionary(Of String, Integer)
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Fk_Ano) _
            .From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)

            Dim dReg As New Dictionary(Of String, Integer)
            For Each dr As DataRow In dt.Rows
                dReg("R" & dr.Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)) = dr.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0)
            Next
            ' With the professional subsystem present, "P" keys are added to the same map. The
            ' prefixes keep them apart from the regular keys.
            If ComProfissional Then
                Dim dt_pro = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, BriteRix.DAL.Turma.Columns.Fk_Ano) _
                                              .From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)

                For Each dr As DataRow In dt_pro.Rows
                    dReg("P" & dr.Try(BriteRix.DAL.Turma.Columns.Pk_Turma, 0)) = dr.Try(BriteRix.DAL.Turma.Columns.Fk_Ano, 0)
                Next
            End If
            Return dReg
        End Function

        ''' <summary>
        ''' Like Planifica, but classes that the restrictions pin to a block are placed there first
        ''' and taken out of the rotation. Every rotation then starts from a copy of those pinned
        ''' blocks.
        ''' </summary>
        Private Function PlanificaRestricoesTurmas(l As LinkedList(Of LinhaTurmaProfessores), anoLetivo As Integer) As List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Dim oService As New RestricoesTurmasBlocosService
            Dim rest = oService.GetRestricoesTurmasBlocos(anoLetivo)

            Dim lRestr As New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Dim dBloco As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))

            ' rest maps each block number to the classes fixed in it. Each fixed class is moved
            ' from l into that block.
            For Each kv As KeyValuePair(Of Integer, List(Of DTORestricoesTurmasBlocos)) In rest
                For Each du As DTORestricoesTurmasBlocos In kv.Value
                    Dim turma = du.Turma
                    ' First throws if a pinned class is not among the gathered lines. The later
                    ' planners skip such classes instead.
                    Dim t As LinhaTurmaProfessores = l.Where(Function(x) x.Turma = turma).First
                    If Not dBloco.ContainsKey(kv.Key) Then
                        dBloco(kv.Key) = {t}.ToList
                    Else
                        dBloco(kv.Key).Add(t)
                    End If
                    ' Removing the pinned line keeps the greedy pass from placing it a second
                    ' time.
                    l.Remove(t)
                Next
            Next

            ' At least one unpinned line must remain, because the rotation starts from l.First.
            Dim fTurma = l.First.Value.Turma
            Dim lTurmaActual As String
            Dim dd As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            ' One plan per rotation of the unpinned lines, with each plan seeded with the pinned
            ' blocks.
            Do
                lTurmaActual = DeslocaElemetosLista(l)
                ' Copies the pinned blocks, so lines added in this rotation do not reach dBloco or
                ' the plans already made.
                dd = Clone(dBloco)
                For Each linha As LinhaTurmaProfessores In l
                    Dim idBloco As Integer = 1
                    While dd.ContainsKey(idBloco) AndAlso linha.TurmaTemProfessoresNobloco(dd(idBloco))
                        idBloco += 1
                    End While
                    If Not dd.ContainsKey(idBloco) Then
                        dd(idBloco) = {linha}.ToList
                    Else
                        dd(idBloco).Add(linha)
                        idBloco = 1
                    End If
                Next
                lRestr.Add(dd)
            Loop While fTurma <> lTurmaActual
            Return lRestr
        End Function

        ''' <summary>
        ''' Adds per-block teacher exclusions to the pinned planner. A line cannot go into a block
        ''' whose excluded list shares a teacher id with the line's ListaProfessores, even if that
        ''' block has not been created yet.
        ''' </summary>
        Private Function PlanificaRestricoesTurmasProfessores(l As LinkedList(Of LinhaTurmaProfessores), anoLetivo As Integer) As List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Dim oService As New RestricoesTurmasBlocosService
            Dim oServiceRestriProfessores As New RestricoesProfessoresBlocosService
            Dim dicRestricoesProfessores = oServiceRestriProfessores.GetDicBlocoProfessoresExcluidosDoBloco(anoLetivo)
            Dim rest = oService.GetRestricoesTurmasBlocos(anoLetivo)

            Dim lRestr As New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            Dim dBloco As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))

            For Each kv As KeyValuePair(Of Integer, List(Of DTORestricoesTurmasBlocos)) In rest
                For Each du As DTORestricoesTurmasBlocos In kv.Value
                    Dim turma = du.Turma

                    ' Blank pinned entries are ignored.
                    If turma = "" Then Continue For
                    ' Pinned classes that are absent from the gathered lines are skipped rather
                    ' than raising an error.
                    If l.Where(Function(x) x.Turma = turma).Count = 0 Then Continue For

                    Dim t As LinhaTurmaProfessores = l.Where(Function(x) x.Turma = turma).First
                    If Not dBloco.ContainsKey(kv.Key) Then
                        dBloco(kv.Key) = {t}.ToList
                    Else
                        dBloco(kv.Key).Add(t)
                    End If
                    l.Remove(t)
                Next
            Next

            Dim fTurma = l.First.Value.Turma
            Dim lTurmaActual As String
            Dim dd As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            Do
                lTurmaActual = DeslocaElemetosLista(l)
                dd = Clone(dBloco)
                For Each linha As LinhaTurmaProfessores In l
                    Dim idBloco As Integer = 1
                    ' Block 1's excluded teachers. A block with no entry excludes nobody.
                    Dim lprofsExcluidos As List(Of Integer) = If(dicRestricoesProfessores.ContainsKey(idBloco), dicRestricoesProfessores(idBloco), New List(Of Integer))

                    ' AndAlso binds tighter than OrElse, so a block is skipped either when it
                    ' exists and is rejected by TurmaTemProfessoresNobloco, or when its exclusions
                    ' intersect the line's teachers. For example, if block 1 excludes 9 and the
                    ' line has teachers 5 and 9, the search goes on to block 2.
                    While (dd.ContainsKey(idBloco)) AndAlso linha.TurmaTemProfessoresNobloco(dd(idBloco)) OrElse Intercepts(linha.ListaProfessores, lprofsExcluidos)

                        idBloco += 1
                        ' The exclusion list is refreshed each time the candidate block number
                        ' changes.
                        If dicRestricoesProfessores.ContainsKey(idBloco) = True Then
                            lprofsExcluidos = dicRestricoesProfessores(idBloco)
                        Else
                            lprofsExcluidos = New List(Of Integer)
                        End If

                    End While
                    If Not dd.ContainsKey(idBloco) Then
                        dd(idBloco) = {linha}.ToList
                    Else
                        dd(idBloco).Add(linha)
                        idBloco = 1
                    End If
                Next
                lRestr.Add(dd)
            Loop While fTurma <> lTurmaActual

            Return lRestr
        End Function

        ''' <summary>
        ''' True as soon as any id in lProfs is also in lProfsExcluidos. Empty lists give False.
        ''' </summary>
        Private Function Intercepts(lProfs As List(Of Integer), lProfsExcluidos As List(Of Integer)) As Boolean
            For Each idProf As Integer In lProfs
                If lProfsExcluidos.Contains(idProf) Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' Builds a new dictionary holding a new list for each block. ToList copies the lines, and
        ''' LinhaTurmaProfessores.Clone processes them, so rotations never share block lists.
        ''' </summary>
        Private Function Clone(d As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))) As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            Dim dicClone As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))

            For Each kv As KeyValuePair(Of Integer, List(Of LinhaTurmaProfessores)) In d
                ' ToList already yields a separate list, so adding lines to dicClone leaves d
                ' untouched.
                dicClone(kv.Key) = LinhaTurmaProfessores.Clone(kv.Value.ToList)
            Next
            Return dicClone
        End Function

        ''' <summary>
        ''' The planner used by GeraCalendario. It combines pinned classes, per-block teacher
        ''' exclusions and a per-block limit on how many classes may join. It returns one plan per
        ''' rotation of the unpinned lines.
        ''' </summary>
        Private Function PlanificaRestricoesTurmasProfessoresMaximosreunioes(l As LinkedList(Of LinhaTurmaProfessores), anoLetivo As Integer) As List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))
            ' No lines means no plans, and the empty result avoids reading l.First.
            If l Is Nothing OrElse l.Count = 0 Then Return New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))

            Dim fTurma As LinhaTurmaProfessores = l.First.Value

            Dim oServiceRestriProfessores As New RestricoesProfessoresBlocosService
            Dim dicRestricoesProfessores = oServiceRestriProfessores.GetDicBlocoProfessoresExcluidosDoBloco(anoLetivo)
            Dim oService As New RestricoesTurmasBlocosService
            Dim rest = oService.GetRestricoesTurmasBlocos(anoLetivo)

            Dim oServiceNumeroRestr As New RestricoesNumeroTurmasPorBlocos
            Dim dicRestricaoMaximasTurmasPorBloco = oServiceNumeroRestr.GetRestricoesTurmasPorBloco

            Dim lRestr As New List(Of Dictionary(Of Integer, List(Of LinhaTurmaProfessores)))

            ' If no pinning restrictions are returned, no plans are produced.
            If rest Is Nothing Then Return lRestr


            Dim dBloco As New Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            For Each kv As KeyValuePair(Of Integer, List(Of DTORestricoesTurmasBlocos)) In rest
                For Each du As DTORestricoesTurmasBlocos In kv.Value
                    Dim turma = du.Turma

                    If turma = "" Then Continue For
                    ' Pinned classes that are not among the gathered lines are skipped.
                    If l.Where(Function(x) x.Turma = turma).Count = 0 Then Continue For
                    Dim t As LinhaTurmaProfessores = l.Where(Function(x) x.Turma = turma).FirstOrDefault
                    If t Is Nothing Then Continue For
                    If Not dBloco.ContainsKey(kv.Key) Then
                        dBloco(kv.Key) = {t}.ToList
                    Else
                        dBloco(kv.Key).Add(t)
                    End If
                    l.Remove(t)
                Next
            Next

            ' When every class is pinned, a placeholder line "0" with no teachers keeps one node
            ' in the list for the rotation. That placeholder then appears in the single plan.
            If l.Count = 0 Then
                l.AddFirst(New LinhaTurmaProfessores("0", New List(Of Integer)))
            End If

            ' The rotation ends when this key comes back to the front, which gives as many plans
            ' as there are unpinned lines when their keys are unique.
            Dim fTurmaa = l.First.Value.Turma
            Dim lTurmaActual As String
            Dim dd As Dictionary(Of Integer, List(Of LinhaTurmaProfessores))
            ' Each pass starts from a fresh copy of the pinned blocks, rotates once and places
            ' every remaining line greedily.
            Do
                lTurmaActual = DeslocaElemetosLista(l)
                dd = Clone(dBloco)
                For Each linha As LinhaTurmaProfessores In l
                    Dim idBloco As Integer = 1
                    Dim lprofsExcluidos As List(Of Integer) = If(dicRestricoesProfessores.ContainsKey(idBloco), dicRestricoesProfessores(idBloco), New List(Of Integer))
                    ' A limit of 0 or a missing entry means the block is unlimited. The While
                    ' below skips a block that exists and already holds at least its positive
                    ' limit. It also skips a block rejected by TurmaTemProfessoresNobloco or one
                    ' whose exclusions intersect the line's teachers. For example, with a limit of
                    ' 2 and two lines already in block 1, the next line tries block 2. Pinned
                    ' classes are placed before this check, so they can exceed the limit.
                    Dim maximoTurmasPorBloco As Integer = If(dicRestricaoMaximasTurmasPorBloco.ContainsKey(idBloco), dicRestricaoMaximasTurmasPorBloco(idBloco).MaximoTurmasBloco, 0)


                    '            ciclo menor que verifica se uma turma já está no bloco
                    While (dd.ContainsKey(idBloco) AndAlso dd(idBloco).Count >= maximoTurmasPorBloco AndAlso dicRestricaoMaximasTurmasPorBloco.ContainsKey(idBloco) AndAlso dicRestricaoMaximasTurmasPorBloco(idBloco).MaximoTurmasBloco > 0) OrElse (dd.ContainsKey(idBloco) AndAlso linha.TurmaTemProfessoresNobloco(dd(idBloco))) OrElse Intercepts(linha.ListaProfessores, lprofsExcluidos)
                        ' Moves to the next block and reloads that block's exclusions and limit,
                        ' so both conditions always refer to the current candidate.
                        idBloco += 1
                        If dicRestricoesProfessores.ContainsKey(idBloco) = True Then
                            lprofsExcluidos = dicRestricoesProfessores(idBloco)
                        Else
                            lprofsExcluidos = New List(Of Integer)
                        End If
                        If dicRestricaoMaximasTurmasPorBloco.ContainsKey(idBloco) Then
                            maximoTurmasPorBloco = dicRestricaoMaximasTurmasPorBloco(idBloco).MaximoTurmasBloco
                        Else
                            maximoTurmasPorBloco = 0
                        End If

                    End While
                    ' A block number that does not exist yet starts a new block. New blocks are
                    ' never rejected by the limit.
                    If Not dd.ContainsKey(idBloco) Then
                        dd(idBloco) = {linha}.ToList
                    Else
                        dd(idBloco).Add(linha)
                        idBloco = 1
                    End If
                Next
                ' Each rotation's plan is kept separately; GeraCalendario returns them all.
                lRestr.Add(dd)
            Loop While fTurmaa <> lTurmaActual
            Return lRestr
        End Function


    End Class
End Namespace
