' Reads and updates staff records for two areas: leave recalculation over service periods, and the
' positions (cargos) held in a school year, with some profile and salary lookups alongside. Each
' method runs its own query, either as concatenated SQL through SQL.Q with named parameters or
' through the DB.Select builder, and maps rows into DTOs using Try with defaults.
' MigrateCargosDocentesAnoLetivo calls CheckCargoJaExisteAnoLetivoPessoal once before saving
' through PessoalService, so people who already hold the position are skipped. GetFKDocenteDoIdent
' and GetPKPessoal_PeloFKDocente_Alunos link the staff database and the DALIDENT database by
' matching Pessoal.Cf against Professor.NumeroContribuinte.
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper
Imports InovarDal.SubSonicHelper.Utils
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Entities
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal
Imports ICSharpCode.SharpZipLib.Core

Namespace Pessoal
    Partial Public Class PessoalServiceNew
        ''' <summary>
        ''' Returns the open service periods (start date set, no end date) of active, non-deleted
        ''' staff. Teachers ('S') are taken from year AnoParaDoc and non-teachers ('N') from year
        ''' AnoParaNDoc. Both halves are merged by UNION, and each row is marked PassoDone when its
        ''' period key appears in the auxiliary leave-recalculation log.
        ''' </summary>
        Public Function GetPessoalParaRecalcTempServFerias(ByVal AnoParaNDoc As Integer, ByVal AnoParaDoc As Integer) As List(Of DTOTempoServicoRecalcFerias)
            Dim x As New List(Of DTOTempoServicoRecalcFerias)

            Dim strquery As String = ""
            strquery = "SELECT " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & ", " & DALPESSOAL.Me_Acesso.VinculoContinenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.HorarioCompletoColumn.QualifiedName & ", "
            ' HorarioEscola is the sum of the three funding-source hour columns. In SQL a NULL in
            ' any one of them makes the whole sum NULL.
            strquery &= DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc111Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc123Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc242Column.QualifiedName & " AS HorarioEscola, "
            strquery &= DALPESSOAL.PessoalTempoServico.FeriasConcedidasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasAcumuladasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasGozadasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasFaltasColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Fk_VinculoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " "
            strquery &= "FROM " & DALPESSOAL.Tables.PessoalTempoServico & " INNER JOIN "
            strquery &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
            strquery &= DALPESSOAL.Tables.Me_Acesso & " ON " & DALPESSOAL.PessoalTempoServico.Fk_VinculoColumn.QualifiedName & " = " & DALPESSOAL.Me_Acesso.Pk_MEAcessosColumn.QualifiedName & " "
            strquery &= "WHERE (" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & " = @AnoParaDoc) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'S') AND (NOT (" & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " IS NULL)) AND "
            strquery &= "(" & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) "
            ' Both SELECT lists must keep the same columns in the same order for the UNION to
            ' work. UNION also drops rows that are identical across the two halves.
            strquery &= "UNION "


            strquery &= "SELECT " & DALPESSOAL.PessoalTempoServico.Pk_PessoalTempoServicoColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & ", " & DALPESSOAL.Me_Acesso.VinculoContinenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.HorarioCompletoColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc111Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc123Column.QualifiedName & " + " & DALPESSOAL.PessoalTempoServico.HorarioFonteFinanc242Column.QualifiedName & " AS HorarioEscola, "
            strquery &= DALPESSOAL.PessoalTempoServico.FeriasConcedidasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasAcumuladasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasGozadasColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.FeriasFaltasColumn.QualifiedName & ", "
            strquery &= DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.Fk_VinculoColumn.QualifiedName & ", " & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " "
            strquery &= "FROM " & DALPESSOAL.Tables.PessoalTempoServico & " INNER JOIN "
            strquery &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " INNER JOIN "
            strquery &= DALPESSOAL.Tables.Me_Acesso & " ON " & DALPESSOAL.PessoalTempoServico.Fk_VinculoColumn.QualifiedName & " = " & DALPESSOAL.Me_Acesso.Pk_MEAcessosColumn.QualifiedName & " "
            strquery &= "WHERE (" & DALPESSOAL.PessoalTempoServico.AnoColumn.QualifiedName & " = @AnoParaNDoc) AND (" & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & " = 'N') AND (NOT (" & DALPESSOAL.PessoalTempoServico.DataInicioColumn.QualifiedName & " IS NULL)) AND "
            strquery &= "(" & DALPESSOAL.PessoalTempoServico.DataFimColumn.QualifiedName & " IS NULL) AND (" & DALPESSOAL.Pessoal.ActivoColumn.QualifiedName & " <> 0) AND (" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & " = 0) "
            ' In a UNION the ORDER BY applies to the combined result, so teachers and non-teachers
            ' come back interleaved by name.
            strquery &= "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName

            ' Both parameters are always sent, even though each half of the query uses only one of
            ' them.
            Dim dtTemp As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strquery, SQL.Parameter("AnoParaNDoc", AnoParaNDoc), SQL.Parameter("AnoParaDoc", AnoParaDoc))

            '-----VERIFICAR LOGS PARA TER ACESSO AO ULTIMO PASSO DE RECALCULO-----
            Dim strQueryLog As String = "SELECT REPLACE(LEFT(" & DALPESSOAL.D_Log.RegistoLOGColumn.QualifiedName & ", CHARINDEX('; FKPessoal:', " & DALPESSOAL.D_Log.RegistoLOGColumn.QualifiedName & ") - 1), 'Atualizou PK:', '') AS PK "
            strQueryLog &= "FROM " & DALPESSOAL.Tables.D_Log & " "
            strQueryLog &= "WHERE (" & DALPESSOAL.D_Log.TipoLOGColumn.QualifiedName & " = 'RECALCULOU FERIAS CONCEDIDAS AUXILIO') "

            ' The log is read once, before the loop, and then searched in memory for each row, so
            ' the database is not queried per person.
            Dim dtTempLog As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strQueryLog, SQL.EmptyParam)

            For Each dr1 As DataRow In dtTemp.Rows
                Dim DOC As Boolean = False
                ' Trim allows for a padded Docente value. Only an exact "S" counts as a teacher,
                ' and anything else becomes False.
                If Trim(dr1.Try(Of String)("Docente", "")) = "S" Then
                    DOC = True
                End If
                Dim TSPk As Integer = dr1.Try("Pk_PessoalTempoServico", 0)
                Dim PassoDone = False
                'CONFIRMAR SE O PK ESTA NO LOG
                Dim dr2() As DataRow = dtTempLog.Select("PK = '" & TSPk & "'")
                If dr2.Length > 0 Then
                    PassoDone = True
                End If

                ' The constructor is positional. The values after FeriasFaltas are zeros, an empty
                ' absence list and False, and PassoDone is the next-to-last argument. DataFim is
                ' NULL for every row returned, because the WHERE clause requires it.
                x.Add(New DTOTempoServicoRecalcFerias(TSPk, dr1.Try("FK_Pessoal", 0), dr1.Try("NumProc", 0), dr1.Try("Nome", ""), DOC, dr1.Try("FK_Vinculo", 0), dr1.Try("VinculoContinente", ""),
                                                      dr1.Try("Ano", 0), dr1.Try("AnoDescricao", ""), dr1.Try("DataInicio", New Date(1900, 1, 1)).Date, dr1.Try("HorarioCompleto", 0.0),
                                                      dr1.Try("HorarioEscola", 0.0), dr1.Try("FeriasConcedidas", 0), dr1.Try("FeriasAcumuladas", 0), dr1.Try("FeriasGozadas", 0),
                                                      dr1.Try("FeriasFaltas", 0.0), 0, 0, 0, 0.0, New List(Of DTOPessoalTempoServFaltas), False, PassoDone, dr1.Try("DataFim", New Date(1900, 1, 1))))
            Next

            Return x
        End Function

        ''' <summary>
        ''' Finds the DALIDENT professor key for a staff member by matching the staff Cf to the
        ''' professor's NumeroContribuinte through the user–professor link table.
        ''' </summary>
        Public Function GetFKDocenteDoIdent(ByVal FKPessoal As Integer) As Integer
            Try
                Dim pess As New DALPESSOAL.Pessoal(FKPessoal)

                If pess.CfHasValue = False Then
                    ' Returning Nothing from an Integer function yields 0, so "no Cf" and "not
                    ' found" look the same to the caller.
                    Return Nothing
                End If

                Dim NIF As String

                ' CInt turns the value into its plain integer text, which must match how
                ' NumeroContribuinte is stored. A value outside the Integer range throws and ends
                ' in the Catch.
                NIF = CInt(pess.Cf).ToString

                Dim dtIdent As DataSet = DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor).From(DALIDENT.Professor.Schema) _
                             .InnerJoin(DALIDENT.LigacaoUtilizadorProfessor.Fk_ProfessorColumn, DALIDENT.Professor.Pk_ProfessorColumn) _
                             .Where(DALIDENT.Professor.Columns.NumeroContribuinte).IsEqualTo(NIF) _
                             .ExecuteDataSet()


                If dtIdent.Tables(0).Rows.Count = 0 Then
                    Return Nothing
                Else
                    ' When several links exist, only the first row's Fk_Professor is used.
                    Return dtIdent.Tables(0).Rows(0).Try("Fk_Professor", 0)
                End If
            Catch ex As Exception
                ' Any failure also returns 0, so callers cannot tell an error from a missing link.
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Lists each distinct position used in the given school year, ordered by Cargo_Situacao.
        ''' </summary>
        Public Function GetListaCargosDoAno(ByVal AnoLetivo As String) As List(Of DTOCargosDocente)
            Dim lRes As New List(Of DTOCargosDocente)

            Dim dt As DataSet = DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.PessoalCargo.Columns.Fk_Cargo, DALPESSOAL.Me_CargoSituacao_Pd.Columns.CodCargo, DALPESSOAL.Me_CargoSituacao_Pd.Columns.Cargo_Situacao, _
                                          DALPESSOAL.Me_CargoSituacao_Pd.Columns.DesignacaoEscola, DALPESSOAL.Me_CargoSituacao_Pd.Columns.RegistoManual, DALPESSOAL.Me_CargoSituacao_Pd.Columns.DeletedON) _
                .From(DALPESSOAL.PessoalCargo.Schema).InnerJoin(DALPESSOAL.Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn, DALPESSOAL.PessoalCargo.Fk_CargoColumn) _
                .Where(DALPESSOAL.PessoalCargo.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                .OrderAsc(DALPESSOAL.Me_CargoSituacao_Pd.Columns.Cargo_Situacao) _
                .ExecuteDataSet()

            For Each dr As DataRow In dt.Tables.Item(0).Rows
                Dim deleted As Boolean = False
                ' A position counts as deleted whenever DeletedON holds any value. The value
                ' itself is not examined.
                If (dr("DeletedON") Is DBNull.Value = False) Then deleted = True
                ' A missing CodCargo defaults to the text "0", not to an empty string.
                lRes.Add(New DTOCargosDocente(dr.Try("Fk_Cargo", 0), dr.Try(Of String)("CodCargo", "0"), dr.Try(Of String)("Cargo_Situacao", ""), _
                                              dr.Try(Of String)("DesignacaoEscola", ""), dr.Try(Of Boolean)("RegistoManual", False), deleted))
            Next

            Return lRes
        End Function

        Public Function GetListaPessoalCargosDoAno(ByVal AnoLetivo As String, ByVal FKCargo As Integer) As List(Of DTOPessoalCargos)
            Dim lRes As New List(Of DTOPessoalCargos)

            ' DISTINCT applies to the whole selected row. A person with two assignment rows for
            ' the same position but different HorasCargo or ReducaoCL is therefore listed twice.
            Dim dt As DataSet = DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.PessoalCargo.Fk_PessoalColumn.QualifiedName, DALPESSOAL.Pessoal.NumprocColumn.QualifiedName, DALPESSOAL.Pessoal.NomeColumn.QualifiedName, DALPESSOAL.PessoalCargo.HorasCargoColumn.QualifiedName, _
                                          DALPESSOAL.PessoalCargo.Columns.ReducaoCL, DALPESSOAL.PessoalCargo.Fk_CargoColumn.QualifiedName) _
                .From(DALPESSOAL.PessoalCargo.Schema).InnerJoin(DALPESSOAL.Me_CargoSituacao_Pd.Pk_CargoSituacaoPDColumn, DALPESSOAL.PessoalCargo.Fk_CargoColumn) _
                .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.PessoalCargo.Fk_PessoalColumn) _
                .Where(DALPESSOAL.PessoalCargo.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                .And(DALPESSOAL.PessoalCargo.Columns.Fk_Cargo).IsEqualTo(FKCargo) _
                .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome) _
                .ExecuteDataSet()

            For Each dr As DataRow In dt.Tables.Item(0).Rows
                ' Rows are built with key 0 and empty text fields. Only the person, position,
                ' process number, name, hours and ReducaoCL come from the query.
                lRes.Add(New DTOPessoalCargos(0, dr.Try("FK_Pessoal", 0), dr.Try("Fk_Cargo", 0), True, dr.Try("NumProc", 0), dr.Try("Nome", ""), _
                               "", "", "", "", dr.Try("HorasCargo", 0.0), dr.Try("ReducaoCL", 0.0)))
            Next

            Return lRes
        End Function

        ''' <summary>
        ''' Returns the subset of the given staff keys that already hold FKCargo in AnoLetivo.
        ''' </summary>
        Public Function CheckCargoJaExisteAnoLetivoPessoal(ByVal ListaPksPessoal As List(Of Integer), ByVal FKCargo As Integer, ByVal AnoLetivo As String) As List(Of Integer)
            Dim lRes As New List(Of Integer)

            ' Returning early avoids sending an IN clause with an empty list, which SQL does not
            ' accept.
            If ListaPksPessoal.Count = 0 Then
                Return lRes
            End If

            Dim DT As DataSet = DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.PessoalCargo.Fk_PessoalColumn.QualifiedName) _
                .From(DALPESSOAL.PessoalCargo.Schema) _
                .Where(DALPESSOAL.PessoalCargo.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                .And(DALPESSOAL.PessoalCargo.Columns.Fk_Cargo).IsEqualTo(FKCargo) _
                .And(DALPESSOAL.PessoalCargo.Columns.Fk_Pessoal).In(ListaPksPessoal) _
                .ExecuteDataSet


            ' The result comes straight from the Fk_Pessoal column, so it can only contain keys
            ' that were passed in.
            lRes = DT.Tables(0).ColumnAsList("Fk_Pessoal")

            Return lRes
        End Function

        ''' <summary>
        ''' Copies position assignments into the target school year for everyone in Ldto who does
        ''' not yet hold FKCargo in that year.
        ''' </summary>
        Public Sub MigrateCargosDocentesAnoLetivo(ByVal Ldto As List(Of DTOPessoalCargos), ByVal FKCargo As Integer, ByVal Anocivil As Integer, ByVal AnoLetivo As String, ByVal UtilizadorLOG As String)
            Dim sc As New PessoalService

            ' The existing holders are fetched once for the distinct keys in Ldto. The list is not
            ' updated inside the loop, so two entries for the same new person are both saved.
            Dim listapessoal As List(Of Integer) = CheckCargoJaExisteAnoLetivoPessoal(Ldto.Select(Function(x) x.FK_Pessoal).Distinct.ToList, FKCargo, AnoLetivo)

            For Each dto As DTOPessoalCargos In Ldto
                If (listapessoal.Contains(dto.FK_Pessoal)) Then
                    'Goes here on duplicate value
                Else
                    ' The key is reset to 0 and the year and position fields are overwritten, so
                    ' the entry is rebuilt for the target year rather than kept as the original
                    ' assignment.
                    dto.PK_PessoalCargo = 0
                    dto.Ano_Civil = Anocivil
                    dto.Ano_Lectivo = AnoLetivo
                    dto.FK_Cargo = FKCargo
                    ' The dates are built as dd-MM-yyyy text from the first four characters of
                    ' AnoLetivo. For "2023/2024" this gives 01-09-2023 to 31-08-2024. In VB, +
                    ' binds tighter than &, so the year plus 1 is added before the text is joined.
                    ' A non-numeric prefix makes CInt throw.
                    dto.Data_Inicio = "01-09-" & Left(AnoLetivo, 4)
                    dto.Data_Termo = "31-08-" & CInt(Left(AnoLetivo, 4)) + 1
                    ' Each entry is saved on its own as a one-item list, so an entry that fails
                    ' does not undo the saves made before it.
                    sc.GravaCargosSituacaoPessoal(New List(Of DTOPessoalCargos) From {dto}, UtilizadorLOG)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The record is loaded without an existence check, so an unknown key returns whatever the
        ''' empty entity holds.
        ''' </summary>
        Public Function GetNumeroProcessoNome(ByVal FKPessoal As Integer) As Tuple(Of Integer, String)
            Dim Pess As New DALPESSOAL.Pessoal(FKPessoal)
            Return Tuple.Create(Pess.Numproc, Pess.Nome)
        End Function

        ''' <summary>
        ''' Does the reverse of GetFKDocenteDoIdent: from a DALIDENT professor key it finds the
        ''' staff key through the shared tax number. It returns 0 when the professor does not exist
        ''' or has no usable number.
        ''' </summary>
        Public Function GetPKPessoal_PeloFKDocente_Alunos(ByVal FKDocente As Integer) As Integer
            Dim Identdoccente As New DALIDENT.Professor(FKDocente)
            If Identdoccente.IsNew = True Then
                Return 0
            Else
                ' The number must be present, numeric, and neither "" nor "0" before it is used
                ' for lookup. Blank numbers therefore never match some staff record by accident.
                If Identdoccente.NumeroContribuinte Is DBNull.Value = False AndAlso IsNumeric(Identdoccente.NumeroContribuinte) _
                   AndAlso {"", "0"}.Contains(Identdoccente.NumeroContribuinte) = False Then
                    'Verifica no Pessoal
                    Dim PEssoal As New DALPESSOAL.Pessoal(DALPESSOAL.Pessoal.Columns.Cf, CLng(Identdoccente.NumeroContribuinte))
                    Return PEssoal.Pk_Pessoal
                Else
                    Return 0
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds the professional-situation DTO for a staff member. Nullable flags are turned into
        ''' False and missing dates into empty strings.
        ''' </summary>
        Public Function GetDadosIdentificacao_Profissional(ByVal FKPessoal As Integer) As DTODadosFuncSitProfissional
            Dim Pessoal As New DALPESSOAL.Pessoal(FKPessoal)


            Dim AgrupamentoPessoal As Boolean = False
            ' The agrupamento flag stays False when the column has no value.
            If Pessoal.EscolaExerceAgrupamentoHasValue = True Then AgrupamentoPessoal = Pessoal.EscolaExerceAgrupamento

            Dim DescSituacao As String = ""
            ' A Situacao of 0 or no value skips the description lookup.
            If Pessoal.SituacaoHasValue AndAlso Pessoal.Situacao <> 0 Then
                Dim MeSituacao As New DALPESSOAL.Me_Situacao_Pd(Pessoal.Situacao)
                If MeSituacao.IsNew = False Then
                    DescSituacao = MeSituacao.Situacao
                End If
            End If
            If Pessoal.DescricaoSituacao Is DBNull.Value = False AndAlso Not Trim(Pessoal.DescricaoSituacao) = "" Then
                ' The free-text description is appended after a line break. When there is no
                ' looked-up description, the result starts with vbCrLf.
                DescSituacao &= vbCrLf & Pessoal.DescricaoSituacao
            End If

            Dim FKQZP As Integer = 0
            If Pessoal.Fk_QZPNovoHasValue Then FKQZP = Pessoal.Fk_QZPNovo

            Dim DataIngressoNaCarreira As String = ""
            Dim DataParaProximaProgressao As String = ""

            ' Dates are passed as zero-padded day-month-year text, or as "" when they are missing.
            If Pessoal.DataIngressoCarreiraHasValue Then DataIngressoNaCarreira = Pessoal.DataIngressoCarreira.To_ddmmyyyy_ZeroPadded

            Dim ExportarIGEFE As Boolean = False
            If Pessoal.ExportarParaIGEFEHasValue Then ExportarIGEFE = Pessoal.ExportarParaIGEFE


            If Pessoal.DataParaProximaProgressaoHasValue Then DataParaProximaProgressao = Pessoal.DataParaProximaProgressao.To_ddmmyyyy_ZeroPadded

            Dim DocenteContratadoAposAposent As Boolean = False
            If Pessoal.DocenteContrAposAposentHasValue Then DocenteContratadoAposAposent = Pessoal.DocenteContrAposAposent

            Dim DataReposicaoDefin As String = ""
            Dim EscalaoReposicDefinitiva As String = ""
            If Pessoal.DataReposicDefinitivaHasValue Then DataReposicaoDefin = Pessoal.DataReposicDefinitiva.To_ddmmyyyy_ZeroPadded
            If Pessoal.EscalaoReposicDefinitiva Is DBNull.Value = False AndAlso Pessoal.EscalaoReposicDefinitiva IsNot Nothing Then
                EscalaoReposicDefinitiva = Pessoal.EscalaoReposicDefinitiva
            End If

            Dim CodICIESTP As String = ""
            If Pessoal.Estagio_Instituicao Is DBNull.Value = False Then
                CodICIESTP = Pessoal.Estagio_Instituicao
            End If


            ' The trainee data comes from GetDadosProfessorEstagiario and is passed into the DTO
            ' unchanged.
            Dim LDadosEstagiario As List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario) = GetDadosProfessorEstagiario(FKPessoal)


            ' The constructor is positional. The zeros, empty strings and False values fill slots
            ' this method does not load, so the argument order must follow the constructor
            ' exactly.
            Dim Dto As New DTODadosFuncSitProfissional(Pessoal.Id_Categoria, Pessoal.Provimento, Pessoal.CodProvimentoME, 0, "", "", Pessoal.Situacao, DescSituacao, Pessoal.Escola,
                                                       AgrupamentoPessoal, "", "", Pessoal.Vinculo, "", "", "", Pessoal.Escalao, CInt(Pessoal.Indice), 0, 0, 0, "",
                                                       Pessoal.Acumulacao, False, "", "", "", "", 0, False, FKQZP, DataIngressoNaCarreira, DataParaProximaProgressao, DocenteContratadoAposAposent,
                                                       DataReposicaoDefin, EscalaoReposicDefinitiva, CodICIESTP, LDadosEstagiario, Pessoal.IdMotivoAlteracaoEntidadeOrigem, Pessoal.IdMotivoEntradaEntidadeExercicioFuncoes, Pessoal.IdTipoMudancaSituacao)
            Return Dto
        End Function


        ''' <summary>
        ''' Updates the provimento and school fields of an existing staff record and writes a log
        ''' entry.
        ''' </summary>
        Public Sub SaveDadosFuncProvimento_Escola(ByVal FKPessoal As Integer, ByVal IdProvimento As Integer, ByVal CodProvimento As String, ByVal EscolaExerceAgrupamento As Boolean,
                                                  ByVal IDEscola As Integer, ByVal UtilizadorLOG As String)
            Dim P As New DALPESSOAL.Pessoal(FKPessoal)
            ' An unknown key returns without logging or saving anything.
            If P.IsNew = True Then Exit Sub
            Dim TabelasGeraisS = New TabelasGeraisService
            ' The log entry is written before the save, so it remains even if the save fails.
            TabelasGeraisS.SaveRegistoLOG(Date.Now.Year, "CORRIGIU PROVIMENTO ESCOLA", "Alterou PKPessoal:" & FKPessoal, Nothing, UtilizadorLOG)
            P.Provimento = IdProvimento
            P.CodProvimentoME = CodProvimento
            P.Escola = IDEscola
            P.EscolaExerceAgrupamento = EscolaExerceAgrupamento
            P.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Looks up the salary for an index. Teachers use the fixed category -10, and other staff
        ''' use the category of their own staff record.
        ''' </summary>
        Public Function GetVencimentoPeloIndice(ByVal FKPessoal As Integer, ByVal Docente As Boolean, ByVal Indice As Integer) As Double
            Dim strSQL As String = ""
            ' In the teacher branch FKPessoal is not referenced, although it is still sent as a
            ' parameter.
            If Docente Then
                strSQL = "SELECT " & DALPESSOAL.Escalo.VencimentoColumn.QualifiedName & " "
                strSQL &= "FROM " & DALPESSOAL.Tables.Escalo & " INNER JOIN "
                strSQL &= DALPESSOAL.Tables.GrupoEscalao & " ON " & DALPESSOAL.Escalo.IDGrupoEscalaoColumn.QualifiedName & " = " & DALPESSOAL.GrupoEscalao.Pk_GrupoEscalaoColumn.QualifiedName & " "
                strSQL &= "WHERE (" & DALPESSOAL.Escalo.IndiceColumn.QualifiedName & " = @Indice) AND (" & DALPESSOAL.GrupoEscalao.IDCategoriaColumn.QualifiedName & " = -10) "
            Else
                strSQL = "SELECT " & DALPESSOAL.Escalo.VencimentoColumn.QualifiedName & " "
                strSQL &= "FROM " & DALPESSOAL.Tables.Escalo & " INNER JOIN "
                strSQL &= DALPESSOAL.Tables.GrupoEscalao & " ON " & DALPESSOAL.Escalo.IDGrupoEscalaoColumn.QualifiedName & " = " & DALPESSOAL.GrupoEscalao.Pk_GrupoEscalaoColumn.QualifiedName & " INNER JOIN "
                ' Joining Pessoal through Id_Categoria limits the scale groups to the category of
                ' the given person.
                strSQL &= DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.GrupoEscalao.IDCategoriaColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Id_CategoriaColumn.QualifiedName & " "
                strSQL &= "WHERE (" & DALPESSOAL.Escalo.IndiceColumn.QualifiedName & " = @Indice) AND (" & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " = @FKPessoal) "
            End If

            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Pessoal, strSQL, SQL.Parameter("Indice", Indice), SQL.Parameter("FKPessoal", FKPessoal))

            ' No matching scale returns 0. When several match, the first row's Vencimento is used.
            If dt.Rows.Count = 0 Then
                Return 0
            Else
                Return dt.Rows(0).Try(Of Double)("Vencimento", 0)
            End If

        End Function

    End Class

End Namespace
