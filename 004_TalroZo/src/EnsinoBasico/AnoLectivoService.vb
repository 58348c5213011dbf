' Manages school-year records: it lists the years of a school, saves a year and seeds its
' dependent data, activates a year, and answers questions about the dates of its three periods.
' Reads and writes go through SubSonic query builders, and a few statements are raw SQL with
' parameters. When a year is first created, GravaDadosAnoLectivo saves it before the seeding steps
' run, because those steps need the new primary key and copy lesson times, curriculum parameters
' and grading items from year Ano - 1. Several date methods read only the year row of school key
' 1. Classes keep their own period dates in an extra-data configuration, where a year-1900 value
' means "not set"; a non-zero class id switches the date lookups to that configuration or to
' GLOBAL_.AnoLetivoService.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports Relatorios.Common
Imports SubSonic


Namespace EnsinoBasico
    ''' <summary>
    ''' The class has no fields. Every method builds its own queries and helper services, so an
    ''' instance carries no state between calls.
    ''' </summary>
    Public Class AnoLectivoService


        ''' <summary>
        ''' The query already asks for DISTINCT Ano, newest first. The DataTable extension Distinct
        ''' then turns that single column into the returned List(Of Integer).
        ''' </summary>
        Public Function DaListaAnosLectivosInteiro(pkEscola As Integer) As List(Of Integer)
            Return InovarDal.DALIDENT.DB.Select("Distinct " & InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                   .ExecuteDataSet() _
                   .Tables(0) _
                   .Distinct(InovarDal.DALIDENT.AnoLectivo.Columns.Ano)
        End Function

        ''' <summary>
        ''' Returns the full year rows of the school as entities, ordered by Ano descending. Callers
        ''' get the period dates and flags along with the key.
        ''' </summary>
        Public Function DaListaAnosLectivos(pkEscola As Integer) As InovarDal.DALIDENT.AnoLectivoCollection
            Return _
                InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                    .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                    .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                    .ExecuteAsCollection(Of InovarDal.DALIDENT.AnoLectivoCollection)()
        End Function

        ''' <summary>
        ''' Only the key, Ano and the label column are selected. ExecuteTypedList maps them by
        ''' column name onto DTOAnoLetivo, so the DTO's property names must match these column
        ''' names.
        ''' </summary>
        Public Function DaListaAnoLectivoParaCombo(pkEscola As Integer) As List(Of DALDTOs.DTOAnoLetivo)
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo, InovarDal.DALIDENT.AnoLectivo.Columns.Ano, InovarDal.DALIDENT.AnoLectivo.Columns.AnoLectivoX) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                   .ExecuteTypedList(Of DALDTOs.DTOAnoLetivo)()
        End Function

        ''' <summary>
        ''' Same rows as DaListaAnosLectivos, but the sort is on the numeric value of the first four
        ''' characters of the AnoLectivoX label, not on Ano. Every label of the school must begin
        ''' with four digits, otherwise the CAST to int fails inside the SQL statement.
        ''' </summary>
        Public Function DaListaAnosLetivosAngola(pkEscola As Integer) As InovarDal.DALIDENT.AnoLectivoCollection
            Return _
                InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                    .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                    .OrderDesc(" CAST(LEFT(" & InovarDal.DALIDENT.AnoLectivo.AnoLectivoXColumn.QualifiedName & ", 4) AS int)") _
                    .ExecuteAsCollection(Of InovarDal.DALIDENT.AnoLectivoCollection)()
        End Function

        ''' <summary>
        ''' The aliases AnoLetivo and AnoLetivoTexto exist so that ExecuteTypedList can fill
        ''' DTOAnoLectivoSimples by name. Renaming either side breaks the mapping without a compile
        ''' error.
        ''' </summary>
        Public Function DaListaAnoLectivoParaMenu(pkEscola As Integer) As List(Of DALDTOs.DTOAnoLectivoSimples)
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " AS AnoLetivo", InovarDal.DALIDENT.AnoLectivo.Columns.AnoLectivoX & " AS AnoLetivoTexto") _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                   .ExecuteTypedList(Of DALDTOs.DTOAnoLectivoSimples)()
        End Function

        ''' <summary>
        ''' <para>Grava os dados de um ano letivo e os turmas que não tiverem datas</para>
        ''' </summary>
        Public Sub GravaDadosAnoLectivo(anolectivo As DALDTOs.DTOAnoLectivo, user As String, ip As String)
            ' The same log instance records the state before the save and the change summary after
            ' it.
            Dim _log As New LogService(user, ip)

            ' Looks up the key by school and year and builds the entity from it. When no row
            ' exists, the entity reports IsNew, which is how the method decides between inserting
            ' and updating.
            Dim registo = Get_AnoLectivo(anolectivo.FK_Escola, anolectivo.Ano)
            ' Logs the current record under a fixed key before anything is changed.
            _log.SetLog("381D0D24-6092-49AF-ABF2-DC77CE6F4418", registo)

            ' The snapshot must be taken before any assignment below, because SchoolYearChanged
            ' compares it with the saved record to log what changed.
            Dim oldValues As InovarDal.DALIDENT.AnoLectivo = registo.Clone()

            Dim isNew As Boolean = False
            ' Ano, school, label and Activo = False are set only on insert. An existing year keeps
            ' its stored label even if the DTO carries a different AnoLectivoTexto. Activation is
            ' done separately by ActivarAnoLectivo.
            If registo.IsNew Then
                isNew = True
                registo.Ano = anolectivo.Ano
                registo.Fk_Escola = anolectivo.FK_Escola
                registo.AnoLectivoX = anolectivo.AnoLectivoTexto
                registo.Activo = False
            End If
            ' The active period and the class-number lock are overwritten on both insert and
            ' update.
            registo.PeriodoActivo = anolectivo.PeriodoActivo
            registo.BloquearNumOrdemTurma = anolectivo.BloquearNumOrdemTurma

            ' Clearing all six HasValue flags first means that a period date missing from the DTO,
            ' or not parseable there, ends up with no value, instead of silently keeping the old
            ' one.
            registo.P1DataInicioHasValue = False
            registo.P1DataFimHasValue = False
            registo.P2DataInicioHasValue = False
            registo.P2DataFimHasValue = False
            registo.P3DataInicioHasValue = False
            registo.P3DataFimHasValue = False

            ' IsDate accepts values that convert to a date under the current culture, and CDate
            ' performs that conversion. Only the dates that pass are written back over the cleared
            ' flags.
            If IsDate(anolectivo.P1DataInicio) Then registo.P1DataInicio = CDate(anolectivo.P1DataInicio)
            If IsDate(anolectivo.P1DataFim) Then registo.P1DataFim = CDate(anolectivo.P1DataFim)
            If IsDate(anolectivo.P2DataInicio) Then registo.P2DataInicio = CDate(anolectivo.P2DataInicio)
            If IsDate(anolectivo.P2DataFim) Then registo.P2DataFim = CDate(anolectivo.P2DataFim)
            If IsDate(anolectivo.P3DataInicio) Then registo.P3DataInicio = CDate(anolectivo.P3DataInicio)
            If IsDate(anolectivo.P3DataFim) Then registo.P3DataFim = CDate(anolectivo.P3DataFim)

            ' The intermediate end dates are written only when valid, and their flags were not
            ' cleared above. An empty or invalid value here therefore leaves the previously stored
            ' intermediate date in place.
            If IsDate(anolectivo.P1DataFimIntercalar) Then registo.P1DataFimIntercalar = CDate(anolectivo.P1DataFimIntercalar)
            If IsDate(anolectivo.P2DataFimIntercalar) Then registo.P2DataFimIntercalar = CDate(anolectivo.P2DataFimIntercalar)
            If IsDate(anolectivo.P3DataFimIntercalar) Then registo.P3DataFimIntercalar = CDate(anolectivo.P3DataFimIntercalar)

            ' The save stamps audit data built from user and ip. On insert, it also fills
            ' registo.Pk_AnoLectivo, which GravaTemposLectivosNovoAnoLectivo needs further down.
            registo.Save(UtilService.BuildBySubSonic(user, ip, 50))

            ' Compares the pre-change clone with the saved record and logs the differences.
            _log.SchoolYearChanged(oldValues, registo)

            ' Runs on every save, not only on insert. It gives classes of this year that still
            ' lack period dates the dates just saved.
            VerificaTurmasSemDatas(anolectivo.Ano, user, ip)

            ' Seeding runs only on first creation. Each seeding step copies from year Ano - 1, so
            ' a school whose first year has no predecessor gets the default lesson times and no
            ' copied parameters or grading items.
            If isNew Then
                'Preenche os feriados para o novo ano letivo
                TalroZo.GLOBAL_.FeriadosService.PreencheBaseDadosComFeriadosAnoLetivo(anolectivo.Ano)
                ' Must follow the Save, because the new slots reference the year's freshly
                ' generated key.
                GravaTemposLectivosNovoAnoLectivo(anolectivo.FK_Escola, anolectivo.Ano, registo.Pk_AnoLectivo)
                ' Both this call and the next exit early if rows for the new year already exist.
                ' This keeps a repeated creation from inserting duplicates.
                GravaParametrosNovoAnoLectivo(anolectivo.FK_Escola, anolectivo.Ano)
                GravaAlineasNovoAnoLectivo(anolectivo.FK_Escola, anolectivo.Ano)
            End If
        End Sub

        ''' <summary>
        ''' Verifica as turmas do ano lectivo anoInt que não tenham datas de inicio e fim de períodos
        ''' e retira a info de ano lectivo e guarda a info nessas turmas
        ''' </summary>
        Public Sub VerificaTurmasSemDatas(anoInt As Integer, user As String, ip As String)

            ' The year row is loaded by the Ano column alone, with no school filter. Its six
            ' period dates are the values copied into the classes.
            Dim ano As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoInt)
            ' Loads every class whose AnoLectivo column equals the year number.
            Dim turmas = (New InovarDal.DALENSINOBASICO.TurmaCollection()).Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo, ano.Ano).Load()
            Dim _service As New DadosExtraTurmaService()

            For Each turma As InovarDal.DALENSINOBASICO.Turma In turmas
                ' Deserialises the class's evaluation configuration from its DadosExtra text. The
                ' period dates live there, not in a column.
                Dim ct As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = _service.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(turma.DadosExtra)
                Dim _changed As Boolean = False
                ' The year-1900 value marks a class date as not set. Each of the six dates is
                ' checked separately and only unset ones are filled, so a date the class already
                ' has is never overwritten. For example, a class with its own Inicio1P but a
                ' placeholder Fim1P gets only Fim1P copied from the year.
                If ct.Inicio1P = #01/01/1900# Then
                    ct.Inicio1P = ano.P1DataInicio
                    _changed = True
                End If
                If ct.Inicio2P = #01/01/1900# Then
                    ct.Inicio2P = ano.P2DataInicio
                    _changed = True
                End If
                If ct.Inicio3P = #01/01/1900# Then
                    ct.Inicio3P = ano.P3DataInicio
                    _changed = True
                End If
                If ct.Fim1P = #01/01/1900# Then
                    ct.Fim1P = ano.P1DataFim
                    _changed = True
                End If
                If ct.Fim2P = #01/01/1900# Then
                    ct.Fim2P = ano.P2DataFim
                    _changed = True
                End If
                If ct.Fim3P = #01/01/1900# Then
                    ct.Fim3P = ano.P3DataFim
                    _changed = True
                End If

                ' Writes back only when at least one date was filled, with one Set call per
                ' changed class.
                If _changed Then _service.Set(turma.Pk_Turma, ct, user, ip)
            Next
        End Sub

        ''' <summary>
        ''' Grava os tempos lectivos de um novo ano lectivo
        ''' </summary>
        Private Sub GravaTemposLectivosNovoAnoLectivo(pkEscola As Integer, anoLectivo As Integer, pkAnoLectivo As Integer)
            ' Takes the previous year's lesson slots of this school through the year-to-slot join,
            ' skipping template rows (level link 0). The column aliases match the names read later
            ' through DataRow.Select and Try.
            Dim _dtTempos = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino & " Fk_EscolaAgrupNivel",
                                    InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraInicio & " HoraInicio",
                                    InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraTermo & " HoraTermo",
                                    InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Tempo & " Tempo") _
                                    .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                                    .InnerJoin(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Fk_AnoLectivoColumn, InovarDal.DALIDENT.AnoLectivo.Pk_AnoLectivoColumn) _
                                    .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo - 1) _
                                    .And(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                                    .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino).IsNotEqualTo(0) _
                                    .ExecuteDataSet().Tables(0)

            ' True when the slots come from the school-wide template rather than from the previous
            ' year. Template rows carry no level to match on.
            Dim _semMatricula As Boolean = False
            ' The fallback reads the rows whose level link is 0. These are the same template rows
            ' that DaListaTemposLectivosDefault returns and GravaTemposLectivosDefault edits.
            If _dtTempos.Rows.Count = 0 Then
                'Se a escola não tem pelo menos um aluno matriculado a query não retorna nada.
                _dtTempos = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino & " Fk_EscolaAgrupNivel",
                                   InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraInicio & " HoraInicio",
                                   InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraTermo & " HoraTermo",
                                   InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Tempo & " Tempo") _
                       .From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                       .Where(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino).IsEqualTo(0) _
                       .ExecuteDataSet() _
                       .Tables(0)
                _semMatricula = True
            End If

            ' Loads every school/agrupamento/level link without a filter. A full set of slots is
            ' therefore created for each link row in the table.
            Dim _escolas = (New InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsinoCollection).Load()

            Dim _tempos As New InovarDal.DALIDENT.AnoLectivoTempoLectivoCollection
            Dim _uService As New UtilService
            For Each _rowNEnsino As InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino In _escolas
                ' The number of slots comes from UtilService and is read again for every level
                ' link. This count, not the number of source rows, decides how many slots are
                ' created.
                Dim _num As Integer = _uService.NumeroTemposLectivos()
                For numTempo = 1 To _num
                    Dim nim As Integer = _rowNEnsino.Pk_EscolasAgrupamentoNivelEnsino
                    ' DataTable.Select filters the in-memory rows by slot number with a filter
                    ' expression string.
                    Dim rowsCurrent = _dtTempos.Select("Tempo = " & numTempo)

                    ' Rows from the previous year are narrowed to the current level link, and Try
                    ' yields 0 for a missing value. Template rows skip this step, so every level
                    ' receives the same template hours.
                    If _semMatricula = False Then
                        rowsCurrent = rowsCurrent.Where(Function(r As DataRow) r.Try("Fk_EscolaAgrupNivel", 0) = nim).ToArray()
                    End If

                    Dim _atl As New InovarDal.DALIDENT.AnoLectivoTempoLectivo
                    ' Uses the first matching row's hours, or empty strings when nothing matched.
                    ' For example, if NumeroTemposLectivos gives 10 and the previous year had 8
                    ' slots for a level, slots 9 and 10 are created with empty hours. Later
                    ' readers drop slots with empty hours.
                    Dim hi = If(rowsCurrent.Length > 0, rowsCurrent(0).Try("HoraInicio"), "")
                    Dim ht = If(rowsCurrent.Length > 0, rowsCurrent(0).Try("HoraTermo"), "")

                    _atl.HoraInicio = hi
                    _atl.HoraTermo = ht
                    _atl.Tempo = numTempo
                    _atl.Fk_AnoLectivo = pkAnoLectivo
                    _atl.Fk_EscolaAgrupamentoNivelEnsino = nim
                    _tempos.Add(_atl)
                Next
            Next
            ' All new slots are saved in one batch after the loops. Nothing is written if the
            ' loops throw part-way.
            _tempos.BatchSave()

            ' The grid copy runs after the slots are saved, for the same new year number.
            Dim _grelhaService As New TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.Service
            _grelhaService.CopiaGrelhasAnoLectivo(anoLectivo)
        End Sub

        Public Sub ActivarAnoLectivo(pkEscola As Integer, ano As Integer, user As String, ip As String)
            Dim _uService As New GLOBAL_.UtilService
            Dim _log As New LogService(user, ip)
            ' The log text shows the year as Y/(Y+1), so activating year Y reads as that pair.
            _log.SetLog("85a64c65-a035-4c07-b98a-c29f16e506ab", "Ativou o Ano Letivo " & ano & "/" & (ano + 1) & " no Servidor", Nothing, "")

            ' This first UPDATE has no WHERE clause: it clears Activo on every row of the table,
            ' for all schools, before the second statement sets the chosen row. Reversing the two
            ' statements would leave no year active. The user name is cut to its first 50
            ' characters by Mid.
            X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, " UPDATE " & InovarDal.DALIDENT.Tables.AnoLectivo & " SET " & InovarDal.DALIDENT.AnoLectivo.Columns.Activo & " = 0 , " & InovarDal.DALIDENT.AnoLectivo.Columns.ModifiedBy & " = @user ", Parameter("user", Mid(user, 1, 50)))

            ' Only this statement updates ModifiedOn. DaPKAnoLectivoActivo orders by ModifiedOn
            ' when no year is active, so the most recently activated year is the one chosen in
            ' that case.
            X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, " UPDATE " & InovarDal.DALIDENT.Tables.AnoLectivo & " SET " & InovarDal.DALIDENT.AnoLectivo.Columns.Activo & " = 1 , " & InovarDal.DALIDENT.AnoLectivo.Columns.ModifiedBy & " = @user, " & InovarDal.DALIDENT.AnoLectivo.Columns.ModifiedOn &
                    " = GETDATE() WHERE " & InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " = @ano  AND " & InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola & " = @pkEscola ",
            Parameter("user", Mid(user, 1, 50)),
            Parameter(Of Integer)("ano", ano),
            Parameter(Of Integer)("pkEscola", pkEscola))

        End Sub

        Public Function DaProximoAnoLectivoDisponivel(pkEscola As Integer) As Integer
            ' MAX(Ano) over the school's years, aliased to Ano.
            Using dt As DataTable = InovarDal.DALIDENT.DB.Select(SubsonicExtensions.Max(InovarDal.DALIDENT.AnoLectivo.AnoColumn, "Ano")).From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                                   .ExecuteDataSet().Tables(0)
                ' FirstCell reads the first cell of the result as an Integer.
                Dim value = dt.FirstCell(Of Integer)(0)
                ' When the school has years, the next one is the latest plus one: a maximum of Y
                ' gives Y + 1.
                If value > 0 Then
                    Return (value + 1)
                Else
                    ' With no stored year, the month decides. Up to and including August it
                    ' returns the previous calendar year, taken to be the start year of the school
                    ' year in progress. From September on it returns the current calendar year.
                    If Now.Day <= 31 AndAlso Not Now.Month > 8 Then
                        Return Now.Year - 1
                    End If
                    Return Now.Year
                End If
            End Using
        End Function

        Public Overloads Function DaListaTemposLectivosComHoras(IDEscola As Integer, Anolectivo As Integer, fkAno As Integer, IDEscolaAgrupamento As Integer) As DataSet

            ' The year name record supplies the teaching level used to find the level link.
            Dim rowAno As New InovarDal.DALIDENT.NomeAnoEscolar(fkAno)

            ' Finds the link row of that level within the given agrupamento. Its key is what
            ' lesson slots reference.
            Dim row As InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Schema) _
                                                .Where(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(rowAno.Fk_NivelEnsino) _
                                                .And(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrupamento).ExecuteSingle(Of InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino)()

            ' Selects the slots for the school, level link and year number. NotLike("") without
            ' wildcards drops rows with an empty start or end hour, and a NULL hour also fails the
            ' comparison. Only slots with real hours come back.
            Dim dataSet As DataSet = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo,
                                            InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Tempo,
                                            InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraInicio) _
                                            .From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                                            .InnerJoin(InovarDal.DALIDENT.AnoLectivo.Pk_AnoLectivoColumn, InovarDal.DALIDENT.AnoLectivoTempoLectivo.Fk_AnoLectivoColumn) _
                                            .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                            .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino).IsEqualTo(row.Pk_EscolasAgrupamentoNivelEnsino) _
                                            .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(Anolectivo) _
                                            .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraInicio).NotLike("") _
                                            .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraTermo).NotLike("") _
                                            .ExecuteDataSet()
            Return dataSet
        End Function

        Public Function DaPKAnoLectivoActivo(pkEscola As Integer) As Integer
            ' Any row with a non-zero Activo counts as active. If several match, ExecuteScalar
            ' returns the first row the database produces.
            Dim _pk = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo) _
                      .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                      .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                      .And(InovarDal.DALIDENT.AnoLectivo.Columns.Activo).IsNotEqualTo(0) _
                      .ExecuteScalar(Of Integer)()
            ' The fallback picks the year of this school modified most recently, which is normally
            ' the last one activated or saved.
            If _pk > 0 Then
                Return _pk
            Else
                'Chegou aqui porque não há ano lectivo activo desta escola
                Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo) _
                       .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                       .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                       .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.ModifiedOn) _
                       .ExecuteScalar(Of Integer)()
            End If
        End Function

        Public Function DaPKAnoLectivoAno(pkEscola As Integer, ano As Integer) As Integer
            ' Resolves the key of one year of one school. Get_AnoLectivo builds its entity from
            ' this result.
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(ano) _
                   .ExecuteScalar(Of Integer)()
        End Function

        Public Function DaPKAnoLectivoTempoLectivo(IDEscola As Integer, IDAno As Integer, HoraInicio As String) As Integer
            ' IDEscola is compared with the link's Fk_EscolaAgrupamento, and IDAno with the slot's
            ' Fk_AnoLectivo, which is a year key rather than a year number. HoraInicio goes into
            ' LIKE, so any wildcard characters in it act as a pattern.
            Dim _pk = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo) _
                      .From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                      .InnerJoin(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Pk_EscolasAgrupamentoNivelEnsinoColumn, InovarDal.DALIDENT.AnoLectivoTempoLectivo.Fk_EscolaAgrupamentoNivelEnsinoColumn) _
                      .Where(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscola) _
                      .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(IDAno) _
                      .And(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.HoraInicio).Like(HoraInicio) _
                      .ExecuteScalar(Of Integer)()
            Return _pk
        End Function

        Public Function VerificaTemTemposLectivosGravados(IDAnoLectivo As Integer, IDEscolaAgrupamento As Integer) As Boolean

            ' The join ties slots to an agrupamento through their level link. Whole rows are
            ' loaded, but only their count is used.
            Dim dsTempos As DataSet = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                                        .InnerJoin(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Pk_EscolasAgrupamentoNivelEnsinoColumn, InovarDal.DALIDENT.AnoLectivoTempoLectivo.Fk_EscolaAgrupamentoNivelEnsinoColumn) _
                                        .Where(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo).IsEqualTo(IDAnoLectivo) _
                                        .And(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Columns.Fk_EscolaAgrupamento).IsEqualTo(IDEscolaAgrupamento).ExecuteDataSet()

            If dsTempos.Tables(0).Rows.Count = 0 Then Return False
            Return True
        End Function

        Public Shared Sub GravaParametrosNovoAnoLectivo(IDEscola As Integer, NovoAnoLectivo As Integer)
            ' The source of every copied row is the year immediately before the new one.
            Dim AnoLectivoCopia As Integer = NovoAnoLectivo - 1


            ' The guard loads the first area row of the new year with no school filter. Once any
            ' school has areas for that year, the whole copy is skipped for every school.
            Dim dsAreas As New InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro, NovoAnoLectivo)

            ' Se já estão preenchidos sai para não voltar a inserir duplicados
            If Not dsAreas.IsNew Then
                Exit Sub
            End If
            ' Copies the previous year's areas of this school one by one. Each copy gets a new
            ' key, so old keys must be remapped below.
            Dim dsAreasCopia As DataSet = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Schema) _
                                        .Where(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(AnoLectivoCopia) _
                                        .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()
            For Each Area As DataRow In dsAreasCopia.Tables(0).Rows
                Dim NovoArea As New InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina

                NovoArea.Fk_Escola = IDEscola
                NovoArea.Codigo = Area("Codigo")
                NovoArea.AbreviaturaArea = Area("AbreviaturaArea")
                NovoArea.DescricaoArea = Area("DescricaoArea")
                NovoArea.Fk_NivelEnsino = Area("FK_NivelEnsino")
                NovoArea.AnoLectivoAreaParametro = NovoAnoLectivo
                NovoArea.Save()
            Next

            ' The previous year's parameters are filtered by year and application item, not by
            ' school. They are ordered by OrdemParametro so the new rows are inserted in the same
            ' order.
            Dim dsParBase = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Schema) _
                .Where(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AnoLectivoParametro).IsEqualTo(AnoLectivoCopia) _
                .And(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.AppItem).IsEqualTo(AppItem.MilaLia) _
                .OrderAsc(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.OrdemParametro).ExecuteDataSet() _
                .Tables(0)

            ' The old parameter keys drive a single IN query for all their year-level availability
            ' rows, which are then matched in memory.
            Dim idsParametros = dsParBase.Distinct(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina)

            Dim cargas As List(Of InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar) = (New InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolarCollection) _
                    .Where(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar.Columns.Fk_Parametro, SubSonic.Comparison.In, idsParametros) _
                    .Load() _
                    .GetList()

            For Each _rowPar As DataRow In dsParBase.Rows
                ' Keeps the old key so its availability rows can be found after the new parameter
                ' gets its own key.
                Dim _oldId = _rowPar.Try(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.Pk_ParametroCurriculoDisciplina, 0)
                Dim _areaAntigaId = 0
                ' Maps the old area to its copy in the new year: the new-year area of this school
                ' with the same code, abbreviation, description and level. _areaAntigaId ends up
                ' holding that new area's key, or 0 when the old area is gone or no copy matches.
                ' For example, an old parameter in area 7 is linked to whichever new-year area has
                ' area 7's four values.
                If _rowPar("FK_AreaParametroCurriculoDisciplina") <> 0 Then
                    Dim _area As New InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina(_rowPar("FK_AreaParametroCurriculoDisciplina"))
                    If Not _area.IsNew Then
                        Dim ds = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Pk_AreaParametroCurriculoDisciplina) _
                                .From(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Schema) _
                                .Where(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.AnoLectivoAreaParametro).IsEqualTo(NovoAnoLectivo) _
                                .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Codigo).IsEqualTo(_area.Codigo) _
                                .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.AbreviaturaArea).IsEqualTo(_area.AbreviaturaArea) _
                                .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.DescricaoArea).IsEqualTo(_area.DescricaoArea) _
                                .And(InovarDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina.Columns.Fk_NivelEnsino).IsEqualTo(_area.Fk_NivelEnsino) _
                                .ExecuteDataSet()
                        If ds.Tables(0).Rows.Count() <> 0 Then
                            _areaAntigaId = ds.Tables(0).Rows(0)(0)
                        End If
                    End If
                End If

                ' The new parameter is saved before its availability rows so that
                ' Pk_ParametroCurriculoDisciplina is set when they reference it.
                Dim _np As New InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina()
                _np.Fk_MatrizCurricular = _rowPar("FK_MatrizCurricular")
                _np.Parametro = _rowPar("Parametro")
                _np.Fk_AreaParametroCurriculoDisciplina = _areaAntigaId
                _np.AnoLectivoParametro = NovoAnoLectivo
                _np.OrdemParametro = _rowPar.Try(InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplina.Columns.OrdemParametro, 0)
                _np.Save()

                ' Selects, in memory, the availability rows of the old parameter.
                Dim _temp = cargas.FindAll(Function(x) x.Fk_Parametro = _oldId)

                ' Each availability row is duplicated for the new parameter, keeping its
                ' Disponivel flag and school year.
                For Each car In _temp
                    Dim _n As New InovarDal.DALENSINOBASICO.ParametroCurriculoDisciplinaAnoEscolar
                    _n.Fk_Parametro = _np.Pk_ParametroCurriculoDisciplina
                    _n.Disponivel = car.Disponivel
                    _n.Fk_AnoEscolar = car.Fk_AnoEscolar
                    _n.Save()
                Next
            Next
        End Sub

        Private Sub GravaAlineasNovoAnoLectivo(IDEscola As Integer, NovoAnoLectivo As Integer)

            ' The grading items are copied from the year before the new one.
            Dim AnoLectivoCopia As Integer = NovoAnoLectivo - 1

            ' As with the areas, the guard looks for any grading item of the new year, from any
            ' school.
            Dim dsAlineas As New InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea(InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.AnoLectivoAlinea, NovoAnoLectivo)

            ' Se já estão preenchidos sai para não voltar a inserir duplicados
            If Not dsAlineas.IsNew Then
                Exit Sub
            End If

            ' Reads the previous year's grading items of this school only.
            Dim dsAlineasCopia As DataSet = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea.Schema) _
                                        .Where(InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.AnoLectivoAlinea).IsEqualTo(AnoLectivoCopia) _
                                        .And(InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet()

            For Each Linha As DataRow In dsAlineasCopia.Tables(0).Rows
                ' The entity is built from key 0, so each Save inserts a new row.
                Dim NovaAlinea As New InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea(0)

                ' Valor, Descricao and the level are converted directly with CStr and CInt, so a
                ' DBNull in any of them raises InvalidCastException. Only Activa has a default,
                ' False, through Try.
                NovaAlinea.Valor = CStr(Linha("Valor"))
                NovaAlinea.Descricao = CStr(Linha("Descricao"))
                NovaAlinea.Fk_NivelEnsino = CInt(Linha("FK_NivelEnsino"))
                NovaAlinea.Fk_Escola = IDEscola
                NovaAlinea.AnoLectivoAlinea = NovoAnoLectivo
                NovaAlinea.Activa = Linha.Try(Of Boolean)(InovarDal.DALENSINOBASICO.TabelaAvaliacaoAlinea.Columns.Activa, False)
                NovaAlinea.Save()
            Next


        End Sub
        Public Function DaTemposLectivos(idEscolaAgrupamento As Integer, IDAnoLectivo As Integer, idNivelEnsino As Integer) As List(Of BriteRix.DALDTOs.DTOTemposLectivos)
            ' The joined SELECT is built by SubSonic, and the WHERE clause is appended as
            ' parameterised SQL. The agrupamento filter uses the qualified column name and is
            ' executed through SQL.Q. The result maps by name onto DTOTemposLectivos.
            Dim _lista = SQL.Q(BdItem.MilaLia, InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                                        .InnerJoin(InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Pk_EscolasAgrupamentoNivelEnsinoColumn, InovarDal.DALIDENT.AnoLectivoTempoLectivo.Fk_EscolaAgrupamentoNivelEnsinoColumn).BuildSqlStatement() & " WHERE " & InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_AnoLectivo & " = @IDAnoLectivo  AND " & InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Fk_EscolaAgrupamentoColumn.QualifiedName & " = @idEscolaAgrupamento  AND " & InovarDal.DALIDENT.EscolasAgrupamentoNivelEnsino.Columns.Fk_NivelEnsino & " = @idNivelEnsino ",
                                Parameter("IDAnoLectivo", IDAnoLectivo), Parameter("idEscolaAgrupamento", idEscolaAgrupamento), Parameter("idNivelEnsino", idNivelEnsino)).ToTypedList(Of BriteRix.DALDTOs.DTOTemposLectivos)()
            ' When the year, agrupamento and level have no slots, the school-wide template is
            ' returned instead, so callers never get an empty list just because a level is
            ' missing.
            If _lista.Count > 0 Then Return _lista
            Return DaListaTemposLectivosDefault()
        End Function
        Public Function DaListaTemposLectivosDefault() As List(Of BriteRix.DALDTOs.DTOTemposLectivos)
            ' Template slots are the rows with level link 0. Seeding copies them when the previous
            ' year has nothing, and GravaTemposLectivosDefault edits them.
            Return InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Schema) _
                          .Where(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino).IsEqualTo(0).ExecuteTypedList(Of BriteRix.DALDTOs.DTOTemposLectivos)()
        End Function
        Public Function DaTemposLectivos(Optional pkTurma As Integer = 0) As List(Of BriteRix.DALDTOs.DTOTemposLectivos)
            Dim _pkEscola As Integer = 0
            Dim _pkNivel As Integer = 0
            Dim _pkAno As Integer = 0

            ' Without a class, the year with Activo = 1 is taken from any school, and school and
            ' level stay 0. The three-argument overload then returns rows only if link rows with
            ' those zero values exist, and otherwise returns the template.
            If pkTurma = 0 Then
                Dim _ano As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Activo, 1)
                _pkAno = _ano.Pk_AnoLectivo
            Else
                ' With a class, the school comes from the class, the level from the class's year
                ' name, and the year key from the class's year number (looked up without a school
                ' filter).
                Dim _turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
                Dim _nomeAno As New InovarDal.DALIDENT.NomeAnoEscolar(_turma.Fk_Ano)
                Dim _ano As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, _turma.AnoLectivo)
                _pkEscola = _turma.Fk_Escola
                _pkNivel = _nomeAno.Fk_NivelEnsino
                _pkAno = _ano.Pk_AnoLectivo
            End If

            Return DaTemposLectivos(_pkEscola, _pkAno, _pkNivel)
        End Function
        ''' <summary>
        ''' Retorna os tempos lectivos da turma ou da escola
        ''' </summary>
        Public Function DaListaTemposTurmaOuEscola(pkturma As Integer) As Dictionary(Of Integer, DALDTOs.DTOTempoLectivo)

            ' Keyed by slot number. A later row with the same Tempo replaces an earlier one.
            Dim _return As New Dictionary(Of Integer, DALDTOs.DTOTempoLectivo)

            ' Without a class, the template slots are used. With a class, its own
            ' TempoLectivoTurma rows are used. In both cases slots missing a start or end hour are
            ' dropped before sorting by Tempo.
            If pkturma = 0 Then
                Dim _lista = DaListaTemposLectivosDefault()
                Dim _listaOrdenada = _lista.Where(Function(x) x.HoraInicio <> "" AndAlso x.HoraTermo <> "").OrderBy(Function(x) x.Tempo)

                For Each _tl In _listaOrdenada
                    ' The value carries the template slot's key here and the class slot's key in
                    ' the other branch, so the key's meaning depends on pkturma.
                    _return(_tl.Tempo) = New DALDTOs.DTOTempoLectivo(_tl.PK_AnoLectivoTempoLectivo, _tl.HoraInicio, _tl.HoraTermo, _tl.Tempo)
                Next
            Else
                Dim _lista = (New InovarDal.DALENSINOBASICO.TempoLectivoTurmaCollection()).Where(InovarDal.DALENSINOBASICO.TempoLectivoTurma.Columns.Fk_Turma, pkturma).Load()
                Dim _listaOrdenada = _lista.Where(Function(x) x.HoraInicio <> "" AndAlso x.HoraTermo <> "").OrderBy(Function(x) x.Tempo)

                For Each _tl In _listaOrdenada
                    _return(_tl.Tempo) = New DALDTOs.DTOTempoLectivo(_tl.Pk_TempoLectivoTurma, _tl.HoraInicio, _tl.HoraTermo, _tl.Tempo)
                Next
            End If

            Return _return
        End Function

        Public Sub GravaTemposLectivosDefault(tempos As List(Of BriteRix.DALDTOs.DTOTemposLectivos))
            ' Updates only template rows that already exist; no rows are added. An input entry
            ' whose Tempo has no template row is ignored, and a template row with no input entry
            ' keeps its hours.
            Dim _lista = (New InovarDal.DALIDENT.AnoLectivoTempoLectivoCollection()).Where(InovarDal.DALIDENT.AnoLectivoTempoLectivo.Columns.Fk_EscolaAgrupamentoNivelEnsino, 0).Load()
            For Each _tl In _lista
                ' If the input holds the same Tempo twice, First makes the first entry win.
                Dim _tempoLectivo = tempos.Where(Function(x) x.Tempo = _tl.Tempo)
                If _tempoLectivo.Count = 0 Then Continue For
                _tl.HoraInicio = _tempoLectivo.First.HoraInicio
                _tl.HoraTermo = _tempoLectivo.First.HoraTermo
            Next
            ' Saves all loaded template rows in one batch, including the unchanged ones.
            _lista.BatchSave()
        End Sub

        ''' <summary>
        ''' O último parâmetro destina-se  a obter os limites de até a parte intercalar
        ''' </summary>
        ''' <param name="periodos">Lista de periodos</param>
        ''' <param name="anoLectivo">Ano letivo</param>
        ''' <returns>Listas de ranges de datas</returns>
        Public Function DaLimitesDatasPeriodosIntercalares(periodos As IEnumerable(Of Integer), anoLectivo As Integer, idTurma As Integer) As List(Of Tuple(Of Date, Date))
            ' One (min, max) pair per requested period, in the order of the input. Each pair uses
            ' the class's intermediate end date where one exists.
            Dim _return As New List(Of Tuple(Of Date, Date))

            For Each periodo In periodos
                ' Passing a one-element array makes the range cover exactly that period. A period
                ' unknown to the class leaves the list empty, and Min then throws
                ' InvalidOperationException.
                Dim _dt = DaDataMinimaMaximaPeriodos({periodo}, anoLectivo, True, idTurma) 'inicio/fimIntercalar da turma
                _return.Add(Tuple.Create(_dt.Min(), _dt.Max()))
            Next

            Return _return
        End Function

        Public Function DaDataMinimaMaximaPeriodos(periodos As IEnumerable(Of Integer), anoLectivo As Integer) As List(Of Date)
            ' Reads the year row of school key 1 only.
            Dim _ano As InovarDal.DALIDENT.AnoLectivo = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                                                        .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
                                                        .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo) _
                                                        .ExecuteSingle(Of InovarDal.DALIDENT.AnoLectivo)()


            ' A missing year gives today's date twice rather than an error.
            If _ano Is Nothing Then Return New Date() {Now.Date, Now.Date}.ToList()

            Dim _dicDatas As New Dictionary(Of Integer, Date())
            Dim _f1P As Date = _ano.P1DataFim
            Dim _f2P As Date = _ano.P2DataFim
            Dim _f3P As Date = _ano.P3DataFim
            _dicDatas(1) = {_ano.P1DataInicio, _f1P}
            _dicDatas(2) = {_ano.P2DataInicio, _f2P}
            _dicDatas(3) = {_ano.P3DataInicio, _f3P}

            ' Periods other than 1 to 3 are skipped. If every requested period is skipped, Min and
            ' Max on the empty list throw. For periods {1, 3}, the result is the smallest and
            ' largest of P1 start, P1 end, P3 start and P3 end.
            Dim datas As New List(Of Date)
            For Each periodo As Integer In periodos
                If Not _dicDatas.ContainsKey(periodo) Then Continue For
                datas.AddRange(_dicDatas(periodo))
            Next
            Return {datas.Min(), datas.Max()}.ToList
        End Function

        ''' <summary>
        ''' O último parâmetro destina-se  a obter os limites de até a parte intercalar
        ''' </summary>
        ''' <param name="periodos">Lista de periodos</param>
        ''' <param name="anoLectivo">Ano letivo</param>
        ''' <returns>Listas de ranges de datas</returns>
        Public Function DaDataMinimaMaximaPeriodos(periodos As IEnumerable(Of Integer), anoLectivo As Integer, intercalares As Boolean, idTurma As Integer) As List(Of Date)

            ' A period number above 3 switches to the semester configuration, where periods are
            ' identified by the Id values stored in the class's data.
            If periodos.Any(Function(x) x > 3) Then
                ' Se tiver períodos superiores a 3 significa que tem semestres e assim vai buscar os períodos intercalares pelo 
                'configTurmaAvaliacao:semestres.periodos
                Dim serv As New DadosExtraTurmaService
                Dim configsemestre As InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres = serv.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
                'Se entrar aqui: Tenho que abstrair todos os periodos da turma
                Dim periodosList As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo) = configsemestre.Periodos.FindAll(Function(x) periodos.Contains(x.Id))

                ' An intermediate period takes the start date of its base period, so its range
                ' runs from the base start to its own end. The change is made to the loaded
                ' objects only and is not saved.
                For Each periodo In periodosList
                    If periodo.Intercalar = False Then Continue For
                    Dim _idOrgPeriodo = periodo.IdOrganizacaoPeriodoBase 'Id do periodo de origem
                    Dim _orgPeriodoPai = configsemestre.Periodos.FirstOrDefault(Function(x) x.Id = _idOrgPeriodo) 'Periodo de origem
                    periodo.Inicio = _orgPeriodoPai.Inicio
                Next

                Dim ldata As List(Of Date) = periodosList.Select(Function(x) x.Inicio).ToList()
                ldata.AddRange(periodosList.Select(Function(x) x.Fim).ToList())
                ' Year-1900 dates mean "not set" and are removed before taking the extremes, so
                ' they never become the minimum.
                ldata.RemoveAll(Function(x) x.Year = 1900)

                Return New Date() {ldata.Min(), ldata.Max()}.ToList
            Else

                ' Reads the per-class configuration, which holds the dates for periods 1 to 3.
                Dim _conf As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = (New DadosExtraTurmaService()).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(idTurma)
                Dim _dicDatas As New Dictionary(Of Integer, Date())
                Dim _f1P As Date = _conf.Fim1P
                Dim _f2P As Date = _conf.Fim2P
                Dim _f3P As Date = _conf.Fim3P

                ' With intercalares set, each end date is replaced by the intermediate date
                ' whenever EData accepts it. For example, requesting {2} with a valid Intercalar2P
                ' gives the range from Inicio2P to Intercalar2P.
                If intercalares Then
                    Dim _uService As New GLOBAL_.UtilService
                    If _uService.EData(_conf.Intercalar1P) Then _f1P = _conf.Intercalar1P
                    If _uService.EData(_conf.Intercalar2P) Then _f2P = _conf.Intercalar2P
                    If _uService.EData(_conf.Intercalar3P) Then _f3P = _conf.Intercalar3P
                End If

                _dicDatas(1) = {_conf.Inicio1P, _f1P}
                _dicDatas(2) = {_conf.Inicio2P, _f2P}
                _dicDatas(3) = {_conf.Inicio3P, _f3P}

                Dim datas As New List(Of Date)
                ' Unknown period numbers are skipped, as in the two-argument overload, and an
                ' empty selection makes Min throw.
                For Each periodo As Integer In periodos
                    If Not _dicDatas.ContainsKey(periodo) Then Continue For
                    datas.AddRange(_dicDatas(periodo))
                Next

                Return New Date() {datas.Min(), datas.Max()}.ToList
            End If

        End Function


        Public Function Get_PeriodoActivo(pkEscola As Integer) As Integer
            ' Active period of the school's active year. The active-year rule matches
            ' DaPKAnoLectivoActivo's first query, but there is no fallback here.
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.PeriodoActivo) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .And(InovarDal.DALIDENT.AnoLectivo.Columns.Activo).IsNotEqualTo(0) _
                   .ExecuteScalar(Of Integer)()
        End Function

        Public Function Get_PeriodoActivoDoAno(pkEscola As Integer, AnoLectivo As Integer) As Integer
            ' Active period of a given year number of the school.
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.PeriodoActivo) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                   .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(AnoLectivo) _
                   .ExecuteScalar(Of Integer)()
        End Function

        Public Function DaDatasPeriodoAnoLectivo(periodo As Integer,
                                           anoLectivo As Integer,
                                           Optional intercalar As Boolean = False) As List(Of Date)

            ' Reads the year row of school key 1 only.
            Dim _ano = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                       .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
                       .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo) _
                       .ExecuteSingle(Of InovarDal.DALIDENT.AnoLectivo)()

            ' Both defaults are Now, with the time of day included, and they are returned
            ' unchanged when the year is missing or the period is not 1, 2 or 3.
            Dim datas As List(Of Date) = {Now, Now}.ToList

            If _ano Is Nothing Then Return datas


            Select Case periodo
                Case 1
                    datas(0) = _ano.P1DataInicio
                    ' The intercalar flag swaps only the end date, and the start stays the period
                    ' start.
                    datas(1) = If(intercalar, _ano.P1DataFimIntercalar, _ano.P1DataFim)
                Case 2
                    datas(0) = _ano.P2DataInicio
                    datas(1) = If(intercalar, _ano.P2DataFimIntercalar, _ano.P2DataFim)
                Case 3
                    datas(0) = _ano.P3DataInicio
                    datas(1) = If(intercalar, _ano.P3DataFimIntercalar, _ano.P3DataFim)
            End Select

            Return datas
        End Function

        Public Function DaListaDatasPeriodosAnoLectivo(anoLectivo As Integer) As List(Of Date)
            ' Flattens the six period dates into one chronologically sorted list. The list is
            ' empty when the year is missing.
            Dim _dicDatas As Dictionary(Of Integer, Tuple(Of Date, Date)) = DaDatasPeriodosAnoLectivo(anoLectivo, False)

            Return _dicDatas.SelectMany(Function(x As KeyValuePair(Of Integer, Tuple(Of Date, Date))) New Date() {x.Value.Item1, x.Value.Item2}).OrderBy(Function(x) x).ToList
        End Function

        Public Function DaListaDatasPeriodosAnoLectivoIntercalar(anoLectivo As Integer) As List(Of Date)
            ' Same flattening, with each period's intermediate end date in place of its end date.
            Dim _dicDatas As Dictionary(Of Integer, Tuple(Of Date, Date)) = DaDatasPeriodosIntercalaresAnoLectivo(anoLectivo)

            Return _dicDatas.SelectMany(Function(x As KeyValuePair(Of Integer, Tuple(Of Date, Date))) New Date() {x.Value.Item1, x.Value.Item2}).OrderBy(Function(x) x).ToList
        End Function

        Public Function DaDatasPeriodosAnoLectivo(anoLectivo As Integer, Optional intercalar As Boolean = False) As Dictionary(Of Integer, Tuple(Of Date, Date))
            Dim _dic As New Dictionary(Of Integer, Tuple(Of Date, Date))

            ' Reads the year row of school key 1 only.
            Dim _ano = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                       .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Fk_Escola).IsEqualTo(1) _
                       .And(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo) _
                       .ExecuteSingle(Of InovarDal.DALIDENT.AnoLectivo)()

            ' A missing year returns an empty dictionary. Callers that index it directly, such as
            ' DaListaDatasPeriodos, then fail.
            If _ano Is Nothing Then Return _dic

            ' Each entry pairs a period's start with its end, or with its intermediate end when
            ' intercalar is set.
            _dic(1) = Tuple.Create(_ano.P1DataInicio, If(intercalar, _ano.P1DataFimIntercalar, _ano.P1DataFim))
            _dic(2) = Tuple.Create(_ano.P2DataInicio, If(intercalar, _ano.P2DataFimIntercalar, _ano.P2DataFim))
            _dic(3) = Tuple.Create(_ano.P3DataInicio, If(intercalar, _ano.P3DataFimIntercalar, _ano.P3DataFim))

            Return _dic
        End Function

        Public Function DaDatasPeriodosIntercalaresAnoLectivo(anoLectivo As Integer) As Dictionary(Of Integer, Tuple(Of Date, Date))
            ' The intermediate variant is the general method with intercalar forced to True.
            Return DaDatasPeriodosAnoLectivo(anoLectivo, True)
        End Function

        Public Shared Function HasDataIntercalar(periodo As Integer, pkTurma As Integer) As Boolean
            Dim _service As New DadosExtraTurmaService()
            ' Reads the class's evaluation configuration by class key.
            Dim _conf As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = _service.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(pkTurma)

            ' Period 1, 2 or 3 has an intermediate date when its stored value differs from the
            ' year-1900 placeholder.
            Dim _data As Tuple(Of Integer, Boolean)() =
            {
                Tuple.Create(1, _conf.Intercalar1P <> #01/01/1900#),
                Tuple.Create(2, _conf.Intercalar2P <> #01/01/1900#),
                Tuple.Create(3, _conf.Intercalar3P <> #01/01/1900#)
            }

            Dim datasIntercalares As Dictionary(Of Integer, Boolean) = _data.ToDictionary(Function(k) k.Item1, Function(v) v.Item2)

            ' Any period outside 1 to 3 yields False through the Try default.
            Return datasIntercalares.Try(periodo, False)
        End Function

        Public Function Get_AnoLectivo(pkEscola As Integer, anoLectivo As Integer) As InovarDal.DALIDENT.AnoLectivo
            ' GravaDadosAnoLectivo treats an IsNew result as a year that is not stored yet.
            Return New InovarDal.DALIDENT.AnoLectivo(DaPKAnoLectivoAno(pkEscola, anoLectivo))
        End Function
        Public Function Get_AnoLectivo(anoLectivo As Integer) As InovarDal.DALIDENT.AnoLectivo
            ' Shortcut for school key 1.
            Return Get_AnoLectivo(1, anoLectivo)
        End Function
        Public Function GetAnoLectivoActivo(pkEscola As Integer) As Integer
            ' Two round trips: the active year's key, resolved with its ModifiedOn fallback, and
            ' then that key's Ano.
            Return InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                   .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                   .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Pk_AnoLectivo).IsEqualTo(DaPKAnoLectivoActivo(pkEscola)) _
                   .ExecuteScalar(Of Integer)()
        End Function
        ''' <summary>
        ''' Devolve as datas limite do ano lectivo activo da escola
        ''' </summary>
        Public Function GetDatasLimitesDoAnoLectivoAtivo(idTurma As Integer) As AnoLectivoComLimites

            ' Always uses the active year of school key 1, whatever school the class belongs to.
            Dim pkAno = DaPKAnoLectivoActivo(1)

            Return DaDatasLimitesDoAnoLectivoPeloId(pkAno, idTurma)
        End Function
        ''' <summary>
        ''' Devolve as datas limite de um ano lectivo
        ''' </summary>
        Public Function DaDatasLimitesDoAnoLectivoPeloId(idAnoLetivo As Integer, idTurma As Integer) As AnoLectivoComLimites
            ' Without a class, the limits are P1 start and P3 end of the year row, with
            ' Date.MinValue for an empty date. A missing row gives an empty result with AnoLectivo
            ' 0. With a class, the class's own limits are returned.
            If idTurma = 0 Then
                Dim _reg As New InovarDal.DALIDENT.AnoLectivo(idAnoLetivo)
                If _reg.IsNew Then Return New AnoLectivoComLimites
                Return New AnoLectivoComLimites(_reg.Ano, If(_reg.P1DataInicioHasValue, _reg.P1DataInicio, Date.MinValue), If(_reg.P3DataFimHasValue, _reg.P3DataFim, Date.MinValue))
            Else
                Return GLOBAL_.AnoLetivoService.GetDatasLimitesDaTurma(AppItem.MilaLia, idTurma)
            End If
        End Function

        Public Function DaDatasLimitesDoAnoLectivo(anoLectivo As Integer, idTurma As Integer) As AnoLectivoComLimites
            If idTurma = 0 Then
                ' Filters by year number with no school filter and reads the first returned row.
                ' Empty date columns become Date.MinValue through Try.
                Dim _dt As DataTable =
                        InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.P1DataInicio, InovarDal.DALIDENT.AnoLectivo.Columns.P3DataFim) _
                        .From(InovarDal.DALIDENT.AnoLectivo.Schema) _
                        .Where(InovarDal.DALIDENT.AnoLectivo.Columns.Ano).IsEqualTo(anoLectivo) _
                        .OrderDesc(InovarDal.DALIDENT.AnoLectivo.Columns.Ano) _
                        .ExecuteDataSet().Tables(0)
                If _dt.Rows.Count = 0 Then Return New AnoLectivoComLimites
                Return New AnoLectivoComLimites With
                    {
                        .AnoLectivo = anoLectivo,
                        .Inicio = _dt.Rows(0).Try(Of Date)(InovarDal.DALIDENT.AnoLectivo.Columns.P1DataInicio, Date.MinValue),
                        .Termo = _dt.Rows(0).Try(Of Date)(InovarDal.DALIDENT.AnoLectivo.Columns.P3DataFim, Date.MinValue)
                    }
            Else
                Return GLOBAL_.AnoLetivoService.GetDatasLimitesDaTurma(AppItem.MilaLia, idTurma)
            End If
        End Function

        Public Function DaDatasLimitesDoAnoLectivoPelaData(data As Date, idTurma As Integer) As AnoLectivoComLimites
            If idTurma = 0 Then
                ' Date.MinValue is replaced by the year-1900 date because SQL Server datetime
                ' cannot store year 1, and the time part is dropped before filtering.
                Dim _data As Date = If(data = Date.MinValue, #1/1/1900#, data)
                ' Finds the years whose P1 start to P3 end span contains the date, newest first,
                ' and keeps the first. If Inicio or Termo is empty, the filter date stands in for
                ' it.
                Using _dt As DataTable =
                        Q(BdItem.MilaLia, InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.P1DataInicio & " Inicio", InovarDal.DALIDENT.AnoLectivo.Columns.P3DataFim & " Termo",
                                                    InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " AnoLectivo") _
                                                    .From(InovarDal.DALIDENT.AnoLectivo.Schema).BuildSqlStatement() & " WHERE " &
                                                     InovarDal.DALIDENT.AnoLectivo.Columns.P1DataInicio & " <= @dataFiltro  AND " &
                                                     InovarDal.DALIDENT.AnoLectivo.Columns.P3DataFim & " >= @dataFiltro  ORDER BY " & InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " DESC",
                                                     Parameter("dataFiltro", _data.Date))
                    If _dt.Rows.Count = 0 Then Return New AnoLectivoComLimites
                    Return New AnoLectivoComLimites With
                       {
                           .AnoLectivo = _dt.Rows(0).Try("AnoLectivo", 0),
                           .Inicio = _dt.Rows(0).Try("Inicio", _data),
                           .Termo = _dt.Rows(0).Try("Termo", _data)
                       }
                End Using
            Else
                Return GLOBAL_.AnoLetivoService.GetDatasLimitesDaTurma(AppItem.MilaLia, idTurma)
            End If
        End Function

        ''' <summary>
        ''' Obtém o ano letivo entre duas datas, com a máxima coincidência
        ''' </summary>
        ''' <remarks>Se somar ano lectivo = 0, então as datas não fazem sentido</remarks>
        Public Function DaAnoLectivoEntreDatas(dataInicio As Date, dataTermo As Date) As Integer
            Dim _anos = DaAnoLectivosEntreDatas(dataInicio, dataTermo)
            ' The latest matching year, or 0 when no year overlaps the range, which the remarks
            ' treat as meaningless dates.
            Return _anos.GetMax(0)
        End Function

        ''' <summary>
        ''' Obtém os anos lectivos que estão entre as datas
        ''' </summary>
        Public Function DaAnoLectivosEntreDatas(dataInicio As Date, dataTermo As Date) As List(Of Integer)
            ' Standard overlap test: a year matches when it starts on or before the range end and
            ' ends on or after the range start. A range lying entirely between two years matches
            ' nothing.
            Using dt As DataTable = Q(BdItem.MilaLia, InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " AnoLectivo") _
                                                    .From(InovarDal.DALIDENT.AnoLectivo.Schema).BuildSqlStatement() & " WHERE " &
                                                     InovarDal.DALIDENT.AnoLectivo.Columns.P1DataInicio & " <= @dataTermo  AND " &
                                                     InovarDal.DALIDENT.AnoLectivo.Columns.P3DataFim & " >= @dataInicio  ORDER BY " & InovarDal.DALIDENT.AnoLectivo.Columns.Ano & " DESC",
                                                     Parameter("dataTermo", dataTermo.Date),
                                                     Parameter("dataInicio", dataInicio.Date))
                Return dt.Distinct("AnoLectivo")
            End Using
        End Function

        Public Function DaListaDatasPeriodos(anoLectivo As Integer) As List(Of Date)
            Dim _return As New List(Of Date)

            ' The six dates are listed in fixed period order, not sorted. With no year for school
            ' 1 the dictionary is empty and indexing it throws KeyNotFoundException.
            Dim _dic As Dictionary(Of Integer, Tuple(Of Date, Date)) = DaDatasPeriodosAnoLectivo(anoLectivo, False)

            _return.Add(_dic(1).Item1)
            _return.Add(_dic(1).Item2) 'P1 Inicio/Fim
            _return.Add(_dic(2).Item1)
            _return.Add(_dic(2).Item2) 'P2 Inicio/Fim
            _return.Add(_dic(3).Item1)
            _return.Add(_dic(3).Item2) 'P3 Inicio/Fim

            Return _return
        End Function
        Public Function DaListaDatasPeriodosIntercalares(anoLectivo As Integer) As List(Of Date)
            Dim _return As New List(Of Date)

            ' Same fixed order, with intermediate end dates in place of period ends.
            Dim _dic As Dictionary(Of Integer, Tuple(Of Date, Date)) = DaDatasPeriodosIntercalaresAnoLectivo(anoLectivo)

            _return.Add(_dic(1).Item1)
            _return.Add(_dic(1).Item2) 'P1 Inicio/Fim
            _return.Add(_dic(2).Item1)
            _return.Add(_dic(2).Item2) 'P2 Inicio/Fim
            _return.Add(_dic(3).Item1)
            _return.Add(_dic(3).Item2) 'P3 Inicio/Fim

            Return _return
        End Function

        Public Shared Function GetInicioTermoPeriodoAtivo(anoLetivo As Integer, idTurma As Integer) As Tuple(Of Date, Date)
            ' The year is loaded by number with no school filter. A missing year yields a pair of
            ' Date.MinValue.
            Dim _ano As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLetivo)

            If _ano.IsNew Then Return New Tuple(Of Date, Date)(Date.MinValue, Date.MinValue)

            ' Without a class, GetDatasPeriodo chooses the active period's start and end from the
            ' year's own six dates.
            If idTurma = 0 Then Return GLOBAL_.UtilService.GetDatasPeriodo(_ano.PeriodoActivo, _ano.P1DataInicio, _ano.P1DataFim, _ano.P2DataInicio, _ano.P2DataFim, _ano.P3DataInicio, _ano.P3DataFim)

            Dim _turma As New InovarDal.DALENSINOBASICO.Turma(idTurma)
            ' With a class, the active period number still comes from the year, but the six dates
            ' come from the class configuration.
            Dim _conf As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = (New DadosExtraTurmaService()).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(_turma.DadosExtra)

            Return GLOBAL_.UtilService.GetDatasPeriodo(_ano.PeriodoActivo, _conf.Inicio1P, _conf.Fim1P, _conf.Inicio2P, _conf.Fim2P, _conf.Inicio3P, _conf.Fim3P)
        End Function

        Public Shared Function GetInicioTermoPeriodoAtivo(anoLetivo As Integer) As Tuple(Of Date, Date)
            Dim _ano As New InovarDal.DALIDENT.AnoLectivo(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, anoLetivo)

            If _ano.IsNew Then Return New Tuple(Of Date, Date)(Date.MinValue, Date.MinValue)

            ' Same as the class-less branch of the overload above.
            Return GLOBAL_.UtilService.GetDatasPeriodo(_ano.PeriodoActivo, _ano.P1DataInicio, _ano.P1DataFim, _ano.P2DataInicio, _ano.P2DataFim, _ano.P3DataInicio, _ano.P3DataFim)
        End Function
        Public Function DaPeriodo(anoLectivo As Integer, data As Date) As Integer
            Dim _ano = Get_AnoLectivo(anoLectivo)

            ' Each period here runs from its start to the day before the next period's start, so a
            ' break between periods counts as the earlier one. Any date not matched, including
            ' before P1 or after the year, falls into the Else branch and returns 3.
            If data.IsBetween(_ano.P1DataInicio, _ano.P2DataInicio.AddDays(-1)) Then
                Return 1
            ElseIf data.IsBetween(_ano.P2DataInicio, _ano.P3DataInicio.AddDays(-1)) Then
                Return 2
            Else
                Return 3
            End If
        End Function
        Public Function DaPeriodo_SituacoesMatricula(anoLectivo As Integer, data As Date) As Integer
            Dim _ano = Get_AnoLectivo(anoLectivo)

            ' Unlike DaPeriodo, this uses end dates: period 2 starts the day after P1 ends. A
            ' break between P1 end and P2 start therefore counts as period 2 here, whereas
            ' DaPeriodo counts it as period 1.
            If data.IsBetween(_ano.P1DataInicio, _ano.P1DataFim) Then
                Return 1
            ElseIf data.IsBetween(_ano.P1DataFim.AddDays(1), _ano.P2DataFim) Then
                Return 2
            Else
                Return 3
            End If
        End Function

        Public Function VerificaDatasDoAno(anoLetivo As Integer, dtI1P As Date, dtF1P As Date, dtI2P As Date, dtF2P As Date, dtI3P As Date, dtF3P As Date) As Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo)
            ' Loads each class of the year with its extra data, ordered by year name and
            ' designation. The extra data holds the class's own period dates.
            Dim dt = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, InovarDal.DALENSINOBASICO.Turma.Columns.DadosExtra) _
                        .From(InovarDal.DALENSINOBASICO.Turma.Schema) _
                        .Where(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                        .OrderAsc(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano, InovarDal.DALENSINOBASICO.Turma.Columns.Designacao) _
                        .ExecuteDataSet() _
                        .Tables(0)

            ' Classes in this list are skipped in the loop below.
            Dim turmasProfij = New InovarProfij.TurmasService().DaListaDeTurmasNivelPRofij()

            Dim _dic As New Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo)

            ' Builds the display names of all loaded classes at once, used only for the classes
            ' that get reported.
            Dim _dicNomesTurmas = UtilService.HashNomesTurmas(dt.Distinct(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma), True, " - ", "")
            Dim _mService As New DadosExtraTurmaService

            For Each _rowturma As DataRow In dt.Rows
                Dim pkTurma = _rowturma.Try(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
                If turmasProfij.Contains(pkTurma) Then Continue For
                Dim cTA = _mService.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(_rowturma.Try(Of String)(InovarDal.DALENSINOBASICO.Turma.Columns.DadosExtra, ""))

                ' A class whose first-period start is still the year-1900 placeholder has no dates
                ' of its own and is not checked.
                If cTA.Inicio1P = #01/01/1900# Then Continue For

                Dim err As New DALDTOs.DTOErrosDatasAnoLetivo
                ' Each class date must fall inside the matching proposed period range of the year.
                ' For example, a class Fim2P later than the proposed dtF2P sets Fim2PErrada.
                If cTA.Inicio1P.IsBetween(dtI1P, dtF1P) = False Then err.Inicio1PErrada = True
                If cTA.Fim1P.IsBetween(dtI1P, dtF1P) = False Then err.Fim1PErrada = True

                If cTA.Inicio2P.IsBetween(dtI2P, dtF2P) = False Then err.Inicio2PErrada = True
                If cTA.Fim2P.IsBetween(dtI2P, dtF2P) = False Then err.Fim2PErrada = True

                If cTA.Inicio3P.IsBetween(dtI3P, dtF3P) = False Then err.Inicio3PErrada = True
                If cTA.Fim3P.IsBetween(dtI3P, dtF3P) = False Then err.Fim3PErrada = True

                ' Only classes with at least one flagged date enter the result, keyed by class
                ' key.
                If Not err.HasProblems() Then Continue For

                err.Turma = _dicNomesTurmas.Try(pkTurma, "")
                _dic(pkTurma) = err
            Next

            Return _dic
        End Function

        Public Sub ReajustaDatasNasTurmas(dtI1P As Date, dtF1P As Date, dtI2P As Date, dtF2P As Date, dtI3P As Date, dtF3P As Date,
                                                               lTurmas As Dictionary(Of Integer, DALDTOs.DTOErrosDatasAnoLetivo),
                                                               user As String, ip As String)
            Dim aService As New GLOBAL_.AnoLetivoService()
            ' Delegates to the shared year service, passing this application's item so that it
            ' changes the right set of classes.
            aService.ReajustaDatasNasTurmas(dtI1P, dtF1P, dtI2P, dtF2P, dtI3P, dtF3P, lTurmas, AppItem.MilaLia, user, ip)
        End Sub


        ''' <summary>
        ''' Result holder for a year and its first and last dates. An instance from the empty
        ''' constructor has AnoLectivo 0 and default dates, and the methods above return it to mean
        ''' that no year was found.
        ''' </summary>
        Public Class AnoLectivoComLimites
            Public Property AnoLectivo As Integer
            Public Property Inicio As Date
            Public Property Termo As Date
            Public Sub New()

            End Sub
            Public Sub New(ano As Integer, inicio As Date, termo As Date)
                AnoLectivo = ano
                Me.Inicio = inicio
                Me.Termo = termo
            End Sub
        End Class
    End Class
End Namespace
