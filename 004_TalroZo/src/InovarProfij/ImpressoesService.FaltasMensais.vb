' Builds the data tables for two printouts: a per-class monthly absence map, and the behaviour
' records of one enrolment. The absence map makes one row per student of the class, then four
' cells (FJ, FI, FM, FD) for each subject and then for each module. Absence counts fill those
' cells only when both the enrolment and the subject or module line are active; otherwise the
' cells get "--" or the enrolment's status abbreviation. The behaviour printout builds a subjects
' table and a modules table with the same six columns, then merges them into one.
Imports Telerik.Reporting.Processing
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Web.HttpContext
Imports MilaLia.Avaliacoes
Imports MilaLia.Auxilio
Imports TalroZo.DALDTOs
Imports i9.Services
Imports MilaLia.Utilizadores
Imports MilaLia.Core.Web
Imports MilaLia.Notificacoes
Imports galnevex.endpoint.api

Namespace InovarProfij
Partial Public Class ImpressoesService

#Region "Mapas de faltas Mensal EB077"
    ''' <summary>
    ''' Returns a dictionary with a single entry: the sorted absence table as key, and as value the
    ''' header labels for the column groups. The caller pairs label n with the columns FJn, FIn, FMn
    ''' and FDn. Subjects come first, then modules, in the order of the lists passed in.
    ''' </summary>
    Public Function ImprimirMapaEB077FaltasProfij(ByVal lDiscp As List(Of DTODisciplina), ByVal lModulos As List(Of DTODisciplina), ByVal pkTurma As Integer, ByVal ordemAlfabetica As Boolean, ByVal dataInicio As Date, ByVal datatermo As Date) As Dictionary(Of DataTable, List(Of String))
        Dim serviceFaltas As New EnsinoBasico.FaltasServiceNovoLayout()
        Dim serviceNL As New EnsinoBasico.MatriculasNovoLayoutService()
        Dim serviceMatriculas As New MatriculasService()
        Dim serviceTurmas As New EnsinoBasico.TurmaServiceNovoLayout()
        Dim serviceFaltasAntigoLayout As New FaltasService

        Dim dtReturn As New DataTable()
        ' Subject Sigla values are added before module NomeReduzido values, which is the same
        ' order in which each student row appends its cell groups, so the labels line up with the
        ' columns.
        Dim lHeader As New List(Of String)

        For Each disc In lDiscp
            lHeader.Add(disc.Sigla)
        Next
        For Each mod1 In lModulos
            lHeader.Add(mod1.NomeReduzido)
        Next

        ' Each subject and each module gets one numbered group of four columns.
        Dim nDisciplinas As Integer = lDiscp.Count + lModulos.Count

        'coluna numero de Ordem e de número de Processo
        dtReturn.Columns.Add("Num_Ordem", GetType(String))
        dtReturn.Columns.Add("Nome", GetType(String))
        dtReturn.Columns.Add("Num_Processo", GetType(String))


        ' For example, 2 subjects and 1 module give nDisciplinas = 3 and 3 + 3 × 4 = 15 columns.
        ' The cells are filled in this same FJ, FI, FM, FD order.
        For i = 1 To nDisciplinas
            dtReturn.Columns.Add("FJ" & i, GetType(String))  'Faltas justificadas
            dtReturn.Columns.Add("FI" & i, GetType(String))  'Faltas Injustificadas
            dtReturn.Columns.Add("FM" & i, GetType(String))  'Faltas Injustificadas Motivo Medico
            dtReturn.Columns.Add("FD" & i, GetType(String))  'Faltas disciplinares
        Next
        dtReturn.AcceptChanges()

        ' The students of the class drive the rows. Their enrolment ids feed all the status and
        ' absence lookups below.
        Dim lAlunosTurma As List(Of DTOAlunoDaTurmaEDisciplina) = (New EnsinoBasico.TurmaServiceNovoLayout()).DaListaAlunosTurma(pkTurma, False)

        Dim lpkDisc As List(Of Integer) = lDiscp.Select(Function(x) x.Pk_Disciplina).ToList()
        Dim lpkMOd As List(Of Integer) = lModulos.Select(Function(x) x.Pk_Disciplina).ToList()
        Dim lpkMat As List(Of Integer) = lAlunosTurma.Select(Function(x) x.FK_Matricula).ToList()

        Dim service As New EnsinoBasico.MatriculasNovoLayoutService
        ' Enrolment statuses and subject-line statuses are fetched once for every enrolment, then
        ' looked up in memory inside the loops with Find.
        Dim listSitMatDisc As List(Of EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaMatricula) = service.DaListaSituacaoDaMatricula(lpkMat)
        Dim listSitMatDisciplinas As List(Of EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaLinhaMatricula) = service.DaListaSituacoesLinhaMatricula(lpkMat, lpkDisc, False)
        ' Module statuses are keyed "enrolment#module". Each value list holds the status id at
        ' index 0, a date string at index 1 and the status text at index 2.
        Dim listSitMatModulos As Dictionary(Of String, List(Of String)) = New MatriculasService().DaListaSituacoesLinhaMatriculaMoludo(lpkMat, lpkMOd)

        Dim serviceUtil As New GLOBAL_.UtilService

        For Each alunoTurma In lAlunosTurma
            Dim lrowAluno As New List(Of String)
            ' The Num_Ordem column receives the enrolment id, and this is the column the table is
            ' sorted on unless alphabetical order is requested.
            lrowAluno.Add(alunoTurma.FK_Matricula.ToString())
            lrowAluno.Add(alunoTurma.NomeAluno)
            lrowAluno.Add(alunoTurma.Processo.ToString())

            'vão buscar as faltas de cada disciplina
            For Each disc In lDiscp

                ' The absence query is run for this student once per subject, and each time it
                ' covers every subject id in lpkDisc. The per-subject split is done afterwards
                ' with DataTable.Select.
                Dim dtFaltasAluno As DataTable = (New FaltasService()).DaListaNumeroFaltas(New List(Of Integer)({alunoTurma.FK_Matricula}), dataInicio, datatermo, lpkDisc, False)

                'Obtem a situação da matrícula onde insere as faltas e a situação da disciplina(face à matricula)onde não há public correspondência
                'com a(s) disciplina(s) onde se registaram faltas
                Dim SituacaoMatricula As EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaMatricula = listSitMatDisc.Find(Function(x) x.IdMatricula = alunoTurma.FK_Matricula)
                ' The subject line is matched on both subject id and enrolment id, because the
                ' list holds lines for every student of the class.
                Dim SituacaoDisc As EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaLinhaMatricula = listSitMatDisciplinas.Find(Function(x) x.IdDisciplina = disc.Pk_Disciplina AndAlso x.IdMatricula = alunoTurma.FK_Matricula)
                ' When the enrolment has no status, the four cells for this subject show "--".
                If SituacaoMatricula Is Nothing Then
                    lrowAluno.AddRange({"--", "--", "--", "--"})
                Else
                    ' When the enrolment has no line for this subject, its four cells show "--".
                    If SituacaoDisc Is Nothing Then
                        lrowAluno.AddRange({"--", "--", "--", "--"})
                        Continue For
                    End If

                    'caso a matrícula esteja ativa e a disciplina também esteja ativa, pode-se inserir as faltas, caso contrário inserem-se as situações
                    Dim idDiscAtuaDocenteTurma As Integer = disc.Pk_Disciplina
                    ' Counts are shown only when the enrolment status is 1 and the subject line
                    ' status is anything but 5. The Else branch covers every other combination.
                    If (SituacaoDisc.IdSituacao <> 5 AndAlso SituacaoMatricula.IdSituacao = 1) Then
                        Dim dictFaltas As New Dictionary(Of Integer, Integer)

                        ' The filter also requires the subject's option group, so absences
                        ' recorded for the same subject under a different group are not counted
                        ' here.
                        Dim dcr As String = "Fk_Disciplina = " & disc.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disc.Fk_GrupoOpcaoDisciplinar
                        ' Each Select returns the rows of one absence type, and their Faltas
                        ' values are added up through the Try extension. When no row matches, the
                        ' sum is 0.
                        dictFaltas(1) = dtFaltasAluno.Select(dcr & " AND Fk_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(2) = dtFaltasAluno.Select(dcr & " AND Fk_TipoFalta = 2").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(3) = dtFaltasAluno.Select(dcr & " AND Fk_TipoFalta = 3").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(4) = dtFaltasAluno.Select(dcr & " AND Fk_TipoFalta = 4").Sum(Function(x) x.Try("Faltas", 0))
                        ' Types are 1 FI, 2 FM, 3 FD and 4 FJ, so the cells take types 4, 1, 2 and 3.
                        ' Disciplinary absences also count as unjustified: 2 of type 1 and 1 of
                        ' type 3 show 3 in the FI cell and 1 in the FD cell.
                        dictFaltas(1) += dictFaltas(3)
                        Dim faltasJ As Integer = dictFaltas(1)
                        Dim faltasI As Integer = dictFaltas(2)
                        Dim faltasM As Integer = dictFaltas(3)
                        Dim faltasD As Integer = dictFaltas(4)
                        ' The cells are written in column order. The FJ cell gets type 4, FI gets
                        ' types 1+3, FM gets type 2 and FD gets type 3. A zero count prints as
                        ' "--".
                        lrowAluno.Add(If(faltasD = 0, "--", faltasD.ToString()))
                        lrowAluno.Add(If(faltasJ = 0, "--", faltasJ.ToString()))
                        lrowAluno.Add(If(faltasI = 0, "--", faltasI.ToString()))

                        lrowAluno.Add(If(faltasM = 0, "--", faltasM.ToString()))
                    Else
                        ' If the enrolment is not active, all four cells show its status
                        ' abbreviation. If the enrolment is active but the subject line has status
                        ' 5, all four show "--".
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                    End If
                End If
            Next

            'obter as faltas para os modulos
            Dim dtFaltasAluno__ As DataTable = serviceFaltasAntigoLayout.DaListaNumeroFaltasModuloEB077(New List(Of Integer)({alunoTurma.FK_Matricula}), dataInicio, datatermo, lpkMOd)

            ' Module absences come from the single per-student query made just before this loop,
            ' using the module-specific service method with all module ids.
            For Each modulo In lModulos


                'Obtem a situação da matrícula onde insere as faltas e a situação da disciplina(face à matricula)onde não há public correspondência
                'com a(s) disciplina(s) onde se registaram faltas


                Dim SituacaoMatricula As EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaMatricula = listSitMatDisc.Find(Function(x) x.IdMatricula = alunoTurma.FK_Matricula)
                If SituacaoMatricula Is Nothing Then
                    lrowAluno.AddRange({"--", "--", "--", "--"})
                Else
                    ' The line status starts at 5. A module with no entry in the status dictionary
                    ' therefore falls into the Else branch and never shows counts.
                    Dim SituacaoDisc As New EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaLinhaMatricula() With {.IdDisciplina = modulo.Pk_Disciplina, .IdMatricula = alunoTurma.FK_Matricula, .IdSituacao = 5}
                    ' For example, enrolment 812 and module 37 give the key "812#37". The
                    ' separator keeps pairs such as 81/237 and 812/37 apart.
                    Dim chave As String = alunoTurma.FK_Matricula & "#" & modulo.Pk_Disciplina
                    If listSitMatModulos.ContainsKey(chave) Then
                        Dim lValues As List(Of String) = listSitMatModulos(chave)
                        SituacaoDisc.IdSituacao = CInt(lValues(0))
                        ' A date string that IsDate cannot parse becomes 1 January 1900 instead of
                        ' throwing in CDate. CInt on index 0 still throws if the status id is not
                        ' numeric.
                        SituacaoDisc.DataSituacao = If(IsDate(lValues(1)), CDate(lValues(1)), New Date(1900, 1, 1))
                        SituacaoDisc.Situacao = lValues(2)
                    End If

                    'caso a matrícula esteja ativa e a disciplina também esteja ativa, pode-se inserir as faltas, caso contrário inserem-se as situações
                    Dim idDiscAtuaDocenteTurma As Integer = modulo.Pk_Disciplina
                    If (SituacaoDisc.IdSituacao <> 5 AndAlso SituacaoMatricula.IdSituacao = 1) Then
                        Dim dictFaltas As New Dictionary(Of Integer, Integer)
                        ' Unlike subjects, modules are filtered by id alone, with no option-group
                        ' condition.
                        Dim dcr As String = "Fk_Disciplina = " & idDiscAtuaDocenteTurma

                        dictFaltas(1) = dtFaltasAluno__.Select(dcr & " AND Fk_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(2) = dtFaltasAluno__.Select(dcr & " AND Fk_TipoFalta = 2").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(3) = dtFaltasAluno__.Select(dcr & " AND Fk_TipoFalta = 3").Sum(Function(x) x.Try("Faltas", 0))
                        dictFaltas(4) = dtFaltasAluno__.Select(dcr & " AND Fk_TipoFalta = 4").Sum(Function(x) x.Try("Faltas", 0))
                        ' Disciplinary absences also count as unjustified here, as they do for
                        ' subjects.
                        dictFaltas(1) += dictFaltas(3)
                        Dim faltasJ As Integer = dictFaltas(1)
                        Dim faltasI As Integer = dictFaltas(2)
                        Dim faltasM As Integer = dictFaltas(3)
                        Dim faltasD As Integer = dictFaltas(4)
                        ' Same cell order and type mapping as the subject branch: type 4 goes to
                        ' FJ, types 1+3 to FI, type 2 to FM and type 3 to FD.
                        lrowAluno.Add(If(faltasD = 0, "--", faltasD.ToString()))
                        lrowAluno.Add(If(faltasJ = 0, "--", faltasJ.ToString()))
                        lrowAluno.Add(If(faltasI = 0, "--", faltasI.ToString()))
                        lrowAluno.Add(If(faltasM = 0, "--", faltasM.ToString()))
                    Else
                        ' The status abbreviation appears only when the enrolment itself is
                        ' inactive. Otherwise "--" is shown.
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                        lrowAluno.Add(If(SituacaoMatricula.IdSituacao <> 1, SituacaoMatricula.AbreviaturaSituacao, "--"))
                    End If
                End If
            Next
            ' Every branch above appends exactly four values per subject or module. The array
            ' therefore has 3 + 4 × nDisciplinas items, matching the column count that Rows.Add
            ' expects. Any branch that appended a different number would shift or break the row.
            dtReturn.Rows.Add(lrowAluno.ToArray())
        Next
        dtReturn.AcceptChanges()

        ' By default rows are ordered on Num_Ordem, which holds the enrolment id. With
        ' ordemAlfabetica they are ordered by student name instead.
        Dim orderBy As String = "Num_Ordem"
        If ordemAlfabetica Then
            orderBy = "Nome"
        End If

        Dim ret As New Dictionary(Of DataTable, List(Of String))
        ' The sort is delegated to SortDT. The returned dictionary holds only this one table,
        ' paired with its header list.
        ret.Add(GLOBAL_.UtilService.SortDT(Of Integer)(dtReturn, orderBy, True), lHeader)

        Return ret
    End Function

    ''' <summary>
    ''' Collects the subject behaviour records of one enrolment within the date range into a
    ''' six-column table. ImprimirComportamentoAluno merges this table with the module one.
    ''' </summary>
    Private Function ImprimirComportamentoAlunoDisciplinas(ByVal pkMatricula As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As DataTable


        ' The column names and types must stay identical to those in
        ' ImprimirComportamentoAlunoModulos, so that Merge appends rows without adding new
        ' columns.
        Dim dtComportamentoAlunoDisciplinas As New DataTable()

        dtComportamentoAlunoDisciplinas.Columns.Add("Aluno", GetType(String))
        dtComportamentoAlunoDisciplinas.Columns.Add("Data", GetType(Date))
        dtComportamentoAlunoDisciplinas.Columns.Add("Docente", GetType(String))
        dtComportamentoAlunoDisciplinas.Columns.Add("Disciplina", GetType(String))
        dtComportamentoAlunoDisciplinas.Columns.Add("TextoComportamento", GetType(String))
        dtComportamentoAlunoDisciplinas.Columns.Add("NumProcesso", GetType(Integer))
        dtComportamentoAlunoDisciplinas.AcceptChanges()

        Dim serviceComportamentos__ As New GLOBAL_.ComportamentoAlunoService
        Dim listaComportamentosAluno__ As List(Of DTOComportamentoAluno) = serviceComportamentos__.GetComportamentosAluno(AppItem.EB, pkMatricula, dataInicio, dataTermo)

        ' inserir no primeiro dataTable(do documentos) os comportamentos dos disciplinas
        For Each comport__ As DTOComportamentoAluno In listaComportamentosAluno__.OrderByDescending(Function(x) x.Data)
            ' Records are added newest first. The Data column is typed Date and receives the
            ' formatted date value returned by To_ddmmyyyy_ZeroPadded.
            dtComportamentoAlunoDisciplinas.Rows.Add(comport__.AlunoNome, comport__.Data.To_ddmmyyyy_ZeroPadded, comport__.ProfessorNome, comport__.Nome_Disciplina, comport__.Comportamento, comport__.AlunoProcesso)
        Next
        dtComportamentoAlunoDisciplinas.AcceptChanges()


        Return dtComportamentoAlunoDisciplinas
    End Function

    ''' <summary>
    ''' Builds the same six-column layout as the subject version, but fills it from the module
    ''' behaviour records of the enrolment.
    ''' </summary>
    Private Function ImprimirComportamentoAlunoModulos(ByVal pkMatricula As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As DataTable

        Dim dtComportamentoAlunoModulos As New DataTable()
        Dim serviceModulo As New ModulosUFCDService()
        dtComportamentoAlunoModulos.Columns.Add("Aluno", GetType(String))
        dtComportamentoAlunoModulos.Columns.Add("Data", GetType(Date))
        dtComportamentoAlunoModulos.Columns.Add("Docente", GetType(String))
        dtComportamentoAlunoModulos.Columns.Add("Disciplina", GetType(String))
        dtComportamentoAlunoModulos.Columns.Add("TextoComportamento", GetType(String))
        dtComportamentoAlunoModulos.Columns.Add("NumProcesso", GetType(Integer))
        dtComportamentoAlunoModulos.AcceptChanges()

        Dim serviceComportamentos__ As New GLOBAL_.ComportamentoAlunoService
        Dim listaComportamentosAluno__ As List(Of DTOComportamentoAluno) = serviceComportamentos__.GetComportamentosAlunoModulos(AppItem.EB, pkMatricula, dataInicio, dataTermo)

        ' inserir no primeiro dataTable(do documentos) os comportamentos dos módulos
        For Each comport__ As DTOComportamentoAluno In listaComportamentosAluno__.OrderByDescending(Function(x) x.Data)
            ' Module rows are also ordered newest first, independently of the subject rows.
            dtComportamentoAlunoModulos.Rows.Add(comport__.AlunoNome, comport__.Data.To_ddmmyyyy_ZeroPadded, comport__.ProfessorNome, comport__.Nome_Disciplina, comport__.Comportamento, comport__.AlunoProcesso)
        Next
        dtComportamentoAlunoModulos.AcceptChanges()

        Return dtComportamentoAlunoModulos

    End Function

    ''' <summary>
    ''' Returns the subject behaviour table with the module behaviour rows merged in.
    ''' </summary>
    Public Function ImprimirComportamentoAluno(ByVal pkMatricula As Integer, ByVal dataInicio As Date, ByVal dataTermo As Date) As DataTable


        Dim dtComportamentoAlunoDisciplinas As DataTable = ImprimirComportamentoAlunoDisciplinas(pkMatricula, dataInicio, dataTermo)

        ' The table has no primary key, so Merge appends the module rows after the subject rows.
        ' The result is ordered newest first within each part, not across the whole table.
        dtComportamentoAlunoDisciplinas.Merge(ImprimirComportamentoAlunoModulos(pkMatricula, dataInicio, dataTermo))

        Return dtComportamentoAlunoDisciplinas
    End Function


#End Region


End Class
End Namespace
