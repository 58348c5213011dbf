' Backs a teacher-area service with four jobs: listing the distinct dates that have agenda or
' timetable entries for a class, deleting lesson summaries and team meeting minutes together with
' the rows that hang off them, and listing a school's teachers as DTOs, optionally only those
' without any current service. The date methods build SQL text around generated SELECTs and pass
' the class and the date range as parameters. The summary deletions gather the affected records
' first, archive copies of them, and only then delete the records and their dependants. The
' teacher lists call DaFksProfessoresSemServico to narrow the result when asked.
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing 
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports TalroZo.GLOBAL_
Imports vb4 = InovarDal.DALIDENT.DBUpdateAutoIndexCommand
Imports System.Data.SqlClient
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class ProfessorService

    ''' <summary>
    ''' Turns a year and month into the whole calendar month, from day 1 to the month's last day,
    ''' both inclusive; for example, a leap-year February ends on day 29.
    ''' </summary>
    Public Function DalistaDiasMesAgendaProfessor(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer) As DataTable
        Dim DataInicio As New Date(Ano, Mes, 1)
        Dim DataTermo As New Date(Ano, Mes, Date.DaysInMonth(Ano, Mes))
        Return DalistaDiasMesAgendaProfessor(DataInicio, DataTermo, IDTurma)
    End Function

    ''' <summary>
    ''' Returns one row per grouped agenda date for the class in the range, with the same dd/mm/yyyy
    ''' text in both ID and Dia so it can bind as value and label.
    ''' </summary>
    Public Function DalistaDiasMesAgendaProfessor(ByVal DataInicio As Date, ByVal DataTermo As Date, ByVal IDTurma As Integer) As DataTable

        Dim Tabela As New DataTable
        Dim servico As New GLOBAL_.UtilService


        'Cria os cabeçalhos
        Tabela.Columns.Add("ID", GetType(String))
        Tabela.Columns.Add("Dia", GetType(String))

        'monta a query
        Dim query As String = DALIDENT.DB.Select(DALENSINOBASICO.ProfessorAgenda.Columns.Data).From(DALENSINOBASICO.ProfessorAgenda.Schema).BuildSqlStatement

        ' The class and both ends of the range are passed as SQL parameters and only schema column
        ' names are concatenated; `.Date` strips the time so the range compares whole days.
        query += "WHERE (" & DALENSINOBASICO.ProfessorAgenda.Columns.Fk_Turma & " = @IDTurma) AND ( " & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " >= @DataInicio) AND (" & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " <= @DataTermo) "
        ' GROUP BY on the date column makes a date with several agenda entries come back once, and
        ' ORDER BY keeps the rows in ascending date order.
        query += "GROUP BY " & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " "
        query += "ORDER BY " & DALENSINOBASICO.ProfessorAgenda.Columns.Data & " "

        Dim dt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("IDTurma", IDTurma), SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataTermo", DataTermo.Date))
        
        For Each dr As DataRow In dt.Rows

            Tabela.Rows.Add(CDate(dr("Data")).To_ddmmyyyy_ZeroPadded, CDate(dr("Data")).To_ddmmyyyy_ZeroPadded)
            
        Next

        ' Marks the added rows as Unchanged, so callers receive the table with no pending changes.
        Tabela.AcceptChanges()

        Return Tabela

    End Function


    ''' <summary>
    ''' Same shape as the agenda version, but the dates come from the timetable table's Dia column
    ''' for the class.
    ''' </summary>
    Public Function DalistaDiasMesHorarioProfessor(ByVal DataInicio As Date, ByVal DataTermo As Date, ByVal IDTurma As Integer) As DataTable
        Dim Tabela As New DataTable

        'Cria os cabeçalhos
        Tabela.Columns.Add("ID", GetType(String))
        Tabela.Columns.Add("Dia", GetType(String))

        'monta a query
        Dim query As String = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Dia).From(DALIDENT.Horario.Schema).BuildSqlStatement
        query += "WHERE (" & DALIDENT.Horario.Columns.Fk_Turma & " =@IDTurma )  AND ( " & DALIDENT.Horario.Columns.Dia & " >= @DataInicio ) AND (" & DALIDENT.Horario.Columns.Dia & " <= @DataTermo ) "
        query += "GROUP BY " & DALIDENT.Horario.Columns.Dia & " "
        query += "ORDER BY " & DALIDENT.Horario.Columns.Dia & " "

        For Each dr As DataRow In SQL.Q(MilaLia.Core.[Shared].BdItem.Basico, query, SQL.Parameter("IDTurma", IDTurma), SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataTermo", DataTermo.Date)).Rows
            ' A null Dia gives the default Date value instead of throwing, and that default is
            ' formatted like any other date.
            Dim Dia As String = DataRows.Try(Of Date)(dr, "Dia", Nothing).To_ddmmyyyy_ZeroPadded
            Tabela.Rows.Add(Dia, Dia)
        Next

        Tabela.AcceptChanges()

        Return Tabela
    End Function

    ''' <summary>
    ''' Deletes one summary or, when it belongs to a joint-lessons set, every summary that shares
    ''' that set's value. Each one's absences are removed and a log entry and an archive copy are
    ''' made before any summary row is deleted.
    ''' </summary>
    Public Sub ApagaSumario(ByVal pkSumario As Integer, ByVal utilizador As String, ByVal ip As String)
        Dim sumario As New DALENSINOBASICO.ProfessorSumario(pkSumario)

        ' VB treats a Nothing string as equal to "", so both a null and an empty value mean the
        ' summary is handled alone.
        Dim AplicaSumarioAulasConjuntas As Boolean = sumario.SumarioAulasConjuntas <> ""

        Dim gestaoLocal As New FaltasServiceNovoLayout()
        Dim SumariosAApagar As New DALENSINOBASICO.ProfessorSumarioCollection

        If AplicaSumarioAulasConjuntas Then
            ' The loaded summary matches its own value, so this result includes it together with
            ' its siblings.
            SumariosAApagar = DALIDENT.DB.Select().From(DALENSINOBASICO.ProfessorSumario.Schema).Where(DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(sumario.SumarioAulasConjuntas).ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSumarioCollection)()
        Else
            SumariosAApagar.Add(sumario)
        End If

        Dim listaPKSSumarios As New List(Of Integer)

        Dim listaSumariosApagados As New DALENSINOBASICO.SumarioApagadoCollection

        Dim LogMethods As New LogService(utilizador, ip)

        For Each sumarioAApagar In SumariosAApagar
            ' Absences tied to the summary are removed first, while the summary row still exists.
            gestaoLocal.ApagaFaltaSumario(sumarioAApagar.Pk_ProfessorSumario, utilizador, ip)
            listaPKSSumarios.Add(sumarioAApagar.Pk_ProfessorSumario)

            LogMethods.SetLog("BCC8B239-EAAB-437A-B32B-42096FC0FAD3", sumarioAApagar)

            ' Builds the archive copy field by field, keeping the original key in
            ' Fk_ProfessorSumario so the copy can be traced back after the source row is gone.
            Dim sumariosApagados As New DALENSINOBASICO.SumarioApagado
            sumariosApagados.DataGravacao = sumarioAApagar.DataGravacao
            sumariosApagados.DataSumario = sumarioAApagar.DataSumario
            sumariosApagados.DescricaoSumario = sumarioAApagar.DescricaoSumario
            sumariosApagados.Fk_Disciplina = sumarioAApagar.Fk_Disciplina
            sumariosApagados.Fk_DisciplinaQueFoiSubstituida = sumarioAApagar.Fk_DisciplinaQueFoiSubstituida
            sumariosApagados.Fk_OfertaTurno = sumarioAApagar.Fk_OfertaTurno
            sumariosApagados.Fk_OfertaTurnoDiscSubstituida = sumarioAApagar.Fk_OfertaTurnoDiscSubstituida
            sumariosApagados.Fk_Professor = sumarioAApagar.Fk_Professor
            sumariosApagados.Fk_ProfessorQueFoiSubstituido = sumarioAApagar.Fk_ProfessorQueFoiSubstituido
            sumariosApagados.Fk_ProfessorSumario = sumarioAApagar.Pk_ProfessorSumario
            sumariosApagados.Fk_Turma = sumarioAApagar.Fk_Turma
            sumariosApagados.MateriaDaDisciplina = sumarioAApagar.MateriaDaDisciplina
            sumariosApagados.SumarioAulasConjuntas = sumarioAApagar.SumarioAulasConjuntas
            sumariosApagados.HoraInicio = sumarioAApagar.HoraInicio
            sumariosApagados.HoraTermo = sumarioAApagar.HoraTermo
            sumariosApagados.Fk_HorarioAlunosDisciplinaProfessor = sumarioAApagar.Fk_HorarioAlunosDisciplinaProfessor
            sumariosApagados.ListaAlunos = sumarioAApagar.ListaAlunos
            listaSumariosApagados.Add(sumariosApagados)
        Next

        ' The archive copies are saved before the deletes below, so a summary is only removed
        ' after its copy has been written.
        listaSumariosApagados.BatchSave(utilizador)

        SumariosAnexosService.DeleteAnexosBySumarios(listaPKSSumarios)

        ' Every delete below uses the same collected key list, so all summaries in a joint set and
        ' their blocks, presence rows and addenda are removed together.
        DALIDENT.DB.Delete().From(DALENSINOBASICO.ProfessorSumario.Schema).Where(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario).In(listaPKSSumarios).Execute()

        DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.ProfessorSumarioBloco.Schema).Where(DALENSINOBASICO.ProfessorSumarioBloco.Columns.Fk_ProfessorSumario).In(listaPKSSumarios).Execute()

        DALIDENT.DB.Delete().From(DALENSINOBASICO.ProfessorPresenteSumario.Schema()).Where(DALENSINOBASICO.ProfessorPresenteSumario.Columns.Fk_ProfessorSumario).In(listaPKSSumarios).Execute()

        SumariosAdendasService.DeleteAdenda(listaPKSSumarios, 2, utilizador, ip)
    End Sub

    ''' <summary>
    ''' Same flow as ApagaSumario, but for summaries stored in the non-integrated table; the
    ''' absences and the archive copy are handled per record before the deletes.
    ''' </summary>
    Public Sub ApagaSumarioNaoIntegrado(ByVal pkSumario As Integer, ByVal utilizador As String, ByVal ip As String)
        Dim sumario As New DALENSINOBASICO.SumariosNaoIntegrado(pkSumario)

        Dim AplicaSumarioAulasConjuntas As Boolean = sumario.SumarioAulasConjuntas <> ""

        Dim gestaoLocal As New FaltasServiceNovoLayout()
        Dim SumariosAApagar As New DALENSINOBASICO.SumariosNaoIntegradoCollection

        If AplicaSumarioAulasConjuntas Then
            SumariosAApagar = DALIDENT.DB.Select().From(DALENSINOBASICO.SumariosNaoIntegrado.Schema).Where(DALENSINOBASICO.SumariosNaoIntegrado.Columns.SumarioAulasConjuntas).IsEqualTo(sumario.SumarioAulasConjuntas).ExecuteAsCollection(Of DALENSINOBASICO.SumariosNaoIntegradoCollection)()
        Else
            SumariosAApagar.Add(sumario)
        End If

        Dim listaPKSSumarios As New List(Of Integer)

        Dim listaSumariosApagados As New DALENSINOBASICO.SumarioApagadoCollection

        Dim LogMethods As New LogService(utilizador, ip)

        For Each sumarioAApagar In SumariosAApagar
            gestaoLocal.ApagaFaltaSumarioNaoIntegrado(sumarioAApagar.Pk_SumarioNaoIntegrado, utilizador, ip)
            listaPKSSumarios.Add(sumarioAApagar.Pk_SumarioNaoIntegrado)

            LogMethods.SetLog("79BA8F98-8FAE-4DA3-832B-ABA13B3F41EC", sumarioAApagar)
            Dim sumariosApagados As New DALENSINOBASICO.SumarioApagado
            sumariosApagados.DataGravacao = sumarioAApagar.DataGravacao
            sumariosApagados.DataSumario = sumarioAApagar.DataSumario
            sumariosApagados.DescricaoSumario = sumarioAApagar.DescricaoSumario
            sumariosApagados.Fk_Disciplina = sumarioAApagar.Fk_DisciplinaDoSumario
            ' There are no substitute-discipline or substitute-shift fields on this record, so the
            ' archive gets 0 for them.
            sumariosApagados.Fk_DisciplinaQueFoiSubstituida = 0
            sumariosApagados.Fk_OfertaTurno = sumarioAApagar.Fk_OfertaTurnoDoSumario
            sumariosApagados.Fk_OfertaTurnoDiscSubstituida = 0
            sumariosApagados.Fk_Professor = sumarioAApagar.Fk_ProfessorDoSumario
            ' The teacher being replaced is copied from Fk_ProfessorAQuemVaiSubstituir, the
            ' nearest field this record has.
            sumariosApagados.Fk_ProfessorQueFoiSubstituido = sumarioAApagar.Fk_ProfessorAQuemVaiSubstituir
            sumariosApagados.Fk_ProfessorSumario = sumarioAApagar.Pk_SumarioNaoIntegrado
            sumariosApagados.HoraInicio = sumarioAApagar.HoraInicio
            sumariosApagados.HoraTermo = sumarioAApagar.HoraTermo
            sumariosApagados.Fk_Turma = sumarioAApagar.Fk_Turma
            sumariosApagados.MateriaDaDisciplina = False
            ' The archive copy never records a joint-set value for these summaries, even when the
            ' source had one.
            sumariosApagados.SumarioAulasConjuntas = ""
            listaSumariosApagados.Add(sumariosApagados)
        Next

        listaSumariosApagados.BatchSave()

        ' The summary rows and their block rows are deleted by the same key list, after the
        ' archive save above.
        DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.SumariosNaoIntegrado.Schema).Where(DALENSINOBASICO.SumariosNaoIntegrado.Columns.Pk_SumarioNaoIntegrado).In(listaPKSSumarios).Execute()
        DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.SumariosNaoIntegradosBloco.Schema).Where(DALENSINOBASICO.SumariosNaoIntegradosBloco.Columns.Fk_SumariosNaoIntegrados).In(listaPKSSumarios).Execute()
    End Sub

    ''' <summary>
    ''' Deletes meeting minutes with their other members, agenda items, file links and files, the
    ''' minutes row itself, and then its class links.
    ''' </summary>
    Public Sub ApagaActasEquipaPedagogica(ByVal pkActa As Integer)

        DALENSINOBASICO.EquipaPedagogicaActasOutrosElemento.Delete(DALENSINOBASICO.EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, pkActa)

        DALENSINOBASICO.EquipaPedagogicaActasOrdemTrabalho.Delete(DALENSINOBASICO.EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, pkActa)

        ' Apaga os ficheiros associados à ata.
        Dim ataFicheirosColl As DALENSINOBASICO.EquipaPedagogicaAtasFicheiroCollection =
            (New DALENSINOBASICO.EquipaPedagogicaAtasFicheiroCollection).Where(DALENSINOBASICO.EquipaPedagogicaAtasFicheiro.Columns.Fk_EquipaPedagogicaAta, pkActa).
            Load
        ' Each link row points to a stored file record, which is deleted here before the link rows
        ' are removed by minutes key.
        For Each ataFicheiro As DALENSINOBASICO.EquipaPedagogicaAtasFicheiro In ataFicheirosColl
            DALIMAGENS.FicheirosEquipaPedagogicaActa.Delete(ataFicheiro.Fk_FicheirosEquipaPedagogicaActas)
        Next
        DALENSINOBASICO.EquipaPedagogicaAtasFicheiro.Delete(DALENSINOBASICO.EquipaPedagogicaAtasFicheiro.Columns.Fk_EquipaPedagogicaAta, pkActa)

        DALENSINOBASICO.EquipaPedagogicaActa.Delete(pkActa)


        DALENSINOBASICO.EquipaPedagogicaActasTurma.Delete(DALENSINOBASICO.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, pkActa)

    End Sub

    ''' <summary>
    ''' idFicheiro is the file's key: first the link rows that point to it are removed, then the
    ''' file record itself.
    ''' </summary>
    Public Sub ApagaFicheiroAta(ByVal idFicheiro As Integer)
        ' Apaga o ficheiro associado à ata.
        DALENSINOBASICO.EquipaPedagogicaAtasFicheiro.Delete(DALENSINOBASICO.EquipaPedagogicaAtasFicheiro.Columns.Fk_FicheirosEquipaPedagogicaActas, idFicheiro)
        ' Apaga as propriedades do ficheiro.
        DALIMAGENS.FicheirosEquipaPedagogicaActa.Delete(DALIMAGENS.FicheirosEquipaPedagogicaActa.Columns.Pk_FicheirosEquipaPedagogicaActas, idFicheiro)
    End Sub


    ''' <summary>
    ''' Returns the keys of the school's non-deleted teachers who appear in none of the service
    ''' sources below, worked out as all teachers minus the union of those sources.
    ''' </summary>
    Public Function DaFksProfessoresSemServico(ByVal temProfissional As Boolean, ByVal pkEscola As Integer) As List(Of Integer)
        'Logica:
        '?Ir buscar todos os professores activos
        '... Ir buscar os que estão em atividades intitucionais
        '....Ir buscar os que estão em ofertaProfessor associados a turmas
        '.....Ir buscar os que estão a dar ficha de apoio
        '......Profissional, ir buscar os que estão com serviços
        '...... são poucos, não me deu vontade de fazer "NOT IN"

        Dim TodosProfs = DALIDENT.DB.Select("Distinct " & DALIDENT.Professor.Columns.Pk_Professor).From(DALIDENT.Professor.Schema).
                    Where(DALIDENT.Professor.Columns.Apagado).IsEqualTo(0).And(DALIDENT.Professor.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteDataSet.Tables(0)

        Dim pksTodosProfs = DataTables.Distinct(TodosProfs, DALIDENT.Professor.Columns.Pk_Professor)

        ' A school with no active teachers returns an empty list without running the service
        ' queries.
        If pksTodosProfs.Count = 0 Then
            Return New List(Of Integer)
        End If

        Dim pksProfsComServico = New List(Of Integer)


        ' Actividades Não Lectivas
        Dim dt As DataTable
        ' Non-teaching activities count as service while their end date is today or later; these
        ' queries are not filtered by school, but the final Except only removes keys from this
        ' school's set, so keys from other schools do no harm.
        dt = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).From(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema).
                Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Termo).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(Date.Now())).
                ExecuteDataSet.Tables(0)
        If dt.Rows.Count > 0 Then pksProfsComServico.AddRange(DataTables.Distinct(dt, DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor))


        ' Oferta Professor
        dt = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).From(DALENSINOBASICO.OfertaProfessor.Schema).
        Where(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(1).
        And(DALENSINOBASICO.OfertaProfessor.Columns.Fim).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(Date.Now())).ExecuteDataSet.Tables(0)
        If dt.Rows.Count > 0 Then pksProfsComServico.AddRange(DataTables.Distinct(dt, DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor))


        ' Fichas de apoio
        Dim dataIniFichasApoio As New Date(Date.Now.Year, 9, 1)
        ' The support-sheet window starts at the start of month 9 of the school year in progress:
        ' a call in month 3 uses month 9 of the previous year, and a call in month 10 uses month 9
        ' of the current year.
        If Date.Now < New Date(Date.Now.Year, 9, 1) Then dataIniFichasApoio = New Date(Date.Now.Year - 1, 9, 1) ' Ano Lectivo Anterior

        dt = DALENSINOBASICO.DB.Select("Distinct " & DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio & " AS Fk_Professor ").From(DALENSINOBASICO.FichaApoio.Schema).
        Where(DALENSINOBASICO.FichaApoio.Columns.PropostoEm).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(dataIniFichasApoio)).
        AndExpression(DALENSINOBASICO.FichaApoio.Columns.TerminadoEm).IsNull.Or(DALENSINOBASICO.FichaApoio.Columns.TerminadoEm).IsGreaterThanOrEqualTo(Dates.To_ddmmyyyy_ZeroPadded(Date.Now())).ExecuteDataSet.Tables(0)
        If dt.Rows.Count > 0 Then pksProfsComServico.AddRange(DataTables.Distinct(dt, "Fk_Professor"))


        ' Professor Oferta Profissional
        If temProfissional Then
            ' Vocational-course service comes from a separate service and is only added when the
            ' school has that offer.
            Dim pksComServico = GLOBAL_.Profissional.ProfissionalProfessoresService.DaListaPKSProfessoresComServico()
            pksProfsComServico.AddRange(pksComServico)
        End If

        ' Except is a set difference and also drops duplicates: all teachers {1,2,3} with service
        ' keys {2,2} give {1,3}.
        Return pksTodosProfs.Except(pksProfsComServico).ToList()


    End Function


    ''' <summary>
    ''' Keeps the given teachers whose key is in the list, in their original order.
    ''' </summary>
    Private Function DaListaDocentesSemAtividades(ByVal Professores As List(Of DTOProfessores), ByVal PksProfessorSemAtividade As List(Of Integer)) As List(Of DTOProfessores)

        Dim ProfessoresSemAtividadeNestaEscola = (From professor In Professores
                                                  Where PksProfessorSemAtividade.Contains(professor.PK_Professor)).ToList()

        Return ProfessoresSemAtividadeNestaEscola
    End Function

    ''' <summary>
    ''' Builds the full list first and then, if asked, keeps only the teachers returned by
    ''' DaFksProfessoresSemServico.
    ''' </summary>
    Public Function DaListaProfessores(ByVal pkEscola As Integer, ByVal activos As Boolean, ByVal SemServico As Boolean, ByVal temProfissional As Boolean) As List(Of DTOProfessores)

        Dim Professores = DaListaProfessores(pkEscola, activos)
        If (SemServico) Then
            Dim ListaProfessoresSemServico = DaFksProfessoresSemServico(temProfissional, pkEscola)
            Professores = DaListaDocentesSemAtividades(Professores, ListaProfessoresSemServico)
        End If

        Return Professores

    End Function

    ''' <summary>
    ''' activos chooses between Apagado = 0 and Apagado = 1, so False returns only deleted teachers
    ''' rather than every teacher, sorted by name.
    ''' </summary>
    Public Function DaListaProfessores(ByVal pkEscola As Integer, ByVal activos As Boolean) As List(Of DTOProfessores)
        Dim ProfessorDTOLista As New List(Of DTOProfessores)

        Dim listaProfs As List(Of DALIDENT.Professor) = (From p As DALIDENT.Professor In DALIDENT.DB.Select _
                                                                                .From(DALIDENT.Professor.Schema) _
                                                                                .Where(DALIDENT.Professor.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                                                                                .And(DALIDENT.Professor.Columns.Apagado).IsEqualTo(If(activos, 0, 1)) _
                                                                                .OrderAsc(DALIDENT.Professor.Columns.Nome) _
                                                                                .ExecuteAsCollection(Of DALIDENT.ProfessorCollection)).ToList

        ' With no teachers it returns the empty list before the disciplinary-group lookup.
        If Not listaProfs.Any() Then
            Return ProfessorDTOLista
        End If

        'Obter os grupos disciplinares de uma vez so
        Dim pksProfessores = (From p In listaProfs Select p.Pk_Professor).Distinct.ToList()
        ' Fetches the groups for all teachers in one call, keyed by teacher key, instead of one
        ' query per teacher.
        Dim gruposDisciplinares = GrupoDisciplinarService.HashIdsGruposByDocente(pksProfessores)
        Dim UtilService As New GLOBAL_.UtilService()

        For Each professor As DALIDENT.Professor In listaProfs
            ' A teacher without a process number gets 0 in the DTO.
            Dim numDec As Integer = 0
            If professor.NumeroDeProcessoHasValue() Then
                numDec = professor.NumeroDeProcesso
            End If

            ' A teacher with no groups gets an empty list, which String.Join turns into ""; two
            ' groups A and B become "A | B".
            Dim grupo As List(Of String) = gruposDisciplinares.Try(professor.Pk_Professor, New List(Of String)())
            ProfessorDTOLista.Add(New DTOProfessores(professor.Nome, professor.NomeReduzido, professor.NumeroContribuinte,
            UtilService.TryGetValue(professor.Email, ""),
            professor.Fk_Escola, professor.Pk_Professor, professor.Telefone, professor.NumID, professor.Apagado, professor.Fk_Pessoal, professor.ProfessorExternoEscola, numDec, String.Join(" | ", grupo)))
        Next


        Return ProfessorDTOLista
    End Function

    ''' <summary>
    ''' The filtered variant narrows its result the same way as the other overload when SemServico
    ''' is set.
    ''' </summary>
    Public Function DaListaProfessores(ByVal pkEscola As Integer, ByVal filtro As String, ByVal activos As Boolean, ByVal SemServico As Boolean, ByVal temProfissonal As Boolean) As List(Of DTOProfessores)
        Dim professores = DaListaProfessores(pkEscola, filtro, activos)
        If SemServico Then
            professores = DaListaDocentesSemAtividades(professores, DaFksProfessoresSemServico(temProfissonal, pkEscola))
        End If
        Return professores

    End Function

    'cabinet adendas, funções do gestor de adendas oferta profissional (turno)
    Private Function DalistapkProfessoresSemActNãoLetivasemTodasAsDatas(ByVal escolaId As Integer, ByVal datatermo As Date, ByVal disciplinas As String, ByVal pktemp As String) As String

        ' The command object only holds the SQL text; it gets an empty command and the provider
        ' name, and it is never executed.
        Dim sqlQueryParaTemps As New SubSonic.QueryCommand("",
                                                DALIDENT.DB.Provider.Name)


        ' pktemp is appended as given, so it must be a SELECT returning one column that is
        ' compatible with the teacher key for EXCEPT to be valid.
        sqlQueryParaTemps.CommandSql = "SELECT " & DALIDENT.Professor.PrimaryKey.ColumnName &
           " FROM " & DALIDENT.Professor.GetSchema.TableName &
           " EXCEPT " & pktemp


        Return sqlQueryParaTemps.CommandSql

    End Function


End Class
End Namespace
