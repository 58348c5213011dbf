' Builds staff data for a municipality portal: a base profile per person, absence types per year,
' a list of non-teaching staff flagged for export, and SIGE access records for a date range. The
' first two methods run fixed SQL against the PortalMunicipio database and map each row to a DTO,
' with nullable dates becoming formatted strings or "". GetListaPessoal_PortalMunicipio yields the
' DTOListaPessoal list that GetControloAcessosSIGE_PortalMunicipio takes as input. Callers
' therefore fetch the staff list first, and the access result is keyed by those same DTO objects.
Imports InovarDal
Imports InovarDal.DALAPOIOESCOLAR
Imports InovarDal.DALAULA
Imports InovarDal.DALBASE
Imports InovarDal.DALFALTAS
Imports InovarDal.DALLOGS
Imports InovarDal.DALMENSAGENS
Imports InovarDal.DALNIVELENSINO
Imports InovarDal.DALNotasES
Imports InovarDal.DALPESSOAL
Imports MilaLia
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Integracoes.e360
Imports MilaLia.Core.Integracoes.e360.Extensions
Imports MilaLia.Core.Web
Imports MilaLia.Utilizadores
Imports TalroZo.API.SIGEWeb.Client
Imports TalroZo.API.SIGEWeb.Models
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsCOMUM
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.RotasDados

