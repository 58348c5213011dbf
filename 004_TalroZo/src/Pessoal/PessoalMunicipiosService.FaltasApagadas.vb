' Gathers absence data for the SIGA export to the municipality and records what has been sent. The
' Get methods return absence keys for deleted absences not yet sent and for exported absences
' whose justification attachments arrived after the export. The two SaveLog methods then write an
' export log key onto those records. Once a record carries that key, the ISNULL(...,0) = 0 filters
' in the Get methods leave it out of the next run, so each Get call must be followed by its
' SaveLog call after a successful send. Justifications and absences live in DadosPessoal, while
' attachment files live in Imagens, so rows from the two databases are matched in memory rather
' than in SQL.
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace Pessoal

Partial Public Class PessoalMunicipiosService

#Region "Exportacao para SIGA"

    ''' <summary>
    ''' Returns the Fk_FaltaFuncionario keys of deleted absences that belong to employees flagged
    ''' for municipality export and are not yet tied to a send log. The first branch selects them by
    ''' absence date. From 2023 on, a second branch also selects them by deletion date. UNION merges
    ''' the two branches and drops pairs that appear in both.
    ''' </summary>
    Public Function GetFaltasApagadasParaSIGA(DataInicio As Date, DataFim As Date) As List(Of Integer)
        Dim ResultList As New List(Of Integer)

        ' DISTINCT applies to the absence and employee pair, but only the absence key is read back
        ' below.
        Dim q As String = "SELECT DISTINCT " & DALPESSOAL.FaltasApagada.Fk_FaltaFuncionarioColumn.QualifiedName & ", " & DALPESSOAL.FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " "
        q &= "FROM " & DALPESSOAL.Tables.FaltasApagada & " INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
        ' A NULL export flag counts as "do not export". A NULL or zero send-log key means not yet
        ' sent, and SaveLogFaltasApagadasEnviadasSIGA later sets that key.
        q &= "WHERE (ISNULL(" & DALPESSOAL.Pessoal.ExportarParaMunicipioColumn.QualifiedName & ", 0) <> 0) AND (ISNULL(" & DALPESSOAL.FaltasApagada.Fk_ExpEnvioMunicipioColumn.QualifiedName & ",0) = 0) "
        ' BETWEEN is inclusive, but @DataFim is bound as midnight of the last day. A DataFalta
        ' with a time later than 00:00 on that day therefore falls outside this branch.
        q &= "AND (" & DALPESSOAL.FaltasApagada.DataFaltaColumn.QualifiedName & " BETWEEN @DataInicio AND @DataFim) "


        ' The check is on the start year only. A range from 1 Dec 2022 to 31 Jan 2023 gets only
        ' the absence-date branch.
        If DataInicio.Year >= 2023 Then
            q &= "UNION "
            Dim Util As New GLOBAL_.UtilService
            q &= "SELECT DISTINCT " & DALPESSOAL.FaltasApagada.Fk_FaltaFuncionarioColumn.QualifiedName & ", " & DALPESSOAL.FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " "
            q &= "FROM " & DALPESSOAL.Tables.FaltasApagada & " INNER JOIN " & DALPESSOAL.Tables.Pessoal & " ON " & DALPESSOAL.FaltasApagada.Fk_FuncionarioColumn.QualifiedName & " = " & DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName & " "
            q &= "WHERE (ISNULL(" & DALPESSOAL.Pessoal.ExportarParaMunicipioColumn.QualifiedName & ", 0) <> 0) AND (ISNULL(" & DALPESSOAL.FaltasApagada.Fk_ExpEnvioMunicipioColumn.QualifiedName & ",0) = 0) "
            ' The upper bound here is DataFim2, which covers the whole last day as computed below,
            ' rather than the midnight DataFim used in the first branch.
            q &= "AND (" & Util.SQLIsBetweenParam(DALPESSOAL.FaltasApagada.DataApagadaColumn.QualifiedName, "DataInicio", "DataFim2") & ") "
        End If

        ' The end of the deletion window is the last day at 23:59:59. For example, a DataFim of 15
        ' Mar 14:30 gives 15 Mar 23:59:59, so deletions made at any time that day fall inside the
        ' second branch.
        Dim DataFim2 = New Date(DataFim.Year, DataFim.Month, DataFim.Day, 23, 59, 59)
        ' All three parameters are always bound, even when the second branch is absent and
        ' DataFim2 goes unused.
        Dim Dt As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, q, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date), SQL.Parameter("DataFim2", DataFim2))
        If Dt.Rows.Count > 0 Then
            ResultList = Dt.ColumnAsList("Fk_FaltaFuncionario")
        End If

        ' Returns an empty list, not Nothing, when no row matches.
        Return ResultList
    End Function

    ''' <summary>
    ''' Lista de Fk_FaltaFuncionario
    ''' </summary>
    Function GetFaltasComAnexosPosterioresParaSIGA(DataInicio As Date, DataFim As Date) As List(Of Integer)
        ' define a query
        Dim q As String = "SELECT DISTINCT " & DALPESSOAL.MunicipioExpFaltasLOG.CreatedOnColumn.QualifiedName & " AS DataExp, " & DALPESSOAL.JustificacaoFalta.Pk_JustificacaoFaltaColumn.QualifiedName & ", " & DALPESSOAL.JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " "
        ' Joins each justification to its absence and to that absence's export log, so every row
        ' carries the export timestamp as DataExp. Only absences that were already exported
        ' qualify, and only justifications not yet reported as later additions, a flag set by
        ' SaveLogAnexosPosterioresSIGA.
        q &= "FROM JustificacaoFaltas INNER JOIN " & DALPESSOAL.Tables.FaltasFuncionario & " ON " & DALPESSOAL.JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " = " & DALPESSOAL.FaltasFuncionario.Pk_FaltaFuncionarioColumn.QualifiedName & " INNER JOIN "
        q &= DALPESSOAL.Tables.MunicipioExpFaltasLOG & " ON " & DALPESSOAL.FaltasFuncionario.Fk_MunicipioExpFaltasLOGColumn.QualifiedName & " = " & DALPESSOAL.MunicipioExpFaltasLOG.Pk_MunicipioExpFaltaLogColumn.QualifiedName & " "
        q &= "WHERE (ISNULL(" & DALPESSOAL.FaltasFuncionario.Fk_MunicipioExpFaltasLOGColumn.QualifiedName & ", 0) > 0) AND (ISNULL(" & DALPESSOAL.JustificacaoFalta.Fk_ExpMunicJustifPosteriorColumn.QualifiedName & ", 0) = 0) "
        ' The date range filters on the absence date, not on when the justification or attachment
        ' was made.
        q &= "AND (" & DALPESSOAL.FaltasFuncionario.Data_FaltaColumn.QualifiedName & " BETWEEN @DataInicio AND @DataFim) "


        ' Justifications and export dates come from DadosPessoal. The attachments below come from
        ' Imagens and cannot be joined in the same query.
        Dim Dt As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, q, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date))

        ' define a query para obter os anexos das justificacoes
        q = "SELECT DISTINCT " & DALIMAGENS.JustificacaoFaltas_Pessoal.Fk_JustificacaoFaltaColumn.QualifiedName & ", " & DALIMAGENS.JustificacaoFaltas_Pessoal.CreatedOnColumn.QualifiedName & " AS DataAnexo "
        q &= "FROM " & DALIMAGENS.Tables.JustificacaoFaltas_Pessoal & " "
        q &= "WHERE (" & DALIMAGENS.JustificacaoFaltas_Pessoal.Fk_JustificacaoFaltaColumn.QualifiedName & " > 0) AND (" & DALIMAGENS.JustificacaoFaltas_Pessoal.DeletedOnColumn.QualifiedName & " IS NULL) "
        ' Attachments deleted or created before DataInicio are excluded. Older attachments cannot
        ' be later than an export of an absence in the range in most cases, but this is a date
        ' cut, not a per-row comparison.
        q &= "AND (" & DALIMAGENS.JustificacaoFaltas_Pessoal.CreatedOnColumn.QualifiedName & " >= @DataInicio) "

        ' Only DataInicio is bound here, so attachments created after DataFim are still
        ' considered.
        Dim dtAnexos As DataTable = MilaLia.Core.SQL.Q(BdItem.Imagens, q, SQL.Parameter("DataInicio", DataInicio.Date))

        Dim ResultList As New List(Of Integer)

        ' processa as datas dos registos
        For Each Dr As DataRow In Dt.Rows
            Dim PKJustificacaoFalta As Integer = [Try](Dr, "Pk_JustificacaoFalta", 0)
            ' A missing export date falls back to 1 Jan 1900, so any real attachment date then
            ' counts as later.
            Dim DataExportacao = [Try](Dr, "DataExp", New Date(1900, 1, 1))
            Dim FKFaltaFuncionario As Integer = [Try](Dr, "Fk_FaltaFuncionario", 0)
            ' percorre os anexos desta justificacao
            For Each Drx In dtAnexos.Select("Fk_JustificacaoFalta = " & PKJustificacaoFalta)
                Dim DataAnexo = [Try](Drx, "DataAnexo", New Date(1900, 1, 1))
                ' The first attachment strictly newer than the export adds the absence. For
                ' example, an export at 10 Mar 09:00 and an attachment at 10 Mar 15:00 adds the
                ' absence. An absence with two qualifying justifications is added twice, because
                ' the loop runs once per justification row.
                If DataAnexo > DataExportacao Then
                    ResultList.Add(FKFaltaFuncionario)
                    Exit For
                End If
            Next
        Next

        Return ResultList
    End Function

    Public Sub SaveLogAnexosPosterioresSIGA(PKExpMunicipLog As Integer, LpksFaltasFunc As List(Of Integer))
        ' Stamps every justification of the given absences with the export log key. From then on,
        ' GetFaltasComAnexosPosterioresParaSIGA skips them, because its filter requires that
        ' column to be zero.
        Dim q As String = "UPDATE JustificacaoFaltas SET " & DALPESSOAL.JustificacaoFalta.Columns.Fk_ExpMunicJustifPosterior & " = @PKExpMunicipLog WHERE (" & DALPESSOAL.JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LpksFaltasFunc, "") & ")"

        MilaLia.Core.SQL.X(BdItem.DadosPessoal, q, SQL.Parameter("PKExpMunicipLog", PKExpMunicipLog))

    End Sub

    ''' <summary>
    ''' Stamps deleted-absence rows with the send log key, which removes them from later
    ''' GetFaltasApagadasParaSIGA results.
    ''' </summary>
    Public Sub SaveLogFaltasApagadasEnviadasSIGA(PKExpMunicipLog As Integer, LpksFaltasFunc As List(Of Integer))
        Dim q As String = "UPDATE " & DALPESSOAL.Tables.FaltasApagada & " SET " & DALPESSOAL.FaltasApagada.Columns.Fk_ExpEnvioMunicipio & " = @PKExpMunicipLog WHERE (" & DALPESSOAL.FaltasApagada.Fk_FaltaFuncionarioColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LpksFaltasFunc, "") & ")"

        MilaLia.Core.SQL.X(BdItem.DadosPessoal, q, SQL.Parameter("PKExpMunicipLog", PKExpMunicipLog))

    End Sub

    ''' <summary>
    ''' Returns the file name and bytes of every live attachment of the live justifications of one
    ''' absence. It returns Nothing, not an empty list, for key 0, for no justification even via the
    ''' group, or for no attachment, so callers must test for Nothing.
    ''' </summary>
    Function GetAnexosFaltaSIGA(FKFaltaFuncionario As Integer) As List(Of Tuple(Of String, Byte()))
        If FKFaltaFuncionario = 0 Then
            Return Nothing
        End If

        Dim q As String = "SELECT " & DALPESSOAL.JustificacaoFalta.Pk_JustificacaoFaltaColumn.QualifiedName & " "
        q &= "FROM JustificacaoFaltas "
        q &= "WHERE (" & DALPESSOAL.JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " = @FKFaltaFuncionario) AND (" & DALPESSOAL.JustificacaoFalta.DeletedOnColumn.QualifiedName & " IS NULL) "

        Dim Dt As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, q, SQL.Parameter("FKFaltaFuncionario", FKFaltaFuncionario))
        ' With no justification of its own, the absence key is replaced by the one
        ' GetFKFaltaFuncComJustificacaoPeloGrupo returns, and the same query runs again with that
        ' key.
        If Dt.Rows.Count = 0 Then
            ' procura possibilidade de a falta ter sido inserida em grupo e ter uma justificacao noutra falta associada
            Dim util As New FaltasServiceNew
            FKFaltaFuncionario = util.GetFKFaltaFuncComJustificacaoPeloGrupo(FKFaltaFuncionario)

            q = "SELECT " & DALPESSOAL.JustificacaoFalta.Pk_JustificacaoFaltaColumn.QualifiedName & " "
            q &= "FROM JustificacaoFaltas "
            q &= "WHERE (" & DALPESSOAL.JustificacaoFalta.Fk_FaltaFuncionarioColumn.QualifiedName & " = @FKFaltaFuncionario) AND (" & DALPESSOAL.JustificacaoFalta.DeletedOnColumn.QualifiedName & " IS NULL) "

            Dt = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, q, SQL.Parameter("FKFaltaFuncionario", FKFaltaFuncionario))
            If Dt.Rows.Count = 0 Then
                Return Nothing
            End If
        End If

        ' One absence may have several justifications, so all their keys go into a single IN list
        ' for the attachment query.
        Dim LKeys As List(Of Integer) = Dt.ColumnAsList("Pk_JustificacaoFalta")
        q = "SELECT " & DALIMAGENS.JustificacaoFaltas_Pessoal.DocumentoColumn.QualifiedName & ", " & DALIMAGENS.JustificacaoFaltas_Pessoal.NomeFicheiroColumn.QualifiedName & " "
        q &= "FROM " & DALIMAGENS.Tables.JustificacaoFaltas_Pessoal & " "
        q &= "WHERE (" & DALIMAGENS.JustificacaoFaltas_Pessoal.Fk_JustificacaoFaltaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LKeys, "") & ") AND (" & DALIMAGENS.JustificacaoFaltas_Pessoal.DeletedOnColumn.QualifiedName & " IS NULL) "

        ' Attachments are read from the Imagens database, with deleted ones excluded.
        Dt = MilaLia.Core.SQL.Q(BdItem.Imagens, q, SQL.EmptyParam)
        If Dt.Rows.Count = 0 Then
            Return Nothing
        End If

        Dim ResultList As New List(Of Tuple(Of String, Byte()))
        For Each Dr As DataRow In Dt.Rows
            ' A missing file name becomes an empty string, and the document bytes are taken from
            ' the Documento column.
            Dim Tp As New Tuple(Of String, Byte())(MilaLia.Core.Extensions.Data.DataRows.Try(Dr, "NomeFicheiro", ""), Dr("Documento"))
            ResultList.Add(Tp)
        Next

        Return ResultList
    End Function

    ''' <summary>
    ''' Builds a table of absences that were already exported, were created within the range, and
    ''' were later modified, meaning CreatedOn differs from ModifiedOn, with changes by ModifiedBy
    ''' values matching the excluded pattern left out. Each row records whether the absence has
    ''' justification attachments. Rows whose Deferido value is false are left out of the table
    ''' entirely.
    ''' </summary>
    Public Function ExpFaltasParaMunicipioDiferencas_SIGA(DataInicio As Date, DataFim As Date) As DataTable
        Dim Util As New GLOBAL_.UtilService

        ' The column order here must match the positional values passed to Rows.Add at the end of
        ' this method.
        Dim FALTAS_TABLE As New DataTable
        FALTAS_TABLE.Columns.Add("Processo", GetType(String))
        FALTAS_TABLE.Columns.Add("Nome", GetType(String))
        FALTAS_TABLE.Columns.Add("NIF", GetType(String))
        FALTAS_TABLE.Columns.Add("ID_Falta", GetType(Integer))
        FALTAS_TABLE.Columns.Add("Codigo_Falta", GetType(String))
        FALTAS_TABLE.Columns.Add("Descricao_Falta", GetType(String))
        FALTAS_TABLE.Columns.Add("Data", GetType(String))
        ' Dia_Completo is 1 only when the computed hours are zero.
        FALTAS_TABLE.Columns.Add("Dia_Completo", GetType(Integer)) ' 0 ou 1
        FALTAS_TABLE.Columns.Add("Horas", GetType(Double))
        FALTAS_TABLE.Columns.Add("Numero_Municipio", GetType(String))
        FALTAS_TABLE.Columns.Add("Recebido_Com_Sucesso", GetType(Boolean))
        FALTAS_TABLE.Columns.Add("Info_Rececao", GetType(String))
        FALTAS_TABLE.Columns.Add("CategoriaProfissional", GetType(String))
        FALTAS_TABLE.Columns.Add("FKFaltaFuncionario", GetType(Integer))
        FALTAS_TABLE.Columns.Add("FaltaComAnexosJustificacao", GetType(Boolean))
        FALTAS_TABLE.Columns.Add("FKPessoal", GetType(Integer))
        FALTAS_TABLE.Columns.Add("DataFaltaDate", GetType(Date))
        FALTAS_TABLE.Columns.Add("DataFaltaComoString", GetType(String))
        FALTAS_TABLE.Columns.Add("DataCriacaoFalta", GetType(Date))
        FALTAS_TABLE.Columns.Add("DataCriacaoFaltaComoString", GetType(String))
        ' AcceptChanges resets the row state of the empty table before any rows are added.
        FALTAS_TABLE.AcceptChanges()


        Dim Q = "SELECT FaltasFuncionarios.PK_FaltaFuncionario, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.CF, Faltas.PK_Falta, Faltas.Letra, Faltas.Descr, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Horas, Vencimentos.Mes, FaltasFuncionarios.FK_Vencimento, Pessoal.NumeroFuncionarioMunicipio, "
        Q &= "CategoriaProfissional.CATEGORIA, FaltasFuncionarios.FK_ComunicacaoFalta, FaltasFuncionarios.ID_Funcionario, FaltasFuncionarios.GrupoRegistoFalta, FaltasFuncionarios.Deferido, FaltasFuncionarios.CreatedOn "
        Q &= "FROM FaltasFuncionarios INNER JOIN "
        Q &= "Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal INNER JOIN "
        Q &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta INNER JOIN "
        Q &= "CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional LEFT OUTER JOIN "
        Q &= "Vencimentos ON FaltasFuncionarios.FK_Vencimento = Vencimentos.PK_Vencimento "
        ' The range filters on the creation date of the absence record, not on the absence date. A
        ' nonzero log key means the absence was already exported once.
        Q &= "WHERE (" & Util.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.CreatedOnColumn.QualifiedName, "DataInicio", "DataFim") & ") AND (ISNULL(FaltasFuncionarios.FK_MunicipioExpFaltasLOG, 0) <> 0) "
        Q &= "AND (FaltasFuncionarios.CreatedOn <> FaltasFuncionarios.ModifiedOn) AND (FaltasFuncionarios.ModifiedBy NOT LIKE 'D.F.G -%') "

        ' This follows the same 2023 rule as GetFaltasApagadasParaSIGA. The second branch differs
        ' only by using DataFim2, so records created at any time on the last day are included.
        If DataInicio.Year >= 2023 Then
            Q &= "UNION "
            Q &= "SELECT FaltasFuncionarios.PK_FaltaFuncionario, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.CF, Faltas.PK_Falta, Faltas.Letra, Faltas.Descr, FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MeioDia, FaltasFuncionarios.Horas, Vencimentos.Mes, FaltasFuncionarios.FK_Vencimento, Pessoal.NumeroFuncionarioMunicipio, "
            Q &= "CategoriaProfissional.CATEGORIA, FaltasFuncionarios.FK_ComunicacaoFalta, FaltasFuncionarios.ID_Funcionario, FaltasFuncionarios.GrupoRegistoFalta, FaltasFuncionarios.Deferido, FaltasFuncionarios.CreatedOn "
            Q &= "FROM FaltasFuncionarios INNER JOIN "
            Q &= "Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal INNER JOIN "
            Q &= "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta INNER JOIN "
            Q &= "CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional LEFT OUTER JOIN "
            Q &= "Vencimentos ON FaltasFuncionarios.FK_Vencimento = Vencimentos.PK_Vencimento "
            Q &= "WHERE (" & Util.SQLIsBetweenParam(DALPESSOAL.FaltasFuncionario.CreatedOnColumn.QualifiedName, "DataInicio", "DataFim2") & ") AND (ISNULL(FaltasFuncionarios.FK_MunicipioExpFaltasLOG, 0) <> 0) "
            Q &= "AND (FaltasFuncionarios.CreatedOn <> FaltasFuncionarios.ModifiedOn) AND (FaltasFuncionarios.ModifiedBy NOT LIKE 'D.F.G -%') "
        End If

        ' ORDER BY applies to the whole UNION result.
        Q &= "ORDER BY Pessoal.NUMPROC, FaltasFuncionarios.Data_Falta, Faltas.Descr"

        Dim DataFim2 = New Date(DataFim.Year, DataFim.Month, DataFim.Day, 23, 59, 59)
        ' DataFim2 is computed before this call, so the parameter exists whether or not the second
        ' branch was appended.
        Dim Dt As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, Q, SQL.Parameter("DataInicio", DataInicio.Date), SQL.Parameter("DataFim", DataFim.Date), SQL.Parameter("DataFim2", DataFim2))

        Dim LpksFaltasFunc As New List(Of Integer)
        Dim LFKComunicFalta As New List(Of Integer)
        Dim DicPKJustifFalta_FkFaltaFunc As New Dictionary(Of Integer, Integer)
        Dim LGruposRegistoFalta As New List(Of Integer)

        Dim dtJustificacoes As New DataTable

        If Dt.Rows.Count > 0 Then
            ' lista de keys de faltas para carregar as justificacoes e os anexos
            LpksFaltasFunc = Dt.ColumnAsList("PK_FaltaFuncionario")
            LFKComunicFalta = Dt.ColumnAsList("FK_ComunicacaoFalta")
            ' Zero means no communication is linked, and zero would never match an attachment, so
            ' zeros are removed.
            LFKComunicFalta.RemoveAll(Function(x) x = 0)

            Dim LGruposFaltas As List(Of Integer) = Dt.ColumnAsList("GrupoRegistoFalta")
            LGruposFaltas.RemoveAll(Function(x) x = 0)

            ' Collects the groups that have at least one live justification on any member absence.
            ' Those groups are later used to mark every absence in the group as justified.
            If LGruposFaltas.Count > 0 Then
                Q = "SELECT GrupoRegistoFalta FROM JustificacaoFaltas inner join FaltasFuncionarios on PK_FaltaFuncionario=FK_FaltaFuncionario "
                Q &= "WHERE (GrupoRegistoFalta IN " & GLOBAL_.UtilService.BuildIN(LGruposFaltas, "") & ")  AND (" & DALPESSOAL.JustificacaoFalta.DeletedOnColumn.QualifiedName & " IS NULL) "
                Dim DtGroupJustif As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, Q, SQL.EmptyParam)
                LGruposRegistoFalta = DtGroupJustif.ColumnAsList("GrupoRegistoFalta")
            End If

            ' determina quais as faltas com justificacoes
            Q = "SELECT PK_JustificacaoFalta, FK_FaltaFuncionario FROM JustificacaoFaltas WHERE (FK_FaltaFuncionario IN " & GLOBAL_.UtilService.BuildIN(LpksFaltasFunc, "") & ") "
            ' This query loads justification keys for the absences in this table, so their
            ' attachments can be searched in Imagens.
            Dim dt1 As DataTable = MilaLia.Core.SQL.Q(BdItem.DadosPessoal, Q, SQL.EmptyParam)
            If dt1.Rows.Count > 0 Then
                ' The dictionary maps each justification key to its absence key. The keys are
                ' unique because each justification row has one primary key.
                DicPKJustifFalta_FkFaltaFunc = dt1.ToDictionary(Of Integer, Integer)("PK_JustificacaoFalta", "FK_FaltaFuncionario")
            End If

            ' Q is reset to empty so the checks below can tell whether any attachment query part
            ' was built. When both parts are built, they are joined with UNION.
            Q = ""
            If DicPKJustifFalta_FkFaltaFunc.Count > 0 Then
                Q = "SELECT PK_JustificacaoFaltaPessoal, FK_JustificacaoFalta, FK_ComunicacaoFalta "
                Q &= "FROM JustificacaoFaltas_Pessoal "
                Q &= "WHERE (FK_JustificacaoFalta IN " & GLOBAL_.UtilService.BuildIN(DicPKJustifFalta_FkFaltaFunc.Keys.ToList, "") & ") "
            End If

            If LFKComunicFalta.Count > 0 Then
                If Q <> "" Then
                    Q &= " UNION "
                End If

                Q &= "SELECT PK_JustificacaoFaltaPessoal, FK_JustificacaoFalta, FK_ComunicacaoFalta "
                Q &= "FROM JustificacaoFaltas_Pessoal "
                Q &= "WHERE (FK_ComunicacaoFalta IN " & GLOBAL_.UtilService.BuildIN(LFKComunicFalta, "") & ") "
            End If

            ' With no justification keys and no communication keys, dtJustificacoes stays an empty
            ' table, and the matching loop below is skipped.
            If Q <> "" Then
                dtJustificacoes = MilaLia.Core.SQL.Q(BdItem.Imagens, Q, SQL.EmptyParam)
            End If

        End If

        For Each Dr As DataRow In Dt.Rows
            Dim Horas As Double = [Try](Dr, "Horas", 0.0)
            ' A half-day adds 4 hours to the stored hours. For example, 2 hours with MeioDia gives
            ' 6, and 0 hours with MeioDia gives 4, which makes Dia_Completo 0.
            Dim MeioDia As Boolean = [Try](Dr, "MeioDia", False)
            If MeioDia Then
                Horas += 4
            End If

            Dim temJust = False

            ' A missing Deferido value defaults to True, so only an explicit false skips the row.
            Dim Deferido As Boolean = [Try](Dr, "Deferido", True)
            If Deferido = False Then
                Continue For
            End If

            If dtJustificacoes.Rows.Count > 0 Then
                Dim Pk_faltafunc = [Try](Dr, "PK_FaltaFuncionario", 0)
                Dim FKComunicFalta As Integer = [Try](Dr, "FK_ComunicacaoFalta", 0)

                ' An attachment matches when it shares this absence's communication key, or when
                ' its justification key maps to this absence in the dictionary.
                For Each DrJust As DataRow In dtJustificacoes.Rows
                    If FKComunicFalta > 0 Then
                        If FKComunicFalta = [Try](DrJust, "FK_ComunicacaoFalta", 0) Then
                            temJust = True
                            Exit For
                        End If
                    End If

                    For Each PKJust In DicPKJustifFalta_FkFaltaFunc.Keys
                        If DicPKJustifFalta_FkFaltaFunc.Item(PKJust) = Pk_faltafunc Then
                            If [Try](DrJust, "FK_JustificacaoFalta", 0) = PKJust Then
                                temJust = True
                                ' This Exit For leaves only the dictionary loop, so the check
                                ' after it leaves the attachment loop as well.
                                Exit For
                            End If
                        End If
                    Next

                    If temJust Then
                        Exit For
                    End If
                Next
            End If

            ' checks group
            If temJust = False Then
                ' An absence without its own attachment still counts as justified when its group
                ' has a live justification. A missing group defaults to 0, and 0 was excluded from
                ' the group query.
                If LGruposRegistoFalta.Contains([Try](Dr, "GrupoRegistoFalta", 0)) Then
                    temJust = True
                End If
            End If

            ' Values are positional in column order. The absence date is stored three ways: as a
            ' dd/mm/yyyy string, as a Date, and as a yyyymmdd string. Reception status starts as
            ' False with empty info.
            FALTAS_TABLE.Rows.Add(
                 [Try](Dr, "NUMPROC", "0"),
                 [Try](Dr, "Nome", ""),
                 [Try](Dr, "CF", "0"),
                 [Try](Dr, "PK_Falta", 0),
                 [Try](Dr, "Letra", ""),
                 [Try](Dr, "Descr", ""),
                 [Try](Dr, "Data_Falta", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(),
                 If(Horas = 0.0, 1, 0),
                 Horas,
                 [Try](Dr, "NumeroFuncionarioMunicipio", ""),
                 False,
                 "",
                 [Try](Dr, "CATEGORIA", ""),
                 [Try](Dr, "PK_FaltaFuncionario", 0),
                 temJust,
                 [Try](Dr, "ID_Funcionario", 0),
                 [Try](Dr, "Data_Falta", New Date(1900, 1, 1)).Date,
                 [Try](Dr, "Data_Falta", New Date(1900, 1, 1)).To_yyyymmdd_ZeroPadded(),
                 [Try](Dr, "CreatedOn", New Date(1900, 1, 1)),
                 [Try](Dr, "CreatedOn", New Date(1900, 1, 1)).To_yyyymmdd_ZeroPadded()
               )
        Next

        ' The returned table may be empty, with its columns defined, when no absence matches.
        Return FALTAS_TABLE
    End Function

#End Region

End Class
End Namespace
