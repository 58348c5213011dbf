' Builds staff lists from the personnel database for export and checks whether an absence record
' has already been sent. Each list function assembles its own SQL text, runs it through
' MilaLia.Core.SQL.Q on the GalmelioRecbEsc connection, and maps the returned DataTable into DTOs
' or a dictionary. The row.Try extension supplies a default wherever a column is missing or null.
' The functions share no state and need no call order. CheckFaltaJaEnviadaMunicipio does not use
' SQL; it loads one FaltasFuncionario object through the data-access layer instead.
Imports System.Data.SqlClient
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class PessoalMunicipiosService
    ''' <summary>
    ''' Returns True only when the loaded FaltasFuncionario is an existing record and its
    ''' Fk_MunicipioExpFaltasLOG link holds a positive value. A missing link, a zero value or a new
    ''' object all give False.
    ''' </summary>
    Public Function CheckFaltaJaEnviadaMunicipio(FKFaltaFuncionario As Integer) As Boolean

        Dim objToTest As New GalmelioDal.DALPESSOAL.FaltasFuncionario(FKFaltaFuncionario)

        ' An object reporting IsNew has no stored record behind the key, so there is nothing that
        ' could have been sent.
        If objToTest.IsNew Then
            Return False
        Else
            ' The HasValue test avoids reading an empty nullable. Null and 0 both end up as "not
            ' sent"; 7 gives True.
            If objToTest.Fk_MunicipioExpFaltasLOGHasValue Then
                Return (objToTest.Fk_MunicipioExpFaltasLOG > 0)
            End If

            Return False
        End If

    End Function

    ''' <summary>
    ''' Lists people with Docente = 'N' who have at least one PessoalTempoServico row for the given
    ''' year, ordered by Nome.
    ''' </summary>
    Public Function GetListaPessoalExportar(AnoCivil As Integer) As List(Of DALDTOs.DTOListaPessoal)
        Dim LRetorno As New List(Of DALDTOs.DTOListaPessoal)

        Dim Sql As String = "SELECT PK_Pessoal, NUMPROC, Nome, ExportarParaMunicipio, Activo, NumeroFuncionarioMunicipio, AbonadoNestaEscola "
        Sql &= "FROM PessoalTempoServico INNER JOIN "
        Sql &= "Pessoal ON PessoalTempoServico.FK_Pessoal = Pessoal.PK_Pessoal "
        Sql &= "WHERE (Pessoal.Docente = 'N') AND (PessoalTempoServico.Ano = @AnoCivil) "
        ' The join gives one row per matching service row, so a person with two service rows in
        ' the same year would appear twice. GROUP BY over every selected column collapses them to
        ' one.
        Sql &= "GROUP BY PK_Pessoal, NUMPROC, Nome, ExportarParaMunicipio, Activo, NumeroFuncionarioMunicipio, AbonadoNestaEscola "
        Sql &= "ORDER BY Nome "

        ' The year is passed as the @AnoCivil parameter instead of being concatenated into the
        ' text.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioRecbEsc, Sql,
                                                MilaLia.Core.SQL.Parameter("AnoCivil", AnoCivil))

        For Each row As DataRow In dt.Rows
            ' The seventh DTO argument is a string made from the boolean through CInt then CStr.
            ' In VB CInt(True) is -1, so the flag becomes "-1" when set and "0" when not. The
            ' three "" arguments are always blank for this list.
            LRetorno.Add(New DALDTOs.DTOListaPessoal(row.Try("PK_Pessoal", 0),
                                            row.Try("NUMPROC", 0),
                                                                row.Try(Of String)("Nome", ""),
                                                row.Try(Of String)("NumeroFuncionarioMunicipio", ""),
                                                    "",
                                                     "",
                                    CStr(CInt(row.Try(Of Boolean)("ExportarParaMunicipio", False))),
                                                   row.Try(Of Boolean)("Activo", False),
                                                "",
                                        row.Try(Of Boolean)("AbonadoNestaEscola", False)))
        Next
        Return LRetorno
    End Function

    ''' <summary>
    ''' Maps PK_Pessoal to NumeroFuncionarioMunicipio for people with Docente = 'N' whose number is
    ''' at least two characters long. A null number counts as '' through ISNULL, and a one-character
    ''' value such as "5" is left out. An empty key list adds no IN filter, so every qualifying
    ''' person is returned.
    ''' </summary>
    Public Function GetListaPessoalComNumeroMunicipio(LpksPessoal As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim LRetorno As New Dictionary(Of Integer, String)

        Dim Sql As String = "SELECT PK_Pessoal, NumeroFuncionarioMunicipio "
        Sql &= "FROM Pessoal "
        Sql &= "WHERE (Pessoal.Docente = 'N') AND LEN(ISNULL(NumeroFuncionarioMunicipio, '')) > 1 "
        ' The keys are written into the SQL text as the list produced by BuildIN. That is why the
        ' query below passes EmptyParam.
        If LpksPessoal.Count > 0 Then Sql &= "AND (PK_Pessoal IN " + GLOBAL_.UtilService.BuildIN(LpksPessoal, "") + ") "
        Sql &= "GROUP BY PK_Pessoal, NumeroFuncionarioMunicipio "

        Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioRecbEsc, Sql,
                                                MilaLia.Core.SQL.EmptyParam)

        ' Each result row becomes one dictionary entry, keyed by the PK_Pessoal column with the
        ' number as value.
        LRetorno = dt.ToDictionary(Of Integer, String)("PK_Pessoal", "NumeroFuncionarioMunicipio")

        Return LRetorno
    End Function

    Public Function GetListaPessoal_SIGA(AnoLetivo As Integer, AnoEconomico As Integer) As List(Of DALDTOsPESSOAL.DTOGarredexInfoPessoal)
        Dim LRetorno As New List(Of DALDTOsPESSOAL.DTOGarredexInfoPessoal)
        Dim Sql As String = ""
        ' Provimento for Docente starting with 'S' is the first available of: the school name, the
        ' agrupamento name, "(numeroqzp) qzp", then DescricaoSituacao. For others it is the
        ' district name. For the listed Situacao values, EscolaExerce is DescricaoSituacao with
        ' code 0. Otherwise EscolaExerceAgrupamento picks the agrupamento or the school name and
        ' code.
        Sql = "SELECT P.PK_Pessoal,P.NumeroIdentificacao, P.Sexo, P.NUMPROC AS Processo, P.NOME, P.CF, P.DOCENTE, P.MORADA, P.TELEF, P.TelemovelInstitucional, P.EmailInstitucional, T.Codigo AS CP4, "
        Sql &= "CASE WHEN (T .CP3 IS NULL) THEN '' ELSE T .CP3 END AS CP3, T.Localidade AS CPLocalidade, MS.Situacao, CASE WHEN (LEFT(p.DOCENTE, 1) = 'S') "
        Sql &= "THEN CASE WHEN (me.Nome IS NULL) THEN CASE WHEN (MA.Nome_Agrupamento IS NULL) THEN CASE WHEN (mqzp.qzp IS NULL) "
        Sql &= "THEN p.DescricaoSituacao ELSE '(' + mqzp.numeroqzp COLLATE database_default + ') ' + mqzp.qzp END ELSE MA.Nome_Agrupamento END ELSE me.Nome END ELSE "
        Sql &= "d2.Distrito END AS Provimento, CASE WHEN (P.Situacao IN (14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47)) "
        Sql &= "THEN P.DescricaoSituacao ELSE CASE WHEN (P.EscolaExerceAgrupamento <> 0) THEN MA2.nome_agrupamento ELSE me2.Nome END END AS EscolaExerce, "
        Sql &= "CASE WHEN (P.Situacao IN (14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47)) "
        Sql &= "THEN 0 ELSE CASE WHEN (P.EscolaExerceAgrupamento <> 0) "
        Sql &= "THEN MA2.cod_agrupamento ELSE me2.cod_escola END END AS EscolaExerceCodigoMISI, CP.CATEGORIA AS CategoriaProfissional, CP.CodME AS CodMECategoriaProfissional, p.ExportarParaMunicipio, P.NumeroFuncionarioMunicipio, "
        Sql &= "P.DATA_NAS, P.DataCessacaoFuncao, CessF.Descricao AS MotivoCessouFuncoes, P.DataEntradaEscola, P.InicioContrato "
        Sql &= "FROM  CNNGalmelioPessoal.Pessoal AS P LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_QZP AS MQZP ON P.CodProvimentoME = MQZP.CodQZP LEFT OUTER JOIN "
        Sql &= "CNNGalmelioMISI.T_CODIGOS_POSTAIS AS T ON P.ID_CodPostal = T.ID LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Situacao_PD AS MS ON P.Situacao = MS.PK_SituacaoPD LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Distritos AS D2 ON P.Provimento = D2.PK_MEDistrito LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Escolas AS ME ON P.CodProvimentoME = ME.Cod_Escola LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Agrupamentos AS MA ON P.CodProvimentoME = MA.Cod_Agrupamento LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Escolas AS ME2 ON P.Escola = ME2.PK_MEEscola LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Agrupamentos AS MA2 ON P.Escola = MA2.PK_Agrupamento LEFT OUTER JOIN "
        ' TS is a LEFT JOIN, but the WHERE compares ISNULL(TS.Ano, 0) with the year. A person with
        ' no service row therefore matches only when the year passed is 0. With year 2023 that
        ' person gets 0, which is not equal, so they are dropped.
        Sql &= "CNNGalmelioPessoal.PessoalTempoServico AS TS ON P.PK_Pessoal = TS.FK_Pessoal LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.CategoriaProfissional AS CP ON P.ID_Categoria = CP.PK_CategoriaProfissional LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.D_MotivoCessacaoFuncao AS CessF ON P.FK_MotivoCessacaoFuncao = CessF.PK_MotivoCessacaoFuncao "
        Sql &= "WHERE (P.Deleted = 0) AND (ISNULL(TS.Ano, 0) = @AnoLetivo) AND (P.DOCENTE = 'S') AND (ISNULL(P.ExportaDadosSIGA,0) <> 0) "
        ' UNION matches columns by position and drops identical rows. The two SELECT lists must
        ' keep the same columns in the same order. Repeated service rows for one person and year
        ' collapse to one output row.
        Sql &= "UNION "
        Sql &= "SELECT P.PK_Pessoal,P.NumeroIdentificacao, P.Sexo, P.NUMPROC AS Processo, P.NOME, P.CF, P.DOCENTE, P.MORADA, P.TELEF, P.TelemovelInstitucional, P.EmailInstitucional, T.Codigo AS CP4, "
        Sql &= "CASE WHEN (T .CP3 IS NULL) THEN '' ELSE T .CP3 END AS CP3, T.Localidade AS CPLocalidade, MS.Situacao, CASE WHEN (LEFT(p.DOCENTE, 1) = 'S') "
        Sql &= "THEN CASE WHEN (me.Nome IS NULL) THEN CASE WHEN (MA.Nome_Agrupamento IS NULL) THEN CASE WHEN (mqzp.qzp IS NULL) "
        Sql &= "THEN p.DescricaoSituacao ELSE '(' + mqzp.numeroqzp COLLATE database_default + ') ' + mqzp.qzp END ELSE MA.Nome_Agrupamento END ELSE me.Nome END ELSE "
        Sql &= "d2.Distrito END AS Provimento, CASE WHEN (P.Situacao IN (14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47)) "
        Sql &= "THEN P.DescricaoSituacao ELSE CASE WHEN (P.EscolaExerceAgrupamento <> 0) THEN MA2.nome_agrupamento ELSE me2.Nome END END AS EscolaExerce, "
        Sql &= "CASE WHEN (P.Situacao IN (14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47)) "
        Sql &= "THEN 0 ELSE CASE WHEN (P.EscolaExerceAgrupamento <> 0) "
        Sql &= "THEN MA2.cod_agrupamento ELSE me2.cod_escola END END AS EscolaExerceCodigoMISI, CP.CATEGORIA AS CategoriaProfissional, CP.CodME AS CodMECategoriaProfissional, p.ExportarParaMunicipio, P.NumeroFuncionarioMunicipio, "
        Sql &= "P.DATA_NAS, P.DataCessacaoFuncao, CessF.Descricao AS MotivoCessouFuncoes, P.DataEntradaEscola, P.InicioContrato "
        Sql &= "FROM  CNNGalmelioPessoal.Pessoal AS P LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_QZP AS MQZP ON P.CodProvimentoME = MQZP.CodQZP LEFT OUTER JOIN "
        Sql &= "CNNGalmelioMISI.T_CODIGOS_POSTAIS AS T ON P.ID_CodPostal = T.ID LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Situacao_PD AS MS ON P.Situacao = MS.PK_SituacaoPD LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Distritos AS D2 ON P.Provimento = D2.PK_MEDistrito LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Escolas AS ME ON P.CodProvimentoME = ME.Cod_Escola LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Agrupamentos AS MA ON P.CodProvimentoME = MA.Cod_Agrupamento LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Escolas AS ME2 ON P.Escola = ME2.PK_MEEscola LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.ME_Agrupamentos AS MA2 ON P.Escola = MA2.PK_Agrupamento LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.PessoalTempoServico AS TS ON P.PK_Pessoal = TS.FK_Pessoal LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.CategoriaProfissional AS CP ON P.ID_Categoria = CP.PK_CategoriaProfissional LEFT OUTER JOIN "
        Sql &= "CNNGalmelioPessoal.D_MotivoCessacaoFuncao AS CessF ON P.FK_MotivoCessacaoFuncao = CessF.PK_MotivoCessacaoFuncao "
        ' The second half differs from the first only in the Docente value and in using
        ' @AnoEconomico for the year test.
        Sql &= "WHERE (P.Deleted = 0) AND (ISNULL(TS.Ano, 0) = @AnoEconomico) AND (P.DOCENTE = 'N') AND (ISNULL(P.ExportaDadosSIGA,0) <> 0) "


        ' Replaces the placeholder prefixes with the real database names plus ".dbo." so that one
        ' query on the GalmelioRecbEsc connection can reach both databases. Any new table reference
        ' must use one of these prefixes or it will stay unresolved.
        Sql = Replace(Sql, "CNNGalmelioPessoal.", GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Pessoal + ".dbo.")
        Sql = Replace(Sql, "CNNGalmelioMISI.", GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Misi + ".dbo.")

        ' Both year parameters are always bound because each half of the UNION uses one of them.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.GalmelioRecbEsc, Sql,
                                                MilaLia.Core.SQL.Parameter("AnoLetivo", AnoLetivo),
                                               MilaLia.Core.SQL.Parameter("AnoEconomico", AnoEconomico))

        ' The SQL has no ORDER BY, so the rows are put in order through the Sort extension on the
        ' Nome column before mapping. DataRow column lookup ignores case, so "Nome" finds the NOME
        ' column.
        For Each row As DataRow In dt.Sort("Nome", True).ToTable.Rows
            Dim PK_Pessoal As Integer = row.Try(Of Integer)("PK_Pessoal", 0)
            Dim Nome As String = row.Try(Of String)("Nome", "")
            ' CF defaults to "0" rather than "" when missing, and CodMECategoriaProfissional below
            ' does the same.
            Dim CF As String = row.Try(Of String)("CF", "0")
            Dim Docente As String = row.Try(Of String)("Docente", "")
            Dim Morada As String = row.Try(Of String)("Morada", "")
            Dim CP4 As String = row.Try(Of String)("CP4", "")
            Dim CP3 As String = row.Try(Of String)("CP3", "")
            Dim CPLocalidade As String = row.Try(Of String)("CPLocalidade", "")
            Dim Telef As String = row.Try(Of String)("Telef", "")
            Dim TelemovelInstitucional As String = row.Try(Of String)("TelemovelInstitucional", "")
            Dim EmailInstitucional As String = row.Try(Of String)("EmailInstitucional", "")
            Dim EscolaExerce As String = row.Try(Of String)("EscolaExerce", "")
            Dim EscolaExerceCodigoMISI As String = row.Try(Of String)("EscolaExerceCodigoMISI", "")
            Dim Situacao As String = row.Try(Of String)("Situacao", "")
            Dim Provimento As String = row.Try(Of String)("Provimento", "")
            ' A blank or whitespace-only Provimento falls back to the Situacao text, so the DTO
            ' gets a value whenever either column has one.
            If Trim(Provimento) = "" Then Provimento = Situacao

            Dim NumeroIdentificacao As String = row.Try(Of String)("NumeroIdentificacao", "")

            Dim DATA_NAS As String = ""
            Dim DataCessacaoFuncao As String = ""
            ' The DBNull test comes first, so a null date yields "" instead of the 1900-01-01
            ' fallback formatted as a real date. A stored 5 March 1980 becomes the zero-padded
            ' day-month-year text.
            If row.Item("DATA_NAS") IsNot DBNull.Value Then DATA_NAS = row.Try(Of Date)("DATA_NAS", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            If row.Item("DataCessacaoFuncao") IsNot DBNull.Value Then DataCessacaoFuncao = row.Try(Of Date)("DataCessacaoFuncao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            Dim DataEntradaEscola As String = ""
            ' DataEntradaEscola and InicioContrato below follow the same null-to-empty rule as the
            ' dates above.
            If row.Item("DataEntradaEscola") IsNot DBNull.Value Then DataEntradaEscola = row.Try(Of Date)("DataEntradaEscola", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            Dim InicioContrato As String = ""
            If row.Item("InicioContrato") IsNot DBNull.Value Then InicioContrato = row.Try(Of Date)("InicioContrato", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

            ' The Docente text is passed as a boolean, true only when it trims to exactly "S".
            ' Processo, ExportarParaMunicipio and the remaining columns are read inline with their
            ' own defaults.
            LRetorno.Add(New TalroZo.DALDTOsPESSOAL.DTOGarredexInfoPessoal(Nome,
                                                                                CF,
                                                                                Morada,
                                                                                CP4,
                                                                                CP3,
                                                                                CPLocalidade,
                                                                                Telef,
                                                                                TelemovelInstitucional,
                                                                                EmailInstitucional,
                                                                                (Trim(Docente) = "S"),
                                                                                EscolaExerce,
                                                                                EscolaExerceCodigoMISI,
                                                                                Provimento,
                                                                                NumeroIdentificacao,
                                                                                row.Try(Of String)("CategoriaProfissional", ""),
                                                                                row.Try(Of String)("CodMECategoriaProfissional", "0"),
                                                                                row.Try(Of Integer)("Processo", 0),
                                                                                row.Try(Of Boolean)("ExportarParaMunicipio", False),
                                                                                row.Try(Of String)("NumeroFuncionarioMunicipio", ""),
                                                                                DATA_NAS,
                                                                                DataCessacaoFuncao,
                                                                                row.Try(Of String)("MotivoCessouFuncoes", ""),
                                                                                DataEntradaEscola,
                                                                                InicioContrato,
                                                                                row.Try(Of String)("Sexo", "")
                                                                                ))
        Next

        ' The list keeps the Nome ordering from the sort, with both Docente groups mixed together.
        Return LRetorno
    End Function

End Class
End Namespace
