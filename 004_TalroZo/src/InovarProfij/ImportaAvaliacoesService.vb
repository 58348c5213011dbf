' Builds, merges, saves and deletes a student's vocational habilitation record: per-year grades
' and hours for each curricular discipline and each module, plus per-year component averages.
' DaListaDisciplinasParaHabilitacoesProfijByIDCurso builds a blank template from the curriculum
' and module matrices. DaListaDisciplinasAlunoComNotasParaEncerramentoAnoLectivo fills that
' template with the student's enrolment grades. GetHabilitacoesGuardadas rebuilds what is already
' stored, and SincronizaHabilitacoes copies fresh grades and hours onto it. SaveHabilitacoesALuno
' writes the result back: first the header row, whose key its child rows then use, then the
' averages, then one line per entry and year. Every per-year dictionary is keyed by position 1..n,
' following the sorted year ids of the course's teaching level.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Data.DataTables
Imports System.Collections.Generic
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs


Namespace InovarProfij
''' <summary>
''' Holds no state between calls; every method queries the database directly through the generated
''' DAL classes.
''' </summary>
Public Class ImportaAvaliacoesService

    ''' <summary>
    ''' Removes a single stored discipline line by its primary key.
    ''' </summary>
    Public Sub DeleteLinhaDisciplina(idLinhaHabilitacoesDisciplina As Integer)
        LinhaHabilitacaoDisciplina.Delete(idLinhaHabilitacoesDisciplina)
    End Sub
    ''' <summary>
    ''' Writes the diploma fields of an existing habilitation. Nothing happens when the id does not
    ''' match a stored record.
    ''' </summary>
    Public Sub SaveInfoDiploma(dto As DTOInfoDiplomaHabilitacoes)

        Dim objHabilitacao = New HabilitacoesProfij(dto.IDHabiltacao)
        ' The constructor loads by key; IsNew means no row was found, so the method leaves without
        ' creating a stray habilitation.
        If objHabilitacao.IsNew Then Exit Sub

        objHabilitacao.NumeroDiploma = dto.Numero
        objHabilitacao.Serie1 = dto.Serie1
        objHabilitacao.Serie2 = dto.Serie2
        ' An empty string clears the conclusion date instead of converting it, so an empty form
        ' field removes a stored date rather than failing conversion. DataPAF below follows the
        ' same rule.
        If dto.Conclusao = "" Then
            objHabilitacao.DataDeConclusaoHasValue = False
        Else
            objHabilitacao.DataDeConclusao = dto.Conclusao
        End If
        If dto.DataPAF = "" Then
            objHabilitacao.DataPAFHasValue = False
        Else
            objHabilitacao.DataPAF = dto.DataPAF
        End If

        objHabilitacao.Folha = dto.Folha

        ' Saves only when an assignment actually changed a field, which avoids a write when the
        ' form is resubmitted unchanged.
        If (objHabilitacao.IsDirty) Then objHabilitacao.Save()

    End Sub
    ''' <summary>
    ''' Returns the diploma fields of a habilitation for display, with dates as zero-padded
    ''' day-month-year strings. A missing habilitation yields a DTO with id 0 and empty fields.
    ''' </summary>
    Public Function GetDtoInfoDiploma(idHabilitacao As Integer) As DTOInfoDiplomaHabilitacoes
        Dim utilService As New TalroZo.GLOBAL_.UtilService
        Dim objHab = New HabilitacoesProfij(idHabilitacao)
        Dim objCurso = New Curso(objHab.Fk_Curso)
        ' A record that is not found gives id 0 and empty strings, so callers can test the id
        ' instead of checking for Nothing.
        If objHab.IsNew Then Return New DTOInfoDiplomaHabilitacoes(0, "", "", "", Nothing, "", "")

        ' A date is formatted only when EData accepts it; otherwise an empty string is returned,
        ' the same value SaveInfoDiploma treats as "no date".
        Dim vData As String = If(utilService.EData(objHab.DataDeConclusao), objHab.DataDeConclusao.To_ddmmyyyy_ZeroPadded, "")
        Dim vDataPAF As String = If(utilService.EData(objHab.DataPAF), objHab.DataPAF.To_ddmmyyyy_ZeroPadded, "")

        Return New DTOInfoDiplomaHabilitacoes(objHab.Pk_HabilitacoesProfij, objHab.NumeroDiploma, objHab.Serie1, objHab.Serie2, vData, objHab.Folha, vDataPAF)

    End Function
    ''' <summary>
    ''' Adds discipline lines to a habilitation for every school year that already has lines stored.
    ''' Each dictionary key is a discipline id and its value is stored as the component type.
    ''' </summary>
    Public Sub CopiaDisciplinasParaHabilitacoes(lPkDisciplinas As Dictionary(Of Integer, String), idHabilitacao As Integer)

        ' Collects the distinct years already present for this habilitation. If it has no lines
        ' yet, the list is empty and nothing is created.
        Dim lGuardadaAnos = DB.Select("Distinct " & LinhaHabilitacaoDisciplina.Columns.Fk_AnoEscolar).
            From(LinhaHabilitacaoDisciplina.Schema).
            Where(LinhaHabilitacaoDisciplina.Columns.Fk_HabilitacoesProfij).IsEqualTo(idHabilitacao).
            ExecuteDataSet().Tables(0).Distinct(LinhaHabilitacaoDisciplina.Columns.Fk_AnoEscolar)

        ' Cross product of disciplines and stored years: 2 disciplines with 3 stored years give 6
        ' new lines.
        For Each pkdisciplina In lPkDisciplinas

            For Each ano As Integer In lGuardadaAnos
                SaveHabilitacaoDsciplina(pkdisciplina.Key, ano, idHabilitacao, pkdisciplina.Value)
            Next

        Next

    End Sub
    ''' <summary>
    ''' Refreshes a stored habilitation with current enrolment grades. For entries already stored,
    ''' Nota and CargaHoraria are copied year by year. Entries that are not stored yet are appended
    ''' whole. The stored DTO is returned, unsaved.
    ''' </summary>
    Public Function SincronizaHabilitacoes(idCurso As Integer, idAluno As Integer) As DTOHabilitacaoProfij


        Dim lDisciplinasFromAvaliacoes As DTOHabilitacaoProfij = DaListaDisciplinasAlunoComNotasParaEncerramentoAnoLectivo(idCurso, idAluno)
        ' A habilitation must already be stored for this student and course.
        ' GetHabilitacoesGuardadas returns Nothing otherwise, and the accesses below would then
        ' fail.
        Dim lDtoHabilitacoes As DTOHabilitacaoProfij = GetHabilitacoesGuardadas(idAluno, idCurso)

        ' Both queries run over the freshly computed list, not the stored one, so appending to
        ' lDtoHabilitacoes inside the loops does not change the sequences being enumerated.
        Dim lModulos = From x As DTOHabilitacoesDisciplinaProfij In lDisciplinasFromAvaliacoes.Habilitacoes
                    Where x.EModulo

        Dim lDisciplinas = From x As DTOHabilitacoesDisciplinaProfij In lDisciplinasFromAvaliacoes.Habilitacoes
                    Where Not x.EModulo

        '---SINCRONIZAçÃO MODULOS---

        For Each modulo In lModulos

            ' For each computed year, the stored module with the same id is found, and the
            ' computed values go onto the stored year with the same IDAnoEscolar. Matching uses
            ' the year id, not the positional key, because stored positions follow database row
            ' order.
            For Each item As KeyValuePair(Of Integer, DTOHabilitacoesAnos) In modulo.DicAnosInfoHabilitacoes
                Dim disciplinaGuardada = lDtoHabilitacoes.Habilitacoes.Where(Function(x)
                                                                                 Return x.IDDisciplina = modulo.IDDisciplina And x.EModulo
                                                                             End Function).FirstOrDefault

                ' When no stored match exists, the empty branch skips the copy; the module is
                ' appended after this loop instead.
                If disciplinaGuardada Is Nothing OrElse disciplinaGuardada.DicAnosInfoHabilitacoes Is Nothing Then
                Else
                    For Each itemGuardado As KeyValuePair(Of Integer, DTOHabilitacoesAnos) In disciplinaGuardada.DicAnosInfoHabilitacoes
                        If item.Value.IDAnoEscolar = itemGuardado.Value.IDAnoEscolar Then
                            itemGuardado.Value.Nota = item.Value.Nota
                            itemGuardado.Value.CargaHoraria = item.Value.CargaHoraria

                        End If

                    Next
                End If


            Next


            ' A module is matched on both id and EModulo, because a discipline and a module can
            ' share the same numeric id.
            If lDtoHabilitacoes.Habilitacoes.Where(Function(x) x.IDDisciplina = modulo.IDDisciplina And x.EModulo).Count = 0 Then
                lDtoHabilitacoes.Habilitacoes.Add(modulo) ' não existe ainda, tem que adicionar em vez de sincronizar                               
            End If

        Next

        '---SINCRONIZAçÃO DISCIPLINAS---

        For Each disciplina In lDisciplinas
            ' Disciplines run in the opposite order to modules: an entry is appended when absent,
            ' and only otherwise are its years synchronised, so an appended entry is never copied
            ' onto itself.
            If lDtoHabilitacoes.Habilitacoes.Where(Function(x) x.IDDisciplina = disciplina.IDDisciplina And Not x.EModulo).Count = 0 Then
                lDtoHabilitacoes.Habilitacoes.Add(disciplina)
            Else

                ' Only Nota and CargaHoraria are overwritten. Stored keys, NotaDescricao and
                ' NotaPositiva stay as they were, so a later save updates the same line rows.
                For Each item As KeyValuePair(Of Integer, DTOHabilitacoesAnos) In disciplina.DicAnosInfoHabilitacoes
                    Dim disciplinaGuardada = lDtoHabilitacoes.Habilitacoes.Where(Function(x)
                                                                                     Return x.IDDisciplina = disciplina.IDDisciplina And Not x.EModulo
                                                                                 End Function).FirstOrDefault

                    If disciplinaGuardada Is Nothing OrElse disciplinaGuardada.DicAnosInfoHabilitacoes Is Nothing Then
                    Else
                        For Each itemGuardado As KeyValuePair(Of Integer, DTOHabilitacoesAnos) In disciplinaGuardada.DicAnosInfoHabilitacoes
                            If item.Value.IDAnoEscolar = itemGuardado.Value.IDAnoEscolar Then
                                itemGuardado.Value.Nota = item.Value.Nota
                                itemGuardado.Value.CargaHoraria = item.Value.CargaHoraria

                            End If

                        Next
                    End If


                Next

            End If

        Next

        Return lDtoHabilitacoes

    End Function
    ''' <summary>
    ''' Builds the curriculum template for the course and fills each year with the student's latest
    ''' grades. Entries with zero hours in every year are removed, and the per-year component
    ''' averages are computed. Module grades are numeric and discipline grades are text.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoComNotasParaEncerramentoAnoLectivo(idCurso As Integer, idAluno As Integer) As DTOHabilitacaoProfij
        Dim idNivel As Integer = GetIDNivelByIDCurso(idCurso)
        Dim lAnos As List(Of Integer) = GetListaIDsAnosNivel(idNivel)
        lAnos.Sort()

        Dim lResult As New Dictionary(Of String, Double)

        ' Grades are searched across every non-official course that shares this internal code, not
        ' only the given course id.
        Dim idCursoInternoAtual As Integer = New Curso(idCurso).Codigo_Interno

        Dim lNotaByDisciplinaEAno As New Dictionary(Of String, Integer)
        Dim lNotaTextoByDisciplinaEAno As New Dictionary(Of String, String)

        ' Module grades per period for the student's enrolments with situation 1 in courses
        ' sharing the internal code. The module ids found here also limit which modules the
        ' template contains.
        Dim qrModulares = DB.Select(LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo,
                                    LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo,
                                    LinhaMatriculaNotasModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo,
                                    LinhaMatriculaNotasModulo.Columns.Nota1P,
                                    LinhaMatriculaNotasModulo.Columns.Nota2P,
                                    LinhaMatriculaNotasModulo.Columns.Nota3P, MatrizModular.Columns.Fk_Modulo,
                                    Matricula.Columns.Fk_Nivel).
                                    From(LinhaMatriculaNotasModulo.Schema).
                                    InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, LinhaMatriculaNotasModulo.Fk_LinhaMatriculaModuloColumn).
                                    InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                    InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                    InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatriculaModulo.Fk_MatriculaColumn).
                                    InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn).
                                    Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                    And(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInternoAtual).
                                    And(Curso.Columns.CursoOficial).IsEqualTo(0).
                                    And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsEqualTo(1).
                                    ExecuteDataSet().Tables(0)

        ' Passing the modules that have grades makes the template list only those modules. When
        ' the list is empty, the callee falls back to every module of the course family.
        Dim lodulosGuardados = DaListaDisciplinasParaHabilitacoesProfijByIDCurso(idCurso, idAluno, qrModulares.Distinct(MatrizModular.Columns.Fk_Modulo))


        qrModulares.UnNullify()

        ' Curricular grades ordered by modification time ascending, so when two rows give the same
        ' key, the later loop keeps the most recently modified one.
        Dim qr = DB.Select(
                "Distinct " & LinhaMatriculaNota.Columns.Nota1P, LinhaMatriculaNota.Columns.Nota2P, LinhaMatriculaNota.Columns.Nota3P,
                LinhaMatriculaNota.Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo,
                LinhaMatriculaNota.Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo,
                LinhaMatriculaNota.Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo, MatrizCurricular.Columns.Fk_Disciplina,
                LinhaMatriculaNota.ModifiedOnColumn.QualifiedName,
                Matricula.Columns.Fk_Nivel
                ).
                From(LinhaMatriculaNota.Schema).
                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNota.Fk_LinhaMatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInternoAtual).
                And(Curso.Columns.CursoOficial).IsEqualTo(0).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).
                OrderAsc(LinhaMatriculaNota.ModifiedOnColumn.QualifiedName).
                ExecuteDataSet().Tables(0)

        qr.UnNullify()

        Dim lDisciplinasByCurso As List(Of Integer) = qr.Distinct(MatrizCurricular.Columns.Fk_Disciplina)

        ' Read with Try and a 0 or empty-string fallback; the table was passed through UnNullify
        ' first.
        For Each row As DataRow In qr.Rows
            Dim idDisciplina As Integer = row.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0)
            Dim fkNivel = row.Try(Of Integer)(Matricula.Columns.Fk_Nivel, 0)
            ' The key pairs the discipline id with the enrolment's Fk_Nivel. It is later matched
            ' against "discipline#IDAnoEscolar", e.g. discipline 12 with Fk_Nivel 5 gives "12#5"
            ' and fills the template year whose IDAnoEscolar is 5.
            Dim key As String = row.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0) & "#" & fkNivel
            Dim Nota1 As String = row.Try(Of String)(LinhaMatriculaNota.Columns.Nota1P, "")
            Dim Nota2 As String = row.Try(Of String)(LinhaMatriculaNota.Columns.Nota2P, "")
            Dim Nota3 As String = row.Try(Of String)(LinhaMatriculaNota.Columns.Nota3P, "")
            ' The stored text is the third-period grade. A later row with the same key replaces
            ' it, so the newest modification wins.
            lNotaTextoByDisciplinaEAno(key) = Nota3

        Next

        ' Module rows use the same "module#Fk_Nivel" key, with integer grades.
        For Each row As DataRow In qrModulares.Rows
            Dim idModulo As Integer = row.Try(Of Integer)(MatrizModular.Columns.Fk_Modulo, 0)
            Dim fkNivel = row.Try(Of Integer)(Matricula.Columns.Fk_Nivel, 0)
            Dim key As String = row.Try(Of Integer)(MatrizModular.Columns.Fk_Modulo, 0) & "#" & fkNivel

            Dim nota1 As Integer = row.Try(Of Integer)(LinhaMatriculaNotasModulo.Columns.Nota1P, 0)
            Dim nota2 As Integer = row.Try(Of Integer)(LinhaMatriculaNotasModulo.Columns.Nota2P, 0)
            Dim nota3 As Integer = row.Try(Of Integer)(LinhaMatriculaNotasModulo.Columns.Nota3P, 0)

            ' The first non-zero period wins: 0, 14, 16 stores 14. A row whose three grades are
            ' all 0 leaves any earlier value for that key untouched.
            If nota1 <> 0 Then
                lNotaByDisciplinaEAno(key) = nota1

            ElseIf nota2 <> 0 Then
                lNotaByDisciplinaEAno(key) = nota2

            ElseIf nota3 <> 0 Then
                lNotaByDisciplinaEAno(key) = nota3

            End If

        Next

        ' Module years with no grade key get 0. This overwrites the "--" placeholder that the
        ' template set.
        For Each modulo In lodulosGuardados.Habilitacoes.Where(Function(x) x.EModulo)

            For Each ano As DTOHabilitacoesAnos In modulo.DicAnosInfoHabilitacoes.Values

                ' IDAnoEscolar is the real year id from the level, not the positional key 1..n,
                ' which is why it can match the Fk_Nivel part of the keys built above.
                Dim key As String = modulo.IDDisciplina & "#" & ano.IDAnoEscolar

                If lNotaByDisciplinaEAno.ContainsKey(key) Then
                    ano.Nota = lNotaByDisciplinaEAno(key)
                Else
                    ano.Nota = 0
                End If

            Next

        Next


        ' Discipline years get the text grade, or "0" when the student has no row for that
        ' discipline and year.
        For Each disciplina In lodulosGuardados.Habilitacoes.Where(Function(x) x.EModulo = False)

            For Each ano As DTOHabilitacoesAnos In disciplina.DicAnosInfoHabilitacoes.Values
                Dim key As String = disciplina.IDDisciplina & "#" & ano.IDAnoEscolar

                If lNotaTextoByDisciplinaEAno.ContainsKey(key) Then
                    ano.Nota = lNotaTextoByDisciplinaEAno(key)

                Else
                    ano.Nota = "0"
                End If

            Next

        Next

        ' Drops every entry with zero hours in all existing positions. The keys checked are
        ' 1..lAnos.Count, matching how the template numbered its years. The Estágio entry has
        ' hours of 1 in each year, so it is never removed here.
        If lAnos.Count = 3 Then
            lodulosGuardados.Habilitacoes.RemoveAll(Function(x) x.DicAnosInfoHabilitacoes(1).CargaHoraria = 0 AndAlso
                                                       x.DicAnosInfoHabilitacoes(2).CargaHoraria = 0 AndAlso
                                                       x.DicAnosInfoHabilitacoes(3).CargaHoraria = 0)

        ElseIf lAnos.Count = 2 Then
            lodulosGuardados.Habilitacoes.RemoveAll(Function(x) x.DicAnosInfoHabilitacoes(1).CargaHoraria = 0 AndAlso
                                               x.DicAnosInfoHabilitacoes(2).CargaHoraria = 0)

        ElseIf lAnos.Count = 1 Then
            lodulosGuardados.Habilitacoes.RemoveAll(Function(x) x.DicAnosInfoHabilitacoes(1).CargaHoraria = 0)

        End If

        ' Averages start from any stored rows of the habilitation. Each component and year is then
        ' overwritten with GetMediaAno over the filled entries. Keys 2 and 3 are set only when the
        ' level has that many years.
        lodulosGuardados.ComponetesMedias = GetMediasComponetes(lodulosGuardados.IDHabilitacao, lAnos)

        lodulosGuardados.ComponetesMedias(1).MediaCientifica = lodulosGuardados.GetMediaAno("Cientifica", 1)
        If lAnos.Count > 1 Then lodulosGuardados.ComponetesMedias(2).MediaCientifica = lodulosGuardados.GetMediaAno("Cientifica", 2)
        If lAnos.Count > 2 Then lodulosGuardados.ComponetesMedias(3).MediaCientifica = lodulosGuardados.GetMediaAno("Cientifica", 3)

        lodulosGuardados.ComponetesMedias(1).MediaSociocultural = lodulosGuardados.GetMediaAno("Sociocultural", 1)
        If lAnos.Count > 1 Then lodulosGuardados.ComponetesMedias(2).MediaSociocultural = lodulosGuardados.GetMediaAno("Sociocultural", 2)
        If lAnos.Count > 2 Then lodulosGuardados.ComponetesMedias(3).MediaSociocultural = lodulosGuardados.GetMediaAno("Sociocultural", 3)

        lodulosGuardados.ComponetesMedias(1).MediaTecnologica = lodulosGuardados.GetMediaAno("Tecnológica", 1)
        If lAnos.Count > 1 Then lodulosGuardados.ComponetesMedias(2).MediaTecnologica = lodulosGuardados.GetMediaAno("Tecnológica", 2)
        If lAnos.Count > 2 Then lodulosGuardados.ComponetesMedias(3).MediaTecnologica = lodulosGuardados.GetMediaAno("Tecnológica", 3)

        Return lodulosGuardados

    End Function
    ''' <summary>
    ''' Builds the empty habilitation template for a course: one entry per active curricular
    ''' discipline with hours, one per module named through Cursos_Ufcd, and a final Estágio entry.
    ''' Each year slot holds hours and "--" grades; the habilitation and line ids are 0, so saving
    ''' inserts new rows.
    ''' </summary>
    Public Function DaListaDisciplinasParaHabilitacoesProfijByIDCurso(idCurso As Integer, idAluno As Integer, lIDsModulos As List(Of Integer)) As DTOHabilitacaoProfij

        Dim lDisciplinas As New List(Of DTOHabilitacoesDisciplinaProfij)
        Dim utilsService As New UtilsService
        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim idNivel As Integer = GetIDNivelByIDCurso(idCurso)
        Dim lAnos As List(Of Integer) = GetListaIDsAnosNivel(idNivel)
        Dim idCursoInterno As Integer = New Curso(idCurso).Codigo_Interno
        lAnos.Sort()
        ' Disciplines of every non-official course with the same internal code whose curriculum
        ' row is active and has a non-zero total load. Distinct removes the repeats that the
        ' shared code produces.
        Dim qr As DataSet = DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Disciplina,
                                      Disciplina.Columns.NomeExtenso,
                                      MatrizCurricular.Columns.Categoria,
                                      MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                      MatrizCurricular.Columns.Categoria).
                                    From(Disciplina.Schema).
                                    InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                                    InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                                    Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
                                    And(MatrizCurricular.Columns.CargaHorariaTotal).IsNotEqualTo(0).
                                    And(Curso.Columns.CursoOficial).IsEqualTo(0).
                                    And(MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
                                    ExecuteDataSet

        Dim lIdModulosGuardados As List(Of Integer)
        ' By default, every module of the course family is eligible, in matrix order.
        Dim dsModulosGuardados = DB.Select(MatrizModular.Columns.Fk_Modulo).
            From(MatrizModular.Schema).
            InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn).
            Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
            And(Curso.Columns.CursoOficial).IsEqualTo(0).
            OrderAsc(MatrizModular.Columns.Ordem).
            ExecuteDataSet.Tables(0).Distinct(MatrizModular.Columns.Fk_Modulo)

        lIdModulosGuardados = dsModulosGuardados

        ' A non-empty lIDsModulos narrows the eligible modules to those ids. An empty list, as
        ' passed by the by-student overload, keeps them all.
        If lIDsModulos.Count > 0 Then
            Dim dsModulosGuardadosCoordenador = DB.Select(MatrizModular.Columns.Fk_Modulo).
            From(MatrizModular.Schema).
            InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn).
            Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
            And(MatrizModular.Columns.Fk_Modulo).In(lIDsModulos).
            And(Curso.Columns.CursoOficial).IsEqualTo(0).
            OrderAsc(MatrizModular.Columns.Ordem).
            ExecuteDataSet.Tables(0).Distinct(MatrizModular.Columns.Fk_Modulo)
            lIdModulosGuardados = dsModulosGuardadosCoordenador
        End If

        ' The module names come from a second database layer. The lookup also acts as the module
        ' filter, because modules missing from it are skipped below.
        Dim col As DALMISI.Cursos_UfcdCollection = DALMISI.DB.Select().
            From(DALMISI.Cursos_Ufcd.Schema).
            Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lIdModulosGuardados).
            ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
        Dim lUftsByModulo = col.ToLookup(Function(c) c.Pk_Curso_Ufcd)

        ' Lists every module of the course family whatever lIDsModulos holds; the restriction
        ' takes effect only through lUftsByModulo.
        Dim dsModulares = DB.Select("Distinct " & MatrizModular.Columns.Fk_Modulo,
                              MatrizModular.Columns.Categoria,
                              MatrizModular.Columns.Fk_GrupoOpcaoModular,
                              MatrizModular.Columns.Categoria).
                             From(MatrizModular.Schema).
                             InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn).
                             Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
                             And(Curso.Columns.CursoOficial).IsEqualTo(0).
            ExecuteDataSet

        ' Each discipline queries its own matrix row and year distribution, so the query count
        ' grows with the number of disciplines.
        For Each row As DataRow In qr.Tables(0).Rows

            Dim dtCurricular As DataTable = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.CargaHorariaTotal, Curso.Columns.Pk_Curso).
            From(MatrizCurricular.Schema).
            InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
            Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
            And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(row(MatrizCurricular.Columns.Fk_Disciplina)).
            And(MatrizCurricular.Columns.CargaHorariaTotal).IsNotEqualTo(0).
                And(Curso.Columns.CursoOficial).IsEqualTo(0).
                ExecuteDataSet.Tables(0)

            ' FirstCell reads column 0, which here is Pk_MatrizCurricular. When several courses
            ' share the internal code, only the first returned matrix row provides the hours.
            Dim idMatrizCurricular As Integer = dtCurricular.FirstCell(Of Integer)(0)

            ' Loads the distribution rows for this matrix, limited to the level's years.
            Dim dtDistribuicao As DataTable = DB.Select.From(DistribuicaoCurricular.Schema).Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatrizCurricular).And(DistribuicaoCurricular.Columns.Fk_Ano).In(lAnos).OrderAsc(DistribuicaoModular.Columns.Ordem).ExecuteDataSet.Tables(0)
            Dim lCargasHorariaButtles As New Dictionary(Of Integer, DTOHabilitacoesAnos)
            Dim index As Integer = 1
            lAnos.Sort()

            ' The positional key follows sorted year ids. With years 4, 5, 6, key 1 is year 4, key
            ' 2 is year 5 and key 3 is year 6. A year with no distribution row gets 0 hours.
            For Each ano In lAnos '{DTO}

                Dim drAno = dtDistribuicao.Select(DistribuicaoCurricular.Columns.Fk_Ano & " = " & ano)

                lCargasHorariaButtles(index) = New DTOHabilitacoesAnos(0, ano, If(drAno.Count > 0, drAno(0).Try(Of Integer)(DistribuicaoCurricular.Columns.CargaHoraria, 0), 0), "--", "--", False)
                index += 1
            Next

            Dim dtoDisciplina As New DTOHabilitacoesDisciplinaProfij(row.Try(MatrizCurricular.Columns.Categoria), False, lCargasHorariaButtles, 0,
                    row.Try(Disciplina.Columns.NomeExtenso), row.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0), lAnos.Count)
            ' A discipline whose hours sum to zero over all years is left out of the template.
            If dtoDisciplina.DicAnosInfoHabilitacoes.Values.Sum(Function(x) x.CargaHoraria) = 0 Then
            Else
                lDisciplinas.Add(dtoDisciplina)

            End If

        Next
        ' Modules follow the same per-year layout as disciplines, but their matrix id comes from a
        ' row with non-zero total hours.
        For Each row As DataRow In dsModulares.Tables(0).Rows

            Dim idMatrizModular As Integer = DB.Select(MatrizModular.Columns.Pk_MatrizModular).
                From(MatrizModular.Schema).
                InnerJoin(Curso.Pk_CursoColumn, MatrizModular.Fk_CursoColumn).
                Where(Curso.Columns.Codigo_Interno).IsEqualTo(idCursoInterno).
                And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(row(MatrizModular.Columns.Fk_Modulo)).
                And(MatrizModular.Columns.CargaHorariaTotal).IsNotEqualTo(0).
                And(Curso.Columns.CursoOficial).IsEqualTo(0).
                ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)

            Dim dtDistribuicao As DataTable = DB.Select.From(DistribuicaoModular.Schema).Where(DistribuicaoModular.Columns.Fk_MatrizModular).IsEqualTo(idMatrizModular).And(DistribuicaoModular.Columns.Fk_Ano).In(lAnos).OrderAsc(DistribuicaoModular.Columns.Ordem).ExecuteDataSet.Tables(0)

            Dim lCargasHorariaButtles As New Dictionary(Of Integer, DTOHabilitacoesAnos)
            Dim index As Integer = 1
            For Each ano In lAnos '{DTO}

                Dim drAno = dtDistribuicao.Select(DistribuicaoModular.Columns.Fk_Ano & " = " & ano)

                lCargasHorariaButtles(index) = New DTOHabilitacoesAnos(0, ano, If(drAno.Count > 0, drAno(0).Try(Of Integer)(DistribuicaoModular.Columns.CargaHoraria, 0), 0), "--", "--", False)
                index += 1
            Next


            ' Modules without a Cursos_Ufcd entry are skipped. A module that is kept takes its
            ' display name from the first Ufcd of the lookup group.
            If Not lUftsByModulo.Contains(row.Try(Of Integer)(MatrizModular.Columns.Fk_Modulo, 0)) Then

            Else
                Dim dtoModulo As New DTOHabilitacoesDisciplinaProfij(row.Try(MatrizModular.Columns.Categoria), True, lCargasHorariaButtles, 0,
                        lUftsByModulo(row.Try(Of Integer)(MatrizModular.Columns.Fk_Modulo, 0)).First.Ufcd, row.Try(Of Integer)(MatrizModular.Columns.Fk_Modulo, 0), lAnos.Count)
                lDisciplinas.Add(dtoModulo)

            End If

        Next

        ' The Estágio entry gets 1 hour in every year rather than 0, so the zero-hours filter in
        ' the caller keeps it.
        Dim lCargaHorariaPratica As New Dictionary(Of Integer, DTOHabilitacoesAnos)
        Dim index2 As Integer = 1
        For Each ano In lAnos '{DTO}
            lCargaHorariaPratica(index2) = New DTOHabilitacoesAnos(0, ano, 1, "--", "--", False)
            index2 += 1
        Next


        ' Module flag True with id 0: SaveHabilitacoesALuno stores it as a module line with
        ' Fk_Modulo 0, and GetHabilitacoesGuardadas names module 0 "Estágio" when reading it back.
        Dim dtoDisciplinaPratica As New DTOHabilitacoesDisciplinaProfij("Prática", True, lCargaHorariaPratica, 0, "Estágio", 0, lAnos.Count)

        lDisciplinas.Add(dtoDisciplinaPratica)

        ' Habilitation id 0 and zero averages; the stored header is created only by
        ' SaveHabilitacoesALuno.
        Dim doHabilitacao As DTOHabilitacaoProfij = New DTOHabilitacaoProfij(0, idAluno, lDisciplinas, idCurso, 0, 0, 0, 0)

        doHabilitacao.ComponetesMedias = GetMediasComponetes(doHabilitacao.IDHabilitacao, lAnos)
        ' The dictionary is empty only when the level has no years, and then no per-year average
        ' can be set.
        If doHabilitacao.ComponetesMedias.Count = 0 Then Return doHabilitacao

        doHabilitacao.ComponetesMedias(1).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 1)
        If lAnos.Count > 1 Then doHabilitacao.ComponetesMedias(2).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 2)
        If lAnos.Count > 2 Then doHabilitacao.ComponetesMedias(3).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 3)

        doHabilitacao.ComponetesMedias(1).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 1)
        If lAnos.Count > 1 Then doHabilitacao.ComponetesMedias(2).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 2)
        If lAnos.Count > 2 Then doHabilitacao.ComponetesMedias(3).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 3)

        doHabilitacao.ComponetesMedias(1).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 1)
        If lAnos.Count > 1 Then doHabilitacao.ComponetesMedias(2).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 2)
        If lAnos.Count > 2 Then doHabilitacao.ComponetesMedias(3).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 3)

        Return doHabilitacao

    End Function
    ''' <summary>
    ''' Inserts or updates the habilitation header, its component averages and one line per entry
    ''' and year. Generated keys are written back into the DTO, so a second save of the same DTO
    ''' updates rows instead of inserting them.
    ''' </summary>
    Public Function SaveHabilitacoesALuno(dtos As DTOHabilitacaoProfij, idAluno As Integer) As DTOHabilitacaoProfij
        Dim lDoslinhaHabilitacaoDisciplina As New LinhaHabilitacaoDisciplinaCollection
        Dim lDoslinhaHabilitacaoModulo As New LinhaHabilitacaoModuloCollection
        '*HABILITACOES
        Dim objHabilitacoes As New HabilitacoesProfij(dtos.IDHabilitacao)
        ' The header is loaded by IDHabilitacao; with id 0 a new header is created on Save.
        objHabilitacoes.Fk_Aluno = dtos.IDAluno
        objHabilitacoes.Fk_Curso = dtos.IDCurso
        ' Zero averages are not assigned, so an uncomputed value never overwrites one already
        ' stored.
        If dtos.MediaAno1 <> 0 Then objHabilitacoes.MediaAno1 = dtos.MediaAno1
        If dtos.MediaAno2 <> 0 Then objHabilitacoes.MediaAno2 = dtos.MediaAno2
        If dtos.MediaFinal <> 0 Then objHabilitacoes.Media = dtos.MediaFinal
        If dtos.NotaPAF <> 0 Then objHabilitacoes.Paf = dtos.NotaPAF
        objHabilitacoes.Save()
        ' The new or existing key is copied back before the children are written, because every
        ' average and line below needs it as a foreign key.
        dtos.IDHabilitacao = objHabilitacoes.Pk_HabilitacoesProfij
        '*HABILITACOES MEDIAS
        For Each pairMedia In dtos.ComponetesMedias
            ' Averages built by GetMediasComponetes for a new habilitation have IDHabilitacao 0;
            ' they are attached to the header just saved.
            Dim dtoMedia = pairMedia.Value

            Dim objMedia As New MediaAnoComponenteProfij(dtoMedia.IDMediaComponete)
            objMedia.Fk_AnoEscolar = dtoMedia.IDAnoEscolar

            If dtoMedia.IDHabilitacao = 0 Then dtoMedia.IDHabilitacao = dtos.IDHabilitacao
            objMedia.Fk_HabilitacoesProfij = dtoMedia.IDHabilitacao

            If dtoMedia.MediaCientifica <> 0 Then objMedia.Cientifica = dtoMedia.MediaCientifica
            If dtoMedia.MediaSociocultural <> 0 Then objMedia.SocioCultural = dtoMedia.MediaSociocultural
            ' The Tecnológica average is stored in the Pratica column.
            If dtoMedia.MediaTecnologica <> 0 Then objMedia.Pratica = dtoMedia.MediaTecnologica

            ' Unchanged average rows are not rewritten, and zero component values are skipped as
            ' with the header.
            If (objMedia.IsDirty) Then objMedia.Save()
        Next

        '*LINHAS DISCIPLINAS E MODULOS
        For Each disciplina In dtos.Habilitacoes
            ' Each year goes to the module table or the discipline table according to the entry's
            ' EModulo flag.
            For Each ano In disciplina.DicAnosInfoHabilitacoes.Values
                If disciplina.EModulo Then
                    ' Inside a year DTO, IDHabilitacao holds the key of the line row, not the
                    ' habilitation key. Zero creates a new line.
                    Dim objLinhaModulo As New LinhaHabilitacaoModulo(ano.IDHabilitacao)
                    objLinhaModulo.Fk_HabilitacoesProfij = dtos.IDHabilitacao
                    objLinhaModulo.Fk_AnoEscolar = ano.IDAnoEscolar
                    objLinhaModulo.TipoComponente = disciplina.Componente
                    objLinhaModulo.Fk_Modulo = disciplina.IDDisciplina
                    objLinhaModulo.Nota = ano.Nota
                    objLinhaModulo.NotaDescricao = ano.NotaDescricao
                    objLinhaModulo.NotaPositiva = ano.NotaPositiva

                    objLinhaModulo.Save()
                    ' The generated line key is written back so the same year updates this row on
                    ' the next save.
                    ano.IDHabilitacao = objLinhaModulo.Pk_LinhaHabilitacaoModulo
                Else
                    Dim objLinhaDisciplina As New LinhaHabilitacaoDisciplina(ano.IDHabilitacao)
                    objLinhaDisciplina.Fk_HabilitacoesProfij = dtos.IDHabilitacao
                    objLinhaDisciplina.Fk_AnoEscolar = ano.IDAnoEscolar
                    objLinhaDisciplina.Fk_Disciplina = disciplina.IDDisciplina
                    objLinhaDisciplina.TipoComponente = disciplina.Componente
                    objLinhaDisciplina.Nota = ano.Nota
                    objLinhaDisciplina.NotaDescricao = ano.NotaDescricao
                    objLinhaDisciplina.NotaPositiva = ano.NotaPositiva
                    objLinhaDisciplina.Save()
                    ano.IDHabilitacao = objLinhaDisciplina.Pk_LinhaHabilitacaoDisciplina
                End If
            Next
        Next
        Return dtos
    End Function
    ''' <summary>
    ''' Builds the blank template for the student's most recent matching course, with an empty
    ''' module list so that every module of the course is eligible.
    ''' </summary>
    Public Function DaListaDisciplinasParaHabilitacoesProfijByIDAluno(idAluno As Integer) As DTOHabilitacaoProfij

        Dim idUltimoCursoMatriculado As Integer = GetUltimoCursoMatriculado(idAluno)

        Return DaListaDisciplinasParaHabilitacoesProfijByIDCurso(idUltimoCursoMatriculado, idAluno, New List(Of Integer))

    End Function
    ''' <summary>
    ''' Returns the course of the student's enrolment with the highest Pk_Matricula, limited to the
    ''' listed teaching levels. With no match the loop never returns, and the function ends with the
    ''' Integer default 0.
    ''' </summary>
    Public Function GetUltimoCursoMatriculado(idAluno As Integer) As Integer
        Dim qr As DataTable = DB.Select(MatrizCurricular.Columns.Fk_Curso).
                From(Matricula.Schema).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(Curso.Columns.Fk_NivelEnsino).In(18, 19, 20, 21).
                OrderDesc(Matricula.Columns.Pk_Matricula).
                ExecuteDataSet.Tables(0)

        ' Returns from inside the loop, so only the first row, which is the newest enrolment, is
        ' used.
        For Each row As DataRow In qr.Rows

            Return row.Try(Of Integer)(MatrizCurricular.Columns.Fk_Curso, 0)

        Next

    End Function

    ''' <summary>
    ''' Returns the teaching level of a course, or 0 when the course is not found, through the same
    ''' return-in-loop pattern.
    ''' </summary>
    Public Function GetIDNivelByIDCurso(idCurso As Integer) As Integer

        Dim qr As DataTable = DB.Select(Curso.Columns.Fk_NivelEnsino).From(Curso.Schema).Where(Curso.Columns.Pk_Curso).IsEqualTo(idCurso).ExecuteDataSet.Tables(0)

        For Each row As DataRow In qr.Rows

            Return row.Try(Of Integer)(Curso.Columns.Fk_NivelEnsino, 0)


        Next

    End Function
    ''' <summary>
    ''' Collects the year ids of a teaching level without duplicates. The order is whatever the
    ''' query returns, so callers sort the list before using it as positional keys.
    ''' </summary>
    Public Function GetListaIDsAnosNivel(idNivel As Integer) As List(Of Integer)
        Dim lIds As New List(Of Integer)
        Dim qr As DataTable = DALIDENT.DB.Select(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).
                From(DALIDENT.NomeAnoEscolar.Schema).
                Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).
                ExecuteDataSet.Tables(0)

        For Each row As DataRow In qr.Rows

            Dim idAno As Integer = row.Try(Of Integer)(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)

            ' Skips repeated ids, so a level listed twice still yields one slot per year.
            If Not lIds.Contains(idAno) Then lIds.Add(idAno)

        Next

        Return lIds
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row selected from the curriculum matrix
    ''' for this course and discipline.
    ''' </summary>
    Private Function DaMatrizCurricularPeloCursoEDisciplina(idCurso As Integer, idDisciplina As Integer) As Integer
        Return DB.Select.From(MatrizCurricular.Schema).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteScalar(Of Integer)
    End Function
    ''' <summary>
    ''' Hours for one matrix and year, widened from Integer to Double for the year DTO.
    ''' </summary>
    Private Function DaCargaHorariaPelaMatrizCurricularEAno(idMatrizCurricular As Integer, idAno As Integer) As Double
        Dim horas As Integer = DB.Select(DistribuicaoCurricular.Columns.CargaHoraria).From(DistribuicaoCurricular.Schema).Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatrizCurricular).And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteScalar(Of Integer)
        Return horas
    End Function
    ''' <summary>
    ''' Module counterpart of the curricular lookup, matched on the exact course id.
    ''' </summary>
    Private Function DaMatrizModularPeloCursoEModulo(idCurso As Integer, idModulo As Integer) As Integer
        Return DB.Select.From(MatrizModular.Schema).Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso).And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(idModulo).ExecuteScalar(Of Integer)
    End Function
    Private Function DaCargaHorariaPelaMatrizModularEAno(idMatrizModular As Integer, idAno As Integer) As Double
        Dim horas As Integer = DB.Select(DistribuicaoModular.Columns.CargaHoraria).From(DistribuicaoModular.Schema).Where(DistribuicaoModular.Columns.Fk_MatrizModular).IsEqualTo(idMatrizModular).And(DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(idAno).ExecuteScalar(Of Integer)
        Return horas
    End Function

    ''' <summary>
    ''' Rebuilds the stored habilitation of a student for one course, with hours taken from the
    ''' course's current matrices. It returns Nothing when no discipline line is stored, because the
    ''' habilitation ids are collected from the discipline-line query only.
    ''' </summary>
    Public Function GetHabilitacoesGuardadas(idAluno As Integer, idCurso As Integer) As DTOHabilitacaoProfij

        Dim idNivel As Integer = GetIDNivelByIDCurso(idCurso)
        Dim lAnos As List(Of Integer) = GetListaIDsAnosNivel(idNivel)
        lAnos.Sort()
        Dim utilsServ As New EnsinoBasico.UtilService
        ' Unlike the template builder, module names here come from the modules of this exact
        ' course id, not the whole internal-code family.
        Dim lIdModulos As List(Of Integer) = DB.Select(MatrizModular.Columns.Fk_Modulo).From(MatrizModular.Schema).Where(MatrizModular.Columns.Fk_Curso).IsEqualTo(idCurso).OrderAsc(MatrizModular.Columns.Ordem).ExecuteDataSet.Tables(0).Distinct(MatrizModular.Columns.Fk_Modulo)
        Dim col As DALMISI.Cursos_UfcdCollection = DALMISI.DB.Select().From(DALMISI.Cursos_Ufcd.Schema).Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd).In(lIdModulos).ExecuteAsCollection(Of DALMISI.Cursos_UfcdCollection)()
        Dim lUftsByModulo = col.ToLookup(Function(c) c.Pk_Curso_Ufcd)

        ' One row per stored discipline line, carrying the header's averages; the inner join drops
        ' any line whose discipline row is missing.
        Dim dtHabilitacao As DataTable = DB.Select(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij, LinhaHabilitacaoDisciplina.Columns.Pk_LinhaHabilitacaoDisciplina, HabilitacoesProfij.Columns.Paf, HabilitacoesProfij.Columns.MediaAno1, HabilitacoesProfij.Columns.MediaAno2, HabilitacoesProfij.Columns.Media, LinhaHabilitacaoDisciplina.Columns.Nota, LinhaHabilitacaoDisciplina.Columns.NotaDescricao, LinhaHabilitacaoDisciplina.Columns.NotaPositiva, HabilitacoesProfij.Columns.Fk_Curso, HabilitacoesProfij.Columns.NumeroAnos, LinhaHabilitacaoDisciplina.Columns.Fk_Disciplina, LinhaHabilitacaoDisciplina.Columns.Fk_AnoEscolar, Disciplina.Columns.NomeExtenso, LinhaHabilitacaoDisciplina.Columns.Fk_AvaliacaoQuantitativaQualitativa, LinhaHabilitacaoDisciplina.Columns.TipoComponente).
               From(HabilitacoesProfij.Schema).
               InnerJoin(LinhaHabilitacaoDisciplina.Fk_HabilitacoesProfijColumn, HabilitacoesProfij.Pk_HabilitacoesProfijColumn).
               InnerJoin(Disciplina.Pk_DisciplinaColumn, LinhaHabilitacaoDisciplina.Fk_DisciplinaColumn).
               Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(idAluno).
               And(HabilitacoesProfij.Columns.Fk_Curso).IsEqualTo(idCurso).
               ExecuteDataSet.Tables(0)
        dtHabilitacao.UnNullify()

        Dim dtHabilitacaoModulos As DataTable = DB.Select(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij,
                LinhaHabilitacaoModulo.Columns.Pk_LinhaHabilitacaoModulo, HabilitacoesProfij.Columns.Fk_Curso, HabilitacoesProfij.Columns.NumeroAnos,
                LinhaHabilitacaoModulo.Columns.Fk_Modulo, LinhaHabilitacaoModulo.Columns.Fk_AnoEscolar,
                LinhaHabilitacaoModulo.Columns.Nota, LinhaHabilitacaoModulo.Columns.NotaDescricao, LinhaHabilitacaoModulo.Columns.NotaPositiva,
                LinhaHabilitacaoModulo.Columns.Fk_AvaliacaoQuantitativaQualitativa, LinhaHabilitacaoModulo.Columns.TipoComponente).
            From(HabilitacoesProfij.Schema).
            InnerJoin(LinhaHabilitacaoModulo.Fk_HabilitacoesProfijColumn, HabilitacoesProfij.Pk_HabilitacoesProfijColumn).
            Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesProfij.Columns.Fk_Curso).IsEqualTo(idCurso).
            ExecuteDataSet.Tables(0)

        Dim lDisciplinasHabilitacoesProfij As New List(Of DTOHabilitacoesDisciplinaProfij)
        Dim lDoModulosProfij As New List(Of DTOHabilitacoesDisciplinaProfij)

        ' Distinct ids drive the grouping: one DTO per discipline and one per module, each with
        ' its stored years.
        Dim lIdDisciplinas = dtHabilitacao.Distinct(LinhaHabilitacaoDisciplina.Columns.Fk_Disciplina)
        Dim listaModulos = dtHabilitacaoModulos.Distinct(LinhaHabilitacaoModulo.Columns.Fk_Modulo)
        ' Loops over habilitation ids but returns inside the first pass, so at most one
        ' habilitation is built.
        Dim lIdHabilitacoesProfij = dtHabilitacao.Distinct(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij)

        Dim mediaAno1 As Double = 0
        Dim mediaAno2 As Double = 0
        Dim media As Double = 0
        Dim mediaPaf As Double = 0

        For Each idHab In lIdHabilitacoesProfij

            '*DISCIPLINAS PROFIL*

            Dim notasByAno As New Dictionary(Of String, Double)
            For Each idDisciplina In lIdDisciplinas

                ' Disciplina 
                Dim idMatrizCurricular As Integer = DaMatrizCurricularPeloCursoEDisciplina(idCurso, idDisciplina)
                ' Rows are filtered by discipline only, and positions 1..n follow the returned row
                ' order rather than year order, so matching elsewhere has to use IDAnoEscolar.
                Dim rowsLinhasHabilitacoes As DataRow() = dtHabilitacao.Select(LinhaHabilitacaoDisciplina.Columns.Fk_Disciplina & " = " & idDisciplina)
                '----------------------

                ' Anos da Disciplina 
                Dim indexAno As Integer = 1
                Dim dictAnosInfoHabilitacoes As New Dictionary(Of Integer, DTOHabilitacoesAnos)
                Dim Componente As String = ""
                Dim DisciNome As String = ""

                ' Year positions are built only from stored rows, so an entry has as many years as
                ' it has stored lines.
                For Each rowLinhaGuardada In rowsLinhasHabilitacoes

                    ' Header averages repeat on every row; the values from the last row read are
                    ' the ones passed to the DTO.
                    mediaAno1 = rowLinhaGuardada(HabilitacoesProfij.Columns.MediaAno1)
                    mediaAno2 = rowLinhaGuardada(HabilitacoesProfij.Columns.MediaAno2)
                    media = rowLinhaGuardada(HabilitacoesProfij.Columns.Media)
                    mediaPaf = rowLinhaGuardada(HabilitacoesProfij.Columns.Paf)

                    Dim idHabilitacaoDisciplina As Integer = rowLinhaGuardada.Try(LinhaHabilitacaoDisciplina.Columns.Pk_LinhaHabilitacaoDisciplina, 0)
                    Dim idAnoEscolar As Integer = rowLinhaGuardada.Try(LinhaHabilitacaoDisciplina.Columns.Fk_AnoEscolar, 0)
                    Componente = rowLinhaGuardada.Try(LinhaHabilitacaoDisciplina.Columns.TipoComponente)
                    DisciNome = rowLinhaGuardada.Try(Disciplina.Columns.NomeExtenso)
                    Dim nota As String = rowLinhaGuardada.Try(Of String)(LinhaHabilitacaoDisciplina.Columns.Nota, "")
                    Dim notaDescricao As String = rowLinhaGuardada.Try(Of String)(LinhaHabilitacaoDisciplina.Columns.NotaDescricao, "")
                    Dim NotaPositiva As Boolean = rowLinhaGuardada.Try(Of Boolean)(LinhaHabilitacaoDisciplina.Columns.NotaPositiva, False)
                    ' The line key goes into IDHabilitacao, so a save after synchronisation
                    ' updates these exact rows.
                    dictAnosInfoHabilitacoes(indexAno) = New DTOHabilitacoesAnos(idHabilitacaoDisciplina, idAnoEscolar, DaCargaHorariaPelaMatrizCurricularEAno(idMatrizCurricular, idAnoEscolar), nota, notaDescricao, NotaPositiva)

                    indexAno += 1
                Next
                '----------------------

                Dim dtoDisciplina As New DTOHabilitacoesDisciplinaProfij(Componente, False, dictAnosInfoHabilitacoes, idAluno, DisciNome, idDisciplina, dictAnosInfoHabilitacoes.Count)

                lDisciplinasHabilitacoesProfij.Add(dtoDisciplina)

            Next

            '*Modulos*

            For Each idModulo In listaModulos

                ' Modulo 
                Dim componente As String = ""

                ' Module lines are grouped the same way, with hours from the course's module
                ' matrix.
                Dim idMatrizModular As Integer = DaMatrizModularPeloCursoEModulo(idCurso, idModulo)
                Dim rowsLinhasHabilitacoesModulos As DataRow() = dtHabilitacaoModulos.Select(LinhaHabilitacaoModulo.Columns.Fk_Modulo & " = " & idModulo)
                '----------------------

                ' Anos do Modulo
                Dim indexAno As Integer = 1
                Dim dictAnosInfoHabilitacoes As New Dictionary(Of Integer, DTOHabilitacoesAnos)

                For Each rowLinhaGuardada In rowsLinhasHabilitacoesModulos

                    Dim idHabilitacaoModulo As Integer = rowLinhaGuardada.Try(LinhaHabilitacaoModulo.Columns.Pk_LinhaHabilitacaoModulo, 0)
                    Dim idAnoEscolar As Integer = rowLinhaGuardada.Try(LinhaHabilitacaoModulo.Columns.Fk_AnoEscolar, 0)
                    Dim nota As String = rowLinhaGuardada.Try(Of String)(LinhaHabilitacaoModulo.Columns.Nota, "")
                    Dim notaDescricao As String = rowLinhaGuardada.Try(Of String)(LinhaHabilitacaoModulo.Columns.NotaDescricao, "")
                    Dim NotaPositiva As Boolean = rowLinhaGuardada.Try(Of Boolean)(LinhaHabilitacaoModulo.Columns.NotaPositiva, False)
                    componente = rowLinhaGuardada.Try(LinhaHabilitacaoModulo.Columns.TipoComponente)

                    dictAnosInfoHabilitacoes(indexAno) = New DTOHabilitacoesAnos(idHabilitacaoModulo, idAnoEscolar, DaCargaHorariaPelaMatrizModularEAno(idMatrizModular, idAnoEscolar), nota, notaDescricao, NotaPositiva)
                    indexAno += 1
                Next
                '----------------------

                Dim areaModulo = ""
                ' Indexing an ILookup with a missing key gives an empty sequence, so a module
                ' without a Cursos_Ufcd entry keeps an empty name.
                If lUftsByModulo(idModulo).Count > 0 Then areaModulo = lUftsByModulo(idModulo).First.Ufcd
                ' Module id 0 is the Estágio line written by SaveHabilitacoesALuno.
                Dim dtoModulo As New DTOHabilitacoesDisciplinaProfij(componente, True, dictAnosInfoHabilitacoes, idAluno, If(idModulo = 0, "Estágio", areaModulo), idModulo, dictAnosInfoHabilitacoes.Count)

                lDisciplinasHabilitacoesProfij.Add(dtoModulo)
            Next
            '*ORGANIZAçÃO DO DTO*
            Dim doHabilitacao As DTOHabilitacaoProfij = New DTOHabilitacaoProfij(idHab, idAluno, lDisciplinasHabilitacoesProfij, idCurso, media, mediaAno1, mediaAno2, mediaPaf)

            ' Stored averages are kept. Only components still at 0 are recomputed with
            ' GetMediaAno, for positions that exist given the number of years.
            doHabilitacao.ComponetesMedias = GetMediasComponetes(idHab, lAnos)

            If doHabilitacao.ComponetesMedias(1).MediaCientifica = 0 Then doHabilitacao.ComponetesMedias(1).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 1)
            If lAnos.Count > 1 AndAlso doHabilitacao.ComponetesMedias(2).MediaCientifica = 0 Then doHabilitacao.ComponetesMedias(2).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 2)
            If lAnos.Count > 2 AndAlso doHabilitacao.ComponetesMedias(3).MediaCientifica = 0 Then doHabilitacao.ComponetesMedias(3).MediaCientifica = doHabilitacao.GetMediaAno("Cientifica", 3)

            If doHabilitacao.ComponetesMedias(1).MediaSociocultural = 0 Then doHabilitacao.ComponetesMedias(1).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 1)
            If lAnos.Count > 1 AndAlso doHabilitacao.ComponetesMedias(2).MediaSociocultural = 0 Then doHabilitacao.ComponetesMedias(2).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 2)
            If lAnos.Count > 2 AndAlso doHabilitacao.ComponetesMedias(3).MediaSociocultural = 0 Then doHabilitacao.ComponetesMedias(3).MediaSociocultural = doHabilitacao.GetMediaAno("Sociocultural", 3)

            If doHabilitacao.ComponetesMedias(1).MediaTecnologica = 0 Then doHabilitacao.ComponetesMedias(1).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 1)
            If lAnos.Count > 1 AndAlso doHabilitacao.ComponetesMedias(2).MediaTecnologica = 0 Then doHabilitacao.ComponetesMedias(2).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 2)
            If lAnos.Count > 2 AndAlso doHabilitacao.ComponetesMedias(3).MediaTecnologica = 0 Then doHabilitacao.ComponetesMedias(3).MediaTecnologica = doHabilitacao.GetMediaAno("Tecnológica", 3)
            Return doHabilitacao
        Next
        ' Reached only when no habilitation id was found.
        Return Nothing
    End Function
    Public Function ExisteHabilitacaoCursoAluno(idAluno As Integer, idCurso As Integer) As Boolean
        Return DB.Select.From(HabilitacoesProfij.Schema).Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesProfij.Columns.Fk_Curso).IsEqualTo(idCurso).ExecuteScalar(Of Boolean)()
    End Function
    ''' <summary>
    ''' Returns per-year component averages keyed 1..n. With no stored rows, it returns one zeroed
    ''' DTO with id 0 for each year in list order, so saving inserts them.
    ''' </summary>
    Public Function GetMediasComponetes(idHabilitacao As Integer, lAnos As List(Of Integer)) As Dictionary(Of Integer, DTOMediasAnoComponete)
        Dim lDtoMedias As New Dictionary(Of Integer, DTOMediasAnoComponete)
        Dim dt As DataTable = DB.Select(MediaAnoComponenteProfij.Columns.Pk_MediaAnoComponenteProfij, MediaAnoComponenteProfij.Columns.Fk_AnoEscolar, MediaAnoComponenteProfij.Columns.Fk_HabilitacoesProfij, MediaAnoComponenteProfij.Columns.SocioCultural, MediaAnoComponenteProfij.Columns.Pratica, MediaAnoComponenteProfij.Columns.Cientifica).
            From(MediaAnoComponenteProfij.Schema).
            Where(MediaAnoComponenteProfij.Columns.Fk_HabilitacoesProfij).IsEqualTo(idHabilitacao).
            And(MediaAnoComponenteProfij.Columns.Fk_AnoEscolar).In(lAnos).
            OrderAsc(MediaAnoComponenteProfij.Columns.Fk_AnoEscolar).
            ExecuteDataSet.Tables(0)
        dt.UnNullify()
        ' With lAnos holding 4, 5, 6 and nothing stored, keys 1, 2 and 3 map to years 4, 5 and 6,
        ' all averages 0.
        If dt.Rows.Count = 0 Then
            Dim index As Integer = 1
            For Each idAno In lAnos
                lDtoMedias(index) = New DTOMediasAnoComponete(0, idHabilitacao, idAno, 0, 0, 0)
                index += 1
            Next
        Else
            ' With stored rows, keys follow row order, sorted by year id. If only years 4 and 6
            ' are stored, key 1 is year 4, key 2 is year 6 and there is no key 3.
            Dim index As Integer = 1
            For Each row As DataRow In dt.Rows

                Dim Pk_MediaAnoComponenteProfij As Integer = row.Try(MediaAnoComponenteProfij.Columns.Pk_MediaAnoComponenteProfij, 0)
                Dim Fk_HabilitacoesProfij As Integer = row.Try(MediaAnoComponenteProfij.Columns.Fk_HabilitacoesProfij, 0)
                Dim Fk_AnoEscolar As Integer = row.Try(MediaAnoComponenteProfij.Columns.Fk_AnoEscolar, 0)
                Dim SocioCultural As Double = row.Try(Of Double)(MediaAnoComponenteProfij.Columns.SocioCultural, 0)
                Dim Cientifica As Double = row.Try(Of Double)(MediaAnoComponenteProfij.Columns.Cientifica, 0)
                Dim Pratica As Double = row.Try(Of Double)(MediaAnoComponenteProfij.Columns.Pratica, 0)

                lDtoMedias(index) = New DTOMediasAnoComponete(Pk_MediaAnoComponenteProfij, idHabilitacao, Fk_AnoEscolar, SocioCultural, Cientifica, Pratica)


                index += 1
            Next
        End If


        Return lDtoMedias
    End Function
    ''' <summary>
    ''' Lists the courses for which the student has a stored habilitation, newest first, keyed by
    ''' course id.
    ''' </summary>
    Public Function DaListaDeCursosDoPercursoDoAluno(fkAluno As Integer) As Dictionary(Of Integer, String)
        Dim lCursos As New Dictionary(Of Integer, String)
        Dim dt As DataTable = DB.Select(Curso.Columns.Pk_Curso, Curso.Columns.Nome).
            From(HabilitacoesProfij.Schema).
            InnerJoin(Curso.Pk_CursoColumn, HabilitacoesProfij.Fk_CursoColumn).
            Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(fkAluno).
            OrderDesc(HabilitacoesProfij.CreatedOnColumn.QualifiedName).
            ExecuteDataSet.Tables(0)

        ' A course with several habilitations yields a single entry, because the indexer
        ' overwrites the name instead of adding a duplicate key.
        For Each row As DataRow In dt.Rows
            Dim idCurso As Integer = row.Try(Curso.Columns.Pk_Curso, 0)
            lCursos(idCurso) = row.Try(Curso.Columns.Nome)
        Next
        Return lCursos
    End Function
    ''' <summary>
    ''' Deletes the student's habilitation for a course together with its discipline lines, module
    ''' lines and component averages.
    ''' </summary>
    Public Sub DeleteHabilitacao(idAluno As Integer, idCurso As Integer)
        Dim idHab As Integer = DB.Select(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij).
            From(HabilitacoesProfij.Schema).
            Where(HabilitacoesProfij.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(HabilitacoesProfij.Columns.Fk_Curso).IsEqualTo(idCurso).
            ExecuteScalar(Of Integer)
        ' ExecuteScalar gives the key of the first match; 0 means none, and nothing is deleted.
        If (idHab = 0) Then Exit Sub

        ' The child rows are removed before the header that they reference by
        ' Fk_HabilitacoesProfij.
        LinhaHabilitacaoDisciplina.Delete(LinhaHabilitacaoDisciplina.Columns.Fk_HabilitacoesProfij, idHab)
        LinhaHabilitacaoModulo.Delete(LinhaHabilitacaoModulo.Columns.Fk_HabilitacoesProfij, idHab)
        MediaAnoComponenteProfij.Delete(MediaAnoComponenteProfij.Columns.Fk_HabilitacoesProfij, idHab)
        HabilitacoesProfij.Delete(idHab)

    End Sub
    ''' <summary>
    ''' Inserts one discipline line for a habilitation and year. Grade fields are left unset and the
    ''' component comes from the caller's dictionary value.
    ''' </summary>
    Private Sub SaveHabilitacaoDsciplina(idDisciplina As Integer, idAnoEscolar As Integer, idHabilitacao As Integer, componente As String)
        Dim obj As New LinhaHabilitacaoDisciplina(0)
        obj.Fk_Disciplina = idDisciplina
        obj.Fk_AnoEscolar = idAnoEscolar
        obj.Fk_HabilitacoesProfij = idHabilitacao
        obj.TipoComponente = componente
        ' The object is built from key 0, and the save runs only when it reports IsNew.
        If obj.IsNew Then obj.Save()
    End Sub
End Class
End Namespace
