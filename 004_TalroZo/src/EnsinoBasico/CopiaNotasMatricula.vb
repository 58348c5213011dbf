' Copies grade records from the enrolment lines of one Matricula to the matching lines of another,
' pairing lines that share the same discipline and option group. CopiaNotas loads the lines of
' both enrolments in one query and then runs two chains. The final-note chain copies each note
' row, then its domain syntheses, then its parameter syntheses, then the vocational module notes.
' The interim chain copies each interim note row, then its domain and parameter syntheses. At
' every level an existing target row is found by a matching foreign key and its key is reused, or
' 0 is passed when none exists. Each parent row is saved before its children, because the children
' are written against the parent's saved key.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico

    ''' <summary>
    ''' Holds no state of its own: every method reads and writes through the DALENSINOBASICO data
    ''' layer, and only CopiaNotas is public.
    ''' </summary>
    Public Class CopiaNotasMatricula

        ''' <summary>
        ''' Returns True whenever it completes; database errors are not caught here and reach the
        ''' caller. The saves run one after another with no transaction in this method, so a failure
        ''' midway leaves the earlier copies stored.
        ''' </summary>
        Public Function CopiaNotas(pkMatriculaOrigem As Integer, pkMatriculaDestino As Integer) As Boolean
            ' One query fetches the lines of both enrolments, and the column aliases are the names
            ' later read from the DataRows. Every join is made on the primary key of the joined
            ' table, so each line yields at most one row. A line with no full path to a
            ' MatrizCurricular is dropped by the inner joins.
            Dim sql = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula",
                                                DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                                DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                                DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula") _
                .From(DALENSINOBASICO.LinhaMatricula.Schema) _
                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(pkMatriculaOrigem, pkMatriculaDestino)

            ' The select produces a single result set, so Tables(0) holds every row.
            Dim dret = sql.ExecuteDataSet().Tables(0)

            ' Splits the rows in memory with DataTable.Select filter expressions built by
            ' concatenating the integer. For example, origin 120 gives the filter "Fk_Matricula =
            ' 120". If both arguments are equal, both arrays hold the same rows.
            Dim rowsMatriculaOrigem = dret.Select("Fk_Matricula = " & pkMatriculaOrigem)
            Dim rowsMatriculaDestino = dret.Select("Fk_Matricula = " & pkMatriculaDestino)

            ' Final notes are copied before interim notes. Each chain reads its own tables and
            ' pairs the lines again on its own, so an origin line with interim notes but no final
            ' note is still copied by the second call.
            CopiaNotasHelper(rowsMatriculaOrigem, rowsMatriculaDestino)

            CopiaNotasIntercalaresHelper(rowsMatriculaOrigem, rowsMatriculaDestino)

            Return True

        End Function

        ''' <summary>
        ''' Writes the note of each origin line onto the matching target line, then copies that
        ''' note's synthesis rows and the line's vocational module notes.
        ''' </summary>
        Private Sub CopiaNotasHelper(de As DataRow(), para As DataRow())

            ' Both note sets are loaded up front with two IN queries, so the loop filters in
            ' memory rather than querying once per line.
            Dim originLinhasQuery = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.LinhaMatriculaNota.Schema).Where(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula)

            Dim originLinhasNotas = originLinhasQuery.In(From q In de Select q.Item("Pk_LinhaMatricula")).ExecuteAsCollection(Of DALENSINOBASICO.LinhaMatriculaNotaCollection)().GetList()

            Dim targetLinhasQuery = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.LinhaMatriculaNota.Schema).Where(DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula)

            Dim targetLinhasNotas = targetLinhasQuery.In(From q In para Select q.Item("Pk_LinhaMatricula")).ExecuteAsCollection(Of DALENSINOBASICO.LinhaMatriculaNotaCollection)().GetList()

            Dim utilServices As New UtilService

            For Each originMatLinha As DataRow In de

                Dim fromPKLinhasMatricula As Integer = CInt(originMatLinha.Item("Pk_LinhaMatricula"))

                Dim fromPKLinhasMatriculaNota = From q In originLinhasNotas Where q.Fk_LinhaMatricula = fromPKLinhasMatricula

                ' An origin line without a note is skipped entirely, and its vocational notes are
                ' skipped with it.
                If fromPKLinhasMatriculaNota.Count = 0 Then Continue For

                Dim fromPKDisciplina As Integer = CInt(originMatLinha.Item("Fk_Disciplina"))
                Dim fromPKGrupoOpcaoDisciplinar As Integer = CInt(originMatLinha.Item("Fk_GrupoOpcaoDisciplinar"))

                ' A target line matches only when both the discipline and the option group equal
                ' the origin's. For example, origin (disciplina 8, grupo 3) pairs only with a
                ' target row carrying 8 and 3. CInt throws if either column holds DBNull.
                Dim targetMatLinhas = From q In para Where CInt(q.Item("Fk_Disciplina")) = fromPKDisciplina AndAlso CInt(q.Item("Fk_GrupoOpcaoDisciplinar")) = fromPKGrupoOpcaoDisciplinar

                If targetMatLinhas.Count = 0 Then Continue For

                ' When several target lines match, only the first in result order receives the
                ' copy.
                Dim toPKLinhasMatricula = targetMatLinhas(0).Try(Of Integer)("Pk_LinhaMatricula", 0)

                ' Stays 0 when the target line has no note yet. Otherwise the existing note's key
                ' is passed to the entity constructor, so the entity is built on that row instead
                ' of on a new one.
                Dim toPKLinhasMatriculaNota = 0

                Dim targetLinhaMatriculaNotasList = From q In targetLinhasNotas Where q.Fk_LinhaMatricula = toPKLinhasMatricula

                If targetLinhaMatriculaNotasList.Count > 0 Then
                    toPKLinhasMatriculaNota = targetLinhaMatriculaNotasList(0).Pk_LinhaMatriculaNota
                End If

                ' Only the first note of the origin line is copied. Its key is kept so the child
                ' synthesis rows can be located.
                Dim fromPKLinhasMatriculaNotaValue As Integer = fromPKLinhasMatriculaNota(0).Pk_LinhaMatriculaNota


                Dim targetLinhaMatriculaNota As New DALENSINOBASICO.LinhaMatriculaNota(toPKLinhasMatriculaNota)
                utilServices.CopySubSonicTablesData(fromPKLinhasMatriculaNota(0), targetLinhaMatriculaNota)
                ' The parent line is set after the copy, so the note points at the target line
                ' whatever the copy brought across.
                targetLinhaMatriculaNota.Fk_LinhaMatricula = toPKLinhasMatricula
                targetLinhaMatriculaNota.Save()

                ' The target key is read after Save, so a note created by this save is referenced
                ' by its stored key.
                CopiaNotasDominiosParametrosHelper(fromPKLinhasMatriculaNotaValue, targetLinhaMatriculaNota.Pk_LinhaMatriculaNota)

                ' Takes line keys, not note keys, and runs once for each paired line.
                CopiaNotasVocacional(fromPKLinhasMatricula, toPKLinhasMatricula)

            Next
        End Sub

        ''' <summary>
        ''' Copies the domain syntheses of one note onto another, pairing rows by
        ''' Fk_AreaParametroCurriculoDisciplina. Target rows whose area has no origin row are
        ''' neither changed nor deleted.
        ''' </summary>
        Private Sub CopiaNotasDominiosParametrosHelper(fromPKLinhaMatriculaNota As Integer, toPKLinhaMatriculaNota As Integer)

            Dim originNPD As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection().Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota, fromPKLinhaMatriculaNota).Load()
            Dim targetNPD As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection().Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao.Columns.Fk_LinhaMatriculaNota, toPKLinhaMatriculaNota).Load()

            Dim targetNPDCollection As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoCollection()

            For Each ld As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao In originNPD

                Dim fkAreaParametroCurriculoDisciplina As Integer = ld.Fk_AreaParametroCurriculoDisciplina

                Dim pk As Integer = 0

                Dim targetList = From q In targetNPD Where q.Fk_AreaParametroCurriculoDisciplina = fkAreaParametroCurriculoDisciplina

                ' For example, say the origin has areas 5 and 7, and the target has area 5 under
                ' key 40. The area-5 copy gets key 40 and the area-7 copy gets 0.
                If targetList.Count > 0 Then pk = targetList.First().Pk_ProfessorSinteseDominioAvaliacao


                Dim newEntity As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao(pk)
                ' The origin data is copied into the target entity. Its key and parent are
                ' set to the target's, or 0 when the target has no row for that area.
                Dim utilServices As New UtilService
                utilServices.CopySubSonicTablesData(ld, newEntity)
                newEntity.Pk_ProfessorSinteseDominioAvaliacao = pk
                newEntity.Fk_LinhaMatriculaNota = toPKLinhaMatriculaNota

                targetNPDCollection.Add(newEntity)

            Next

            ' All entities are saved together in one BatchSave after the loop. With no origin
            ' rows, the collection is empty.
            targetNPDCollection.BatchSave()

            ' Parameter syntheses are copied after the domain ones, under the same pair of note
            ' keys.
            CopiaNotasParametrosHelper(fromPKLinhaMatriculaNota, toPKLinhaMatriculaNota)
        End Sub

        ''' <summary>
        ''' Uses the same pairing as the domain step, but for ProfessorSintesesAvaliacao rows
        ''' matched by Fk_ParametroCurriculoDisciplina. If several target rows share a parameter,
        ''' the first one receives the copy and the rest stay as they were.
        ''' </summary>
        Private Sub CopiaNotasParametrosHelper(fromPKLinhaMatriculaNota As Integer, toPKLinhaMatriculaNota As Integer)

            Dim toFromTargets As DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection = New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection().Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota, fromPKLinhaMatriculaNota).Load()
            Dim toToTargets As DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection = New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection().Where(DALENSINOBASICO.ProfessorSintesesAvaliacao.Columns.Fk_LinhaMatriculaNota, toPKLinhaMatriculaNota).Load()

            Dim targetNPACollection As New DALENSINOBASICO.ProfessorSintesesAvaliacaoCollection()

            For Each ld As DALENSINOBASICO.ProfessorSintesesAvaliacao In toFromTargets

                Dim fkParametroCurriculoDisciplina As Integer = ld.Fk_ParametroCurriculoDisciplina

                Dim pk As Integer = 0

                Dim targetList = From q In toToTargets Where q.Fk_ParametroCurriculoDisciplina = fkParametroCurriculoDisciplina

                ' For example, a target with no row for the parameter leaves pk at 0, and that 0
                ' is also written back as the key after the copy.
                If targetList.Count > 0 Then pk = targetList.First().Pk_ProfessorSinteseAvaliacao

                Dim newEntity As New DALENSINOBASICO.ProfessorSintesesAvaliacao(pk)

                UtilService.CopySubSonicTablesData(ld, newEntity)
                newEntity.Pk_ProfessorSinteseAvaliacao = pk
                newEntity.Fk_LinhaMatriculaNota = toPKLinhaMatriculaNota

                targetNPACollection.Add(newEntity)

            Next

            targetNPACollection.BatchSave()

        End Sub

#Region "Notas Intercalar"

        ''' <summary>
        ''' Mirrors CopiaNotasHelper for LinhaMatriculaNotasIntercalare rows and their interim
        ''' syntheses, but it makes no vocational copy.
        ''' </summary>
        Private Sub CopiaNotasIntercalaresHelper(de As DataRow(), para As DataRow())

            Dim originLinhaIntercalares = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Schema).Where(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula).In(From q In de Select q.Item("Pk_LinhaMatricula")).ExecuteAsCollection(Of DALENSINOBASICO.LinhaMatriculaNotasIntercalareCollection)()

            Dim targetLinhaIntercalares = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Schema).Where(DALENSINOBASICO.LinhaMatriculaNotasIntercalare.Columns.Fk_LinhaMatricula).In(From q In para Select q.Item("Pk_LinhaMatricula")).ExecuteAsCollection(Of DALENSINOBASICO.LinhaMatriculaNotasIntercalareCollection)()

            Dim utilServices As New UtilService

            For Each originMatLinha As DataRow In de

                Dim fromPKLinhasMatricula As Integer = CInt(originMatLinha.Item("Pk_LinhaMatricula"))

                Dim fromPKLinhasMatriculaNotaIntercalar = From q In originLinhaIntercalares Where q.Fk_LinhaMatricula = fromPKLinhasMatricula

                ' An origin line with no interim note is skipped.
                If fromPKLinhasMatriculaNotaIntercalar.Count = 0 Then Continue For

                Dim fromPKDisciplina As Integer = CInt(originMatLinha.Item("Fk_Disciplina"))
                Dim fromPKGrupoOpcaoDisciplinar As Integer = CInt(originMatLinha.Item("Fk_GrupoOpcaoDisciplinar"))

                Dim targetMatLinhas = From q In para Where CInt(q.Item("Fk_Disciplina")) = fromPKDisciplina AndAlso CInt(q.Item("Fk_GrupoOpcaoDisciplinar")) = fromPKGrupoOpcaoDisciplinar

                ' With no target line of the same discipline and option group, the interim note of
                ' this origin line is not copied.
                If targetMatLinhas.Count = 0 Then Continue For

                Dim toPKLinhasMatricula = targetMatLinhas(0).Try(Of Integer)("Pk_LinhaMatricula", 0)

                Dim toPKLinhasMatriculaNotasIntercalare = 0

                Dim targetLinhaMatriculaNotasIntercalares = From q In targetLinhaIntercalares Where q.Fk_LinhaMatricula = toPKLinhasMatricula

                If targetLinhaMatriculaNotasIntercalares.Count > 0 Then
                    ' An existing interim row on the target line lends its key, so the copy is
                    ' built on it. Otherwise the key stays 0.
                    toPKLinhasMatriculaNotasIntercalare = targetLinhaMatriculaNotasIntercalares.First().Pk_LinhaMatriculaNotasIntercalares
                End If

                ' Only the first interim row of the origin line is copied, and its key drives the
                ' child copies.
                Dim fromPKLinhasMatriculaNotaIntercalareValue = fromPKLinhasMatriculaNotaIntercalar(0).Pk_LinhaMatriculaNotasIntercalares


                Dim targetLinhaMatriculaNotasIntercalare As New DALENSINOBASICO.LinhaMatriculaNotasIntercalare(toPKLinhasMatriculaNotasIntercalare)
                utilServices.CopySubSonicTablesData(fromPKLinhasMatriculaNotaIntercalar(0), targetLinhaMatriculaNotasIntercalare)
                ' The parent line is reassigned after the copy, so the row belongs to the target
                ' line.
                targetLinhaMatriculaNotasIntercalare.Fk_LinhaMatricula = toPKLinhasMatricula
                targetLinhaMatriculaNotasIntercalare.Save()

                ' The target key is read after Save, so the child rows reference the stored
                ' interim row.
                CopiaNotasDominiosParametrosIntercalarHelper(fromPKLinhasMatriculaNotaIntercalareValue, targetLinhaMatriculaNotasIntercalare.Pk_LinhaMatriculaNotasIntercalares)

            Next
        End Sub

        ''' <summary>
        ''' Both arguments are LinhaMatriculaNotasIntercalare keys and filter on
        ''' Fk_LinhaMatriculaNotasIntercalares. Rows are paired by area as in the final-note domain
        ''' step.
        ''' </summary>
        Private Sub CopiaNotasDominiosParametrosIntercalarHelper(fromPKLinhaMatriculaNota As Integer, toPKLinhaMatriculaNota As Integer)

            Dim originNPD As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection().Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, fromPKLinhaMatriculaNota).Load()
            Dim targetNPD As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection = New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection().Where(DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, toPKLinhaMatriculaNota).Load()

            Dim targetNPDCollection As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalarCollection()

            For Each ld As DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalar In originNPD

                Dim fkAreaParametroCurriculoDisciplina As Integer = ld.Fk_AreaParametroCurriculoDisciplina

                Dim pk As Integer = 0

                Dim targetList = From q In targetNPD Where q.Fk_AreaParametroCurriculoDisciplina = fkAreaParametroCurriculoDisciplina

                If targetList.Count > 0 Then pk = targetList.First().Pk_ProfessorSinteseDominioAvaliacaoIntercalar


                Dim newEntity As New DALENSINOBASICO.ProfessorSintesesDominiosAvaliacaoIntercalar(pk)
                UtilService.CopySubSonicTablesData(ld, newEntity)
                newEntity.Pk_ProfessorSinteseDominioAvaliacaoIntercalar = pk
                newEntity.Fk_LinhaMatriculaNotasIntercalares = toPKLinhaMatriculaNota

                targetNPDCollection.Add(newEntity)

            Next

            ' Saved in one batch after the loop. Target rows for areas absent from the origin are
            ' left untouched.
            targetNPDCollection.BatchSave()

            ' Interim parameter syntheses follow the domain ones, under the same pair of interim
            ' keys.
            CopiaNotasParametrosIntercalaresHelper(fromPKLinhaMatriculaNota, toPKLinhaMatriculaNota)
        End Sub

        ''' <summary>
        ''' Pairs interim parameter syntheses by Fk_ParametroCurriculoDisciplina. A matching target
        ''' row lends its key, and otherwise 0 is used.
        ''' </summary>
        Private Sub CopiaNotasParametrosIntercalaresHelper(fromPKLinhaMatriculaNota As Integer, toPKLinhaMatriculaNota As Integer)

            Dim toFromTargets As DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection = New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection().Where(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, fromPKLinhaMatriculaNota).Load()
            Dim toToTargets As DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection = New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection().Where(DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar.Columns.Fk_LinhaMatriculaNotasIntercalares, toPKLinhaMatriculaNota).Load()

            Dim targetNPACollection As New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalarCollection()

            For Each ld As DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar In toFromTargets

                Dim fkParametroCurriculoDisciplina As Integer = ld.Fk_ParametroCurriculoDisciplina

                Dim pk As Integer = 0

                Dim targetList = From q In toToTargets Where q.Fk_ParametroCurriculoDisciplina = fkParametroCurriculoDisciplina

                If targetList.Count > 0 Then pk = targetList.First().Pk_ProfessorSinteseAvaliacaoIntercalar

                Dim newEntity As New DALENSINOBASICO.ProfessorSintesesAvaliacaoIntercalar(pk)

                UtilService.CopySubSonicTablesData(ld, newEntity)
                newEntity.Pk_ProfessorSinteseAvaliacaoIntercalar = pk
                newEntity.Fk_LinhaMatriculaNotasIntercalares = toPKLinhaMatriculaNota

                targetNPACollection.Add(newEntity)

            Next

            ' A single batch save writes every copied entity. An origin note with no parameter
            ' rows saves an empty collection.
            targetNPACollection.BatchSave()

        End Sub

#End Region

#Region "Notas Vocacional"

        ''' <summary>
        ''' Delegates to Vocacional.MatriculaService with the origin and target line keys. It is
        ''' called only from the final-note loop, after that line's note and syntheses are saved.
        ''' </summary>
        Private Sub CopiaNotasVocacional(fromPKLinhaMatricula As Integer, toPKLinhaMatricula As Integer)
            Dim matriculaService As New Vocacional.MatriculaService
            matriculaService.GravarNotasDosModulosNoutraMatricula(fromPKLinhaMatricula, toPKLinhaMatricula)
        End Sub


#End Region


    End Class


End Namespace
