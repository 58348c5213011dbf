' Builds the list of curricular units for a class (turma) and saves edited units back. The two
' read methods run the same pipeline. They select the class's modular offers, then bulk-load each
' offer's module, active professors and highest turno number, keyed by offer. They then walk the
' offers in Ordem order and build one DTO per offer; the two methods differ only in the DTO type
' they fill. DaListaUnidadeCurricularesTurma joins disciplines and modules into one list. Saving
' splits the incoming DTOs by EModulo, sends curricular ones to GravaDisciplinasTurma and modules
' to GravaModulosTurma, and returns the saved keys with the curricular ones first.
Imports System.IdentityModel.Tokens
Imports Telerik.Reporting.Processing
Imports InovarDal
Imports InovarDal.DALTYPES
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.DALMODELS
Imports InovarDal.DALIDENT
Imports InovarDal.DALAPOIOALFANUMERIC
Imports SubSonic
Imports InovarDal.DALAPOIOEXT
Imports InovarDal.DALEXTERNAL
Imports InovarDal.DALSECUNDARIO
Imports MilaLia.Avaliacoes
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs

Namespace InovarProfij
Partial Public Class TurmasService

    ''' <summary>
    ''' Returns one DTO per modular offer of the turma whose module exists in Cursos_Ufcd, ordered
    ''' by MatrizModular.Ordem. When impressao is True, only matrix rows flagged MostraModuloNaPauta
    ''' = 1 are included.
    ''' </summary>
    Public Function DaListaModuloTurma(pkTurma As Integer, impressao As Boolean) As List(Of DtoModulosDisciplinasTurmaProfij)
        Dim _listaDisciplinasModulos As New List(Of DtoModulosDisciplinasTurmaProfij)

        ' The column aliases matter because the loop below reads each DataRow by these names, such
        ' as Pk_OfertaModular, Fk_Modulo and CargaHorariaSemanal.
        Dim sqlQuery =
            DALENSINOBASICO.DB.Select(OfertaModular.Columns.Pk_OfertaModular + " AS Pk_OfertaModular",
                      MatrizModular.Columns.Ordem + " AS Ordem",
                      MatrizModular.Columns.Pk_MatrizModular + " AS Pk_MatrizModular",
                      MatrizModular.Columns.Fk_GrupoOpcaoModular + " AS FK_GrupoOpcaoModular",
                      MatrizModular.Columns.Fk_Modulo + " AS Fk_Modulo",
                      OfertaModular.Columns.Fk_Turma + " As Turma",
                      OfertaModular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal").From(OfertaModular.Schema) _
                .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma)

        If (impressao) Then
            sqlQuery.And(MatrizModular.Columns.MostraModuloNaPauta).IsEqualTo(1)
        End If

        sqlQuery.OrderAsc(MatrizModular.Columns.Ordem)

        Dim dt = sqlQuery.ExecuteDataSet.Tables(0)

        ' The distinct keys feed the IN filters below, so modules, professors and turnos are each
        ' fetched with one query instead of one query per row.
        Dim lOfertasModulares = dt.Distinct(Of Integer)("Pk_OfertaModular")
        Dim lModulos = dt.Distinct("Fk_Modulo").ToList

        Dim modulos = (DALMISI.DB.Select().From(Cursos_Ufcd.Schema).Where(Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lModulos)).ExecuteAsCollection(Of Cursos_UfcdCollection)()
        Dim dicModulos As New Dictionary(Of Integer, Cursos_Ufcd)

        ' Pk_Curso_Ufcd is the key the query filtered on, so each key appears once and Add does
        ' not collide.
        For Each item In modulos
            dicModulos.Add(item.Pk_Curso_Ufcd, item)
        Next

        ' Grouping by professor, offer and Activo collapses a professor who teaches several turnos
        ' of the same offer into one row, so their name appears once in the joined list.
        Dim dtProfsDisciplinas = (DALENSINOBASICO.DB.Select(New Aggregate(OfertaModuloProfessor.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaModuloProfessor.ActivoColumn, AggregateFunction.GroupBy)) _
            .From(OfertaModuloProfessor.Schema) _
            .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
            .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(lOfertasModulares) _
            .And(OfertaModuloProfessor.Columns.Activo).IsEqualTo(True)) _
            .ExecuteDataSet.Tables(0)

        ' Maps each professor key to an identity record; the loop reads Nome and Pk_Professor from
        ' it.
        Dim dicIdentProfs = EnsinoBasico.UtilService.DaIdentProfs(dtProfsDisciplinas.Distinct(Of Integer)("FK_Professor"))

        ' Gets the highest turno Numero per offer. For example, turnos 1, 2 and 3 give Numero 3,
        ' which becomes the DTO's turno count.
        Dim dtTurnoModulos = (DALENSINOBASICO.DB.Select(New Aggregate(OfertaTurnoModulo.NumeroColumn, "Numero", AggregateFunction.Max),
                                            New Aggregate(OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", AggregateFunction.GroupBy)) _
        .From(OfertaTurnoModulo.Schema) _
        .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(lOfertasModulares)) _
            .ExecuteDataSet.Tables(0)

        Dim u As New GLOBAL_.UtilService

        For Each row As DataRow In dt.Rows
            Dim strProfessor As String = ""
            ' Defaults: an offer with no turno rows reports 1 turno, and idProfessor stays 0 when
            ' the offer has no active professor.
            Dim idDisciplina As Integer = 1
            Dim idProfessor As Integer = 0
            Dim pk = CInt(row("Pk_OfertaModular"))

            ' Names are joined with ", ", so two professors give "A, B". idProfessor keeps only
            ' the key of the last professor visited.
            For Each row2 In dtProfsDisciplinas.Select("Fk_OfertaModular = " & pk)
                Dim prof = dicIdentProfs(CInt(row2("FK_Professor")))
                Dim profNome = prof.Nome
                idProfessor = prof.Pk_Professor

                strProfessor += If(strProfessor = "", "", ", ") & profNome
            Next
            Dim rows = dtTurnoModulos.Select("Fk_OfertaModular = " & pk)
            If (rows.Length > 0) Then
                ' Once a turno row exists, the count comes from the MAX. Try's fallback of 0 then
                ' replaces the default of 1.
                idDisciplina = rows(0).[Try]("Numero", 0)
            End If

            Dim _isComponenteCompl As Integer = 0

            ' Offers whose module key has no Cursos_Ufcd record are left out of the result, even
            ' though their professors and turnos were already looked up.
            If Not dicModulos.ContainsKey(CInt(row("Fk_Modulo"))) Then
                Continue For
            End If

            ' Ufcd is passed as both the long and the short name of the DTO.
            Dim nomeDisciplina = dicModulos(CInt(row("Fk_Modulo"))).Ufcd

            'disciplinas normal 
            _listaDisciplinasModulos.Add(New DtoModulosDisciplinasTurmaProfij(CInt(row("Fk_Modulo")), 0, pk, 0, CInt(row("PK_MatrizModular")), 0, 0, 0, _isComponenteCompl, nomeDisciplina, nomeDisciplina, 0, strProfessor, idDisciplina, idDisciplina, u.TryGetValue(Of Double)(row("CargaHorariaSemanal"), 0), False, "", True, idProfessor))
        Next

        ' The list keeps the Ordem order of the query, minus any skipped offers.
        Return _listaDisciplinasModulos

    End Function

    ''' <summary>
    ''' Runs the same pipeline as DaListaModuloTurma but fills DtoDisciplina. It uses the module's
    ''' Sigla in both abbreviation slots and the offer key as the DTO's offer reference.
    ''' </summary>
    Public Function DaListaModuloTurmaEmDtoDisciplina(
          pkTurma As Integer, impressao As Boolean) As List(Of DALDTOs.DTODisciplina)

        Dim _listaDisciplinasModulos As New List(Of DtoDisciplina)

        Dim sqlQuery =
            DALENSINOBASICO.DB.Select(OfertaModular.Columns.Pk_OfertaModular + " AS Pk_OfertaModular",
                      MatrizModular.Columns.Ordem + " AS Ordem",
                      MatrizModular.Columns.Pk_MatrizModular + " AS Pk_MatrizModular",
                      MatrizModular.Columns.Fk_GrupoOpcaoModular + " AS FK_GrupoOpcaoModular",
                      MatrizModular.Columns.Fk_Modulo + " AS Fk_Modulo",
                      OfertaModular.Columns.Fk_Turma + " As Turma",
                      OfertaModular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal").From(OfertaModular.Schema) _
                .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma)

        If (impressao) Then
            sqlQuery.And(MatrizModular.Columns.MostraModuloNaPauta).IsEqualTo(1)
        End If

        sqlQuery.OrderAsc(MatrizModular.Columns.Ordem)

        Dim dt = sqlQuery.ExecuteDataSet.Tables(0)

        ' These keys restrict the professor and turno queries to this turma's offers.
        Dim lOfertasModulares = dt.Distinct(Of Integer)("Pk_OfertaModular")
        Dim lModulos = dt.Distinct("Fk_Modulo").ToList

        Dim modulos = (DALMISI.DB.Select().From(Cursos_Ufcd.Schema).Where(Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lModulos)).ExecuteAsCollection(Of Cursos_UfcdCollection)()
        Dim dicModulos As New Dictionary(Of Integer, Cursos_Ufcd)

        For Each item In modulos
            dicModulos.Add(item.Pk_Curso_Ufcd, item)
        Next

        Dim dtProfsDisciplinas = (DALENSINOBASICO.DB.Select(New Aggregate(OfertaModuloProfessor.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaModuloProfessor.ActivoColumn, AggregateFunction.GroupBy)) _
            .From(OfertaModuloProfessor.Schema) _
            .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn) _
            .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(lOfertasModulares) _
            .And(OfertaModuloProfessor.Columns.Activo).IsEqualTo(True)) _
            .ExecuteDataSet.Tables(0)

        Dim dicIdentProfs = EnsinoBasico.UtilService.DaIdentProfs(dtProfsDisciplinas.Distinct("FK_Professor"))

        Dim dtTurnoModulos = (DALENSINOBASICO.DB.Select(New Aggregate(OfertaTurnoModulo.NumeroColumn, "Numero", AggregateFunction.Max),
                                            New Aggregate(OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaModular", AggregateFunction.GroupBy)) _
        .From(OfertaTurnoModulo.Schema) _
        .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(lOfertasModulares)) _
            .ExecuteDataSet.Tables(0)

        Dim u As New GLOBAL_.UtilService

        ' Each row is one modular offer. Rows whose module is missing are skipped further down.
        For Each row As DataRow In dt.Rows
            Dim strProfessor As String = ""
            Dim idDisciplina As Integer = 1

            Dim pk = CInt(row("Pk_OfertaModular"))

            For Each row2 In dtProfsDisciplinas.Select("Fk_OfertaModular = " & pk)
                Dim profNome = dicIdentProfs(CInt(row2("FK_Professor"))).Nome

                strProfessor += If(strProfessor = "", "", ", ") & profNome
            Next
            Dim rows = dtTurnoModulos.Select("Fk_OfertaModular = " & pk)
            If (rows.Length > 0) Then
                ' As in DaListaModuloTurma, a present turno row replaces the default count of 1
                ' with MAX(Numero), falling back to 0.
                idDisciplina = rows(0).[Try]("Numero", 0)
            End If

            Dim _isComponenteCompl As Integer = 0

            If Not dicModulos.ContainsKey(CInt(row("Fk_Modulo"))) Then
                Continue For
            End If

            Dim sigla = dicModulos(CInt(row("Fk_Modulo"))).Sigla
            Dim nomeDisciplina = dicModulos(CInt(row("Fk_Modulo"))).Ufcd
            ' An empty Sigla becomes "--". In VB, Nothing = "" is True, so a null Sigla also
            ' becomes "--".
            Dim siglaDisc = If(sigla = "", "--", sigla)

            'disciplinas normal 
            _listaDisciplinasModulos.Add(New DtoDisciplina(CInt(row("Fk_Modulo")), nomeDisciplina, siglaDisc, siglaDisc, 0, pk,
                                          idDisciplina, idDisciplina, "", 0, 0, ""))
        Next

        Return _listaDisciplinasModulos

    End Function

    ''' <summary>
    ''' Puts disciplines first and modules after, each in the order its source method returns them.
    ''' impressao is passed to both methods.
    ''' </summary>
    Public Function DaListaUnidadeCurricularesTurma(pkTurma As Integer, impressao As Boolean) As List(Of DtoModulosDisciplinasTurmaProfij)

        Dim _listaUnidCurriculares As New List(Of DtoModulosDisciplinasTurmaProfij)

        For Each dto In DaListaDisciplinasTurmaProfij(pkTurma, impressao)
            _listaUnidCurriculares.Add(dto)
        Next

        For Each dto In DaListaModuloTurma(pkTurma, impressao)
            _listaUnidCurriculares.Add(dto)
        Next

        Return _listaUnidCurriculares

    End Function

    ''' <summary>
    ''' Splits the DTOs by EModulo so each group goes to its own writer. pksC is extended in place,
    ''' so the returned keys list curricular offers first, then modules.
    ''' </summary>
    Public Function SaveUnidadesCurricularProfij(pkTurma As Integer, lDisciplinas As List(Of DtoModulosDisciplinasTurmaProfij)) As List(Of Integer)

        Dim lModulos As New List(Of DtoModulosDisciplinasTurmaProfij)
        Dim lCurriculares As New List(Of DtoModulosDisciplinasTurmaProfij)

        For Each dto In lDisciplinas.Where(Function(x) x.EModulo)
            lModulos.Add(dto)
        Next

        For Each dto In lDisciplinas.Where(Function(x) Not x.EModulo)
            lCurriculares.Add(dto)
        Next

        Dim pksC = GravaDisciplinasTurma(pkTurma, lCurriculares)
        Dim pksM = GravaModulosTurma(pkTurma, lModulos)

        pksC.AddRange(pksM)
        Return pksC

    End Function

    ''' <summary>
    ''' For each DTO with weekly hours above zero, loads or creates the OfertaCurricular keyed by
    ''' FK_OfertaDisciplinar, saves it, and brings its OfertaTurno rows in line with the requested
    ''' Turno count. DTOs with zero or negative hours are skipped and return no key.
    ''' </summary>
    Private Function GravaDisciplinasTurma(pkTurma As Integer, lDisciplinas As List(Of DtoModulosDisciplinasTurmaProfij)) As List(Of Integer)

        Dim pks As New List(Of Integer)

        'gravar ofertacurricular e ofertaturnos
        Dim oColOfertasTurno As New DALENSINOBASICO.OfertaTurnoCollection

        For Each dtoDisciplina In lDisciplinas.Where(Function(x) x.CargaHorariaSemanal > 0)

            ' The constructor is given the existing key. If IsNew is True afterwards, Save inserts
            ' a new record and assigns Pk_OfertaCurricular.
            Dim oOfertaCurricular As New DALENSINOBASICO.OfertaCurricular(dtoDisciplina.FK_OfertaDisciplinar)
            oOfertaCurricular.Fk_Turma = pkTurma
            oOfertaCurricular.Fk_MatrizCurricular = dtoDisciplina.FK_MatrizCurricular
            oOfertaCurricular.CargaHorariaSemanal = dtoDisciplina.CargaHorariaSemanal
            ' IsNew is read before Save so that it reflects whether the offer existed when the
            ' method was entered.
            Dim temQGerar = oOfertaCurricular.IsNew
            oOfertaCurricular.Save()

            pks.Add(oOfertaCurricular.Pk_OfertaCurricular)

            ' A newly created offer always gets turno 1, with summary numbering starting at 1.
            If temQGerar Then
                Dim ot As New DALENSINOBASICO.OfertaTurno
                ot.Fk_OfertaCurricular = oOfertaCurricular.Pk_OfertaCurricular
                ot.Numero = 1
                ot.NumeroInicialSumario = 1
                oColOfertasTurno.Add(ot)
            End If

            ' Adicionar Novos Turnos
            If dtoDisciplina.Turno = 1 AndAlso Not temQGerar Then
                ' For an existing offer that asks for one turno, turno 1 is queued only if no such
                ' row exists, which avoids a duplicate.
                Dim t = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.OfertaTurno.Schema) _
                    .Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(oOfertaCurricular.Pk_OfertaCurricular) _
                    .And(DALENSINOBASICO.OfertaTurno.Columns.Numero).IsEqualTo(1) _
                    .ExecuteAsCollection(Of DALENSINOBASICO.OfertaTurnoCollection)()
                If t.Count = 0 Then
                    Dim otu As New DALENSINOBASICO.OfertaTurno
                    otu.Fk_OfertaCurricular = oOfertaCurricular.Pk_OfertaCurricular
                    otu.Numero = 1
                    otu.NumeroInicialSumario = 1
                    oColOfertasTurno.Add(otu)
                End If
            End If

            ' Equal counts need no change.
            If dtoDisciplina.Turno = dtoDisciplina.TurnoInicial Then
            ElseIf dtoDisciplina.Turno > dtoDisciplina.TurnoInicial Then
                ' Adds the turnos above the old count. For example, TurnoInicial 1 and Turno 3
                ' queue turnos 2 and 3.
                For i = dtoDisciplina.TurnoInicial + 1 To dtoDisciplina.Turno
                    Dim otu As New DALENSINOBASICO.OfertaTurno
                    otu.Fk_OfertaCurricular = oOfertaCurricular.Pk_OfertaCurricular
                    otu.Numero = i
                    otu.NumeroInicialSumario = 1
                    oColOfertasTurno.Add(otu)
                Next
            Else
                Dim turnosAApagar As New List(Of Integer)

                ' Counts down from the old count to just above the new one. For example,
                ' TurnoInicial 3 and Turno 1 give the list 3, 2.
                For i = dtoDisciplina.TurnoInicial To dtoDisciplina.Turno + 1 Step -1
                    turnosAApagar.Add(i)
                Next

                ' Deletes run immediately, while new turnos wait for the BatchSave after the loop.
                DALENSINOBASICO.DB.Delete.From(DALENSINOBASICO.OfertaTurno.Schema) _
                    .Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(dtoDisciplina.FK_OfertaDisciplinar) _
                    .And(DALENSINOBASICO.OfertaTurno.Columns.Numero).In(turnosAApagar) _
                    .Execute()
            End If
            ' End Novos Turnos
        Next

        ' Writes all queued turno rows at once, after every offer in the loop has been saved and
        ' has its key.
        oColOfertasTurno.BatchSave()

        ' Keys follow the order of the input DTOs that passed the hours filter.
        Return pks

    End Function

End Class
End Namespace