Namespace Pessoal

    Partial Public Class PessoalMunicipiosService

        ''' <summary>
        ''' Holds an absence letter, its description and two further code strings. All four are set
        ''' through the constructor, but the properties remain publicly writable afterwards.
        ''' </summary>
        Public Class DtoFaltas_ELO

            Public Sub New(LetraFalta As String, DescrFalta As String, CodFalta_ELO_CGA As String, Cod_Falta_ELO_SS As String)
                Me._LetraFalta = LetraFalta
                Me._DescrFalta = DescrFalta
                Me._CodFalta_ELO_CGA = CodFalta_ELO_CGA
                Me._Cod_Falta_ELO_SS = Cod_Falta_ELO_SS
            End Sub

            Public Property _LetraFalta As String
            Public Property _DescrFalta As String
            Public Property _CodFalta_ELO_CGA As String
            Public Property _Cod_Falta_ELO_SS As String
        End Class

        ''' <summary>
        ''' Returns one entry per result row, not one per person. PessoalTempoServico and
        ''' PessoalHabilitacoes are left-joined, so someone with three service years and two
        ''' qualifications can yield six rows. DISTINCT only drops rows that match in every selected
        ''' column.
        ''' </summary>
        Public Function GetListaMunicipPessoal_Base() As List(Of DTOMunicipInfoPessoalBase)

            Dim ListaMunicipPessoal As New List(Of DTOMunicipInfoPessoalBase)

            Dim sSql As String = "SELECT DISTINCT P.PK_Pessoal, P.Sexo, P.Docente, TS.AnoDescricao AS [AnoLetivoCivil], FA.FormacaoAcademica as [Habilitacao], "
            ' Provimento for staff whose Docente starts with 'S' falls through in order: school
            ' name, then group name, then "(numeroqzp) qzp", then DescricaoSituacao. Everyone else
            ' gets the district name.
            sSql = sSql & "C.CATEGORIA AS [CategProfissional], V.VinculoContinente AS Vinculo, case when(left(p.DOCENTE,1)='S') then case when (me.Nome IS null) then "
            sSql = sSql & "CASE WHEN (MA.Nome_Agrupamento IS NULL) THEN CASE WHEN (mqzp.qzp IS NULL) THEN p.DescricaoSituacao ELSE '(' + mqzp.numeroqzp Collate database_default + ') ' + mqzp.qzp "
            ' QZP_2024 is "" when no new-QZP row joins, otherwise "(code) » designation"; the
            ' collations make the concatenated columns compatible.
            sSql = sSql & "End ELSE MA.Nome_Agrupamento End else Me.Nome End else d2.Distrito end AS [Provimento], CASE WHEN (mqzp2024.PK_QZPNovo IS NULL) THEN '' "
            sSql = sSql & "else '(' + mqzp2024.QZPNovo Collate database_default + ') » ' + mqzp2024.DesignacaoNova Collate database_default end AS [QZP_2024],  "
            ' For the listed Situacao codes, EscolaExerce shows the situation description instead
            ' of a place. Otherwise a nonzero EscolaExerceAgrupamento picks the group name via
            ' P.Escola, and zero picks the school name.
            sSql = sSql & "case when (P.Situacao in (14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47)) "
            sSql = sSql & "THEN P. DescricaoSituacao ELSE case when (P.EscolaExerceAgrupamento <> 0) then MA2.nome_agrupamento else me2.Nome END END AS [EscolaExerce], "
            ' Style 105 makes SQL Server read the stored date text as dd-mm-yyyy.
            sSql = sSql & "P.Indice, P.Escalao AS [Nivel], P.DATAINIC AS [DataEntradaFuncPublica], CONVERT(DATETIME,P.DataEntradaEscola,105) AS [DataEntradaEscola], "
            ' When Vinculo is 1, both contract dates come back NULL and end up as "" in the DTO. A
            ' NULL Vinculo counts as 0, so the dates are kept.
            sSql = sSql & "CASE WHEN (ISNULL(P.Vinculo,0) = 1) THEN NULL ELSE CONVERT(DATETIME,P.InicioContrato,105) END AS [DataInicioContrato], "
            sSql = sSql & "CASE WHEN (ISNULL(P.Vinculo,0) = 1) THEN NULL ELSE CONVERT(DATETIME,P.TermoContrato,105) END AS [DataTermoContrato], "
            sSql = sSql & "MCF.Descricao AS [MotivoCessou], CONVERT(DATETIME,P.DataCessacaoFuncao,105) AS [DataCessou] "
            sSql = sSql & "FROM "
            sSql = sSql & "Pessoal AS P LEFT OUTER JOIN "
            sSql = sSql & "ME_QZP AS MQZP ON P.CodProvimentoME = MQZP.CodQZP LEFT OUTER JOIN "
            sSql = sSql & "ME_QZP2024 AS MQZP2024 ON P.FK_QZPNovo = MQZP2024.PK_QZPNovo LEFT OUTER JOIN "
            sSql = sSql & "CategoriaProfissional AS C ON P.ID_Categoria = C.PK_CategoriaProfissional LEFT OUTER JOIN "
            sSql = sSql & "Me_Distritos AS D2 ON P.Provimento = d2.PK_MEDistrito LEFT OUTER JOIN "
            sSql = sSql & "ME_Escolas AS ME ON P.CodProvimentoME = ME.Cod_Escola LEFT OUTER JOIN "
            sSql = sSql & "ME_Agrupamentos AS MA ON P.CodProvimentoME = MA.Cod_Agrupamento LEFT OUTER JOIN "
            sSql = sSql & "ME_Escolas AS ME2 ON P.Escola = me2.PK_MEEscola LEFT OUTER JOIN "
            sSql = sSql & "ME_Agrupamentos AS MA2 ON P.escola = MA2.PK_Agrupamento LEFT OUTER JOIN "
            sSql = sSql & "D_MotivoCessacaoFuncao AS MCF ON P.FK_MotivoCessacaoFuncao = MCF.PK_MotivoCessacaoFuncao  LEFT OUTER JOIN "
            sSql = sSql & "PessoalTempoServico AS TS on P.PK_Pessoal = TS. FK_Pessoal LEFT OUTER JOIN "
            sSql = sSql & "PessoalHabilitacoes AS PH on P.PK_Pessoal = PH.FK_Pessoal LEFT OUTER JOIN "
            sSql = sSql & "ME_FormacaoAcademica AS FA ON PH.Habilitacao = FA.PK_FormacaoAcademica LEFT OUTER JOIN "
            sSql = sSql & "ME_Acessos AS V ON TS.FK_Vinculo = V.PK_MEAcessos  "
            sSql = sSql & "WHERE (P.Deleted = 0) "

            ' The query takes no parameters; it always returns every non-deleted person.
            Dim dtMunicipPessoal As DataTable = SQL.Q(BdItem.PortalMunicipio, sSql, SQL.EmptyParam)

            For Each oRow As DataRow In dtMunicipPessoal.Rows

                Dim DataEntradaFuncPublica As String = ""
                Dim DataEntradaEscola As String = ""
                Dim DataInicioContrato As String = ""
                Dim DataTermoContrato As String = ""
                Dim DataCessou As String = ""

                ' The DBNull check leaves a missing date as "". The 1900-01-01 fallback of
                ' DataRows.Try only applies to a present value that cannot be read as a Date,
                ' which would then be formatted as that date.
                If oRow("DataEntradaFuncPublica") IsNot DBNull.Value Then
                    DataEntradaFuncPublica = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(oRow, "DataEntradaFuncPublica", New Date(1900, 1, 1)))
                End If
                If oRow("DataEntradaEscola") IsNot DBNull.Value Then
                    DataEntradaEscola = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(oRow, "DataEntradaEscola", New Date(1900, 1, 1)))
                End If
                If oRow("DataInicioContrato") IsNot DBNull.Value Then
                    DataInicioContrato = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(oRow, "DataInicioContrato", New Date(1900, 1, 1)))
                End If
                If oRow("DataTermoContrato") IsNot DBNull.Value Then
                    DataTermoContrato = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(oRow, "DataTermoContrato", New Date(1900, 1, 1)))
                End If
                If oRow("DataCessou") IsNot DBNull.Value Then
                    DataCessou = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of Date)(oRow, "DataCessou", New Date(1900, 1, 1)))
                End If

                ' Arguments are positional, so their order must match the DTOListaPessoalBase
                ' constructor. PK_Pessoal and Indice fall back to "0" and the other text fields
                ' fall back to "".
                ListaMunicipPessoal.Add(New DTOMunicipInfoPessoalBase(DataRows.Try(Of String)(oRow, "PK_Pessoal", "0"), DataRows.Try(Of String)(oRow, "Sexo", ""), DataRows.Try(Of String)(oRow, "Docente", ""), _
                                                                      DataRows.Try(Of String)(oRow, "AnoLetivoCivil", ""), DataRows.Try(Of String)(oRow, "Habilitacao", ""), DataRows.Try(Of String)(oRow, "CategProfissional", ""), _
                                                                      DataRows.Try(Of String)(oRow, "Vinculo", ""), DataRows.Try(Of String)(oRow, "Provimento", ""), DataRows.Try(Of String)(oRow, "QZP_2024", ""), DataRows.Try(Of String)(oRow, "EscolaExerce", ""), DataRows.Try(Of String)(oRow, "Indice", "0"), DataRows.Try(Of String)(oRow, "Nivel", ""), _
                                                                      DataEntradaFuncPublica, DataEntradaEscola, DataInicioContrato, DataTermoContrato, _
                                                                      DataRows.Try(Of String)(oRow, "MotivoCessou", ""), DataCessou))

            Next


            Return ListaMunicipPessoal

        End Function

        ''' <summary>
        ''' Lists which absence types each person had in each year, not how many. GROUP BY collapses
        ''' repeated absences of the same type within a year label into one row.
        ''' </summary>
        Public Function GetListaMunicipPessoal_Ausencias() As List(Of DTOMunicipInfoPessoalAusencias)
            Dim ListaMunicipPessoalAusencias As New List(Of DTOMunicipInfoPessoalAusencias)

            ' Non-teachers (Docente exactly 'N') use the AnoCivil column. Everyone else, including
            ' a NULL Docente, gets a school year starting in September. For example, 2023-10-12
            ' gives 2023 + "/" + "24" = "2023/24", and 2024-03-05 gives (2024-1) + "/" + "24" =
            ' "2023/24" as well.
            Dim sSql As String = "SELECT FaltasFuncionarios.ID_Funcionario AS PK_Pessoal, Pessoal.DOCENTE, Faltas.Descr AS TipoAusencia, CASE WHEN (docente = 'N') "
            sSql = sSql & "THEN CAST(AnoCivil AS VARCHAR(10)) ELSE CASE WHEN (MONTH(Data_Falta) IN (9, 10, 11, 12)) THEN CAST(year(data_falta) AS VARCHAR(10)) "
            sSql = sSql & "+ '/' + RIGHT(CAST(year(data_falta) + 1 AS VARCHAR(10)), 2) ELSE CAST(year(data_falta) - 1 AS VARCHAR(10)) + '/' + RIGHT(CAST(year(data_falta) "
            sSql = sSql & " AS VARCHAR(10)), 2) END END AS Ano_Letivo_Civil "
            sSql = sSql & "FROM  FaltasFuncionarios INNER JOIN "
            sSql = sSql & "Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta INNER JOIN "
            sSql = sSql & "Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal "
            ' Absences with these eight letters are left out entirely.
            sSql = sSql & "WHERE (Pessoal.Deleted = 0) AND (Faltas.Letra NOT IN ('F56', 'F110', 'F109', 'F55', 'F111', 'F94', 'F51', 'F52')) "
            ' The GROUP BY repeats the year CASE expression character for character. SQL Server
            ' needs the selected expression to appear in GROUP BY, so editing one copy without the
            ' other makes the query fail.
            sSql = sSql & "GROUP BY FaltasFuncionarios.ID_Funcionario, Pessoal.DOCENTE, Faltas.Descr, CASE WHEN (docente = 'N') THEN CAST(AnoCivil AS VARCHAR(10)) "
            sSql = sSql & "ELSE CASE WHEN (MONTH(Data_Falta) IN (9, 10, 11, 12)) THEN CAST(year(data_falta) AS VARCHAR(10)) + '/' + RIGHT(CAST(year(data_falta) + 1 AS VARCHAR(10)), "
            sSql = sSql & "2) ELSE CAST(year(data_falta) - 1 AS VARCHAR(10)) + '/' + RIGHT(CAST(year(data_falta) AS VARCHAR(10)), 2) END END "

            Dim dtSQL As DataTable = SQL.Q(BdItem.PortalMunicipio, sSql, SQL.EmptyParam)

            For Each oRow As DataRow In dtSQL.Rows

                ' The row's "Docente" lookup matches the selected DOCENTE column because DataTable
                ' column names ignore case.
                ListaMunicipPessoalAusencias.Add(New DTOMunicipInfoPessoalAusencias(DataRows.Try(Of String)(oRow, "PK_Pessoal", "0"), DataRows.Try(Of String)(oRow, "Docente", ""),
                                                                                    DataRows.Try(Of String)(oRow, "Ano_Letivo_Civil", ""), DataRows.Try(Of String)(oRow, "TipoAusencia", "")))

            Next

            Return ListaMunicipPessoalAusencias

        End Function


        ''' <summary>
        ''' Returns only non-deleted staff whose Docente matches "N", ordered by name. Activo=True
        ''' returns active staff and False returns inactive staff only, never both.
        ''' </summary>
        Public Function GetListaPessoal_PortalMunicipio(Activo As Boolean) As List(Of DTOListaPessoal)

            Dim ListaPessoal As New List(Of DTOListaPessoal)

            Dim dsListaPessoal As New DataSet
            ' IIf turns the flag into 1 or 0 for the Activo comparison. Like "N" has no wildcard,
            ' so it matches only the value N.
            dsListaPessoal = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
                                           DALPESSOAL.Pessoal.Columns.Numproc,
                                           DALPESSOAL.Pessoal.Columns.Nome,
                                           DALPESSOAL.Pessoal.Columns.Docente,
                                           DALPESSOAL.Pessoal.Columns.Cf,
                                           DALPESSOAL.Pessoal.Columns.Email,
                                           DALPESSOAL.Pessoal.Columns.Activo,
                                           DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName,
                                           DALPESSOAL.Pessoal.NumeroIdentificacaoColumn.QualifiedName,
                                           DALPESSOAL.Pessoal.ExportarParaMunicipioColumn.QualifiedName,
                                           DALPESSOAL.Pessoal.ExportaDadosSIGAColumn.QualifiedName
                                           ).From(DALPESSOAL.Pessoal.Schema) _
                                            .Where(DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Activo, 1, 0)) _
                                           .And(DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
                                            .And(DALPESSOAL.Pessoal.Columns.Docente).Like("N") _
                                            .OrderAsc(DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()

            For Each oRow As DataRow In dsListaPessoal.Tables(0).Rows

                ' Keeps a person only if at least one of the two export flags is true. A NULL flag
                ' reads as False through the fallback.
                If Not DataRows.Try(Of Boolean)(oRow, "ExportarParaMunicipio", False) AndAlso Not DataRows.Try(Of Boolean)(oRow, "ExportaDadosSIGA", False) Then
                    Continue For
                End If

                Dim cf As String = ""
                Dim email As String = ""

                ' A NULL CF or Email becomes ""; other values are cast straight to String.
                If oRow("CF") IsNot DBNull.Value Then
                    cf = CType(oRow("CF"), String)
                End If
                If oRow("Email") IsNot DBNull.Value Then
                    email = CType(oRow("Email"), String)
                End If

                ' Pk_Pessoal, NumProc, Nome and Docente are converted directly, so a NULL in any
                ' of them throws instead of defaulting. Docente is trimmed because the stored
                ' value may carry padding. The last argument is always False.
                ListaPessoal.Add(
                    New DTOListaPessoal(
                        CInt(oRow("Pk_Pessoal")),
                        CInt(oRow("NumProc")),
                        CType(oRow("Nome"), String),
                        Trim(CType(oRow("Docente"), String)),
                        cf,
                        email,
                        DataRows.Try(Of String)(oRow, "NumeroIdentificacao", ""),
                        DataRows.Try(Of Boolean)(oRow, "Activo", False),
                        DataRows.Try(Of String)(oRow, "EmailInstitucional", ""),
                        False))
            Next

            Return ListaPessoal

        End Function

        ''' <summary>
        ''' Sends a single API request covering all people and the whole period, then splits the
        ''' returned records per person. If the response is not Ok, the method returns an empty
        ''' dictionary and reports nothing. Keys use DTOListaPessoal equality, so two list items
        ''' that compare equal make Add throw.
        ''' </summary>
        Public Function GetControloAcessosSIGE_PortalMunicipio(DiaDe As Date, DiaAte As Date, PBar As MilaLia.Core.Shared.ProgressReporter, ListaPessoal As List(Of DTOListaPessoal)) As Dictionary(Of DTOListaPessoal, List(Of ApiSigeAssiduidade))

            Dim oDicRes As New Dictionary(Of DTOListaPessoal, List(Of ApiSigeAssiduidade))

            Dim oReq As New ApiSigeAssiduidadeRequest
            oReq.De = DiaDe.Date
            ' The end bound is 23:59:59 on DiaAte, the end of the day. DiaDe is cut to midnight.
            oReq.Ate = New Date(DiaAte.Year, DiaAte.Month, DiaAte.Day, 23, 59, 59)

            ' CType throws on a NIF string that is not a valid integer. A NIF of "0" is still
            ' sent, and Distinct only collapses repeated values.
            oReq.ExternalIDS = ListaPessoal.Select(Function(x) CType(x.NIF_Funcionario, Integer)).Distinct.ToList
            Dim oRes As ApiSigeResult(Of List(Of ApiSigeAssiduidade)) = New API.SIGEWeb.Client.Assiduidade().ByExternalIDs(oReq)

            If oRes.Ok Then

                ' The progress range is 1 to count+1, with 1 to 2 for an empty list. Each counted
                ' person moves ProgressNow up before reporting, so three people give
                ' SetMinMax(1,4) and reports at 2, 3 and 4. People skipped for NIF "0" do not
                ' advance the bar.
                Dim ProgressMax As Integer = ListaPessoal.Count
                If PBar IsNot Nothing Then
                    PBar.SetMinMax(1, If(ProgressMax = 0, 1, ProgressMax) + 1) 'Registos + 1 (no-fim para dar a dar o efeito que terminou 100%)
                End If
                Dim ProgressNow As Integer = 1

                For Each oPessoal In ListaPessoal
                    Dim Nif As String = oPessoal.NIF_Funcionario
                    ' People with NIF "0" get no dictionary entry at all, so callers must allow
                    ' for absent keys.
                    If Nif = "0" Then
                        Continue For
                    End If

                    ProgressNow += 1
                    If PBar IsNot Nothing Then
                        PBar.ReportProgress(ProgressNow, "A verificar acesso " & oPessoal.NumProcesso & " - " & oPessoal.Nome & " (" & ProgressNow & " de " & ProgressMax & ")")
                    End If

                    ' The filter rescans the whole API result for each person, so cost grows with
                    ' people times records. Where/ToList never yields Nothing, so every person
                    ' reaching this point gets an entry, possibly an empty list.
                    Dim Acessos As List(Of ApiSigeAssiduidade) = oRes.Value.Where(Function(f) f.UtilizadorExternalID = Nif).ToList
                    If Acessos IsNot Nothing Then oDicRes.Add(oPessoal, Acessos)
                Next

            End If

            ' The dictionary holds only people processed after a successful API call.
            Return oDicRes

        End Function


    End Class

End Namespace
