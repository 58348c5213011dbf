' Builds staff listings from the personnel database in three independent methods that share no
' state. GetListaPessoalRH_SIGA reads the school codes and every non-deleted staff record flagged
' for SIGA export, sorts the rows by name and maps each one to a DTOGarredexInfoPessoal, stamping
' the same school codes on every item. GetListaPessoal and GetListaDescendesntes take a list of
' staff primary keys, inline them as an IN clause, and return the DataTable from SQL.Q without
' changing it. Both restrict output to active, non-deleted, non-teaching staff, and their column
' aliases serve as the output headings.
Imports SubSonic
Imports System.IO
Imports System.Data.SqlClient
Imports Telerik.Reporting
Imports Telerik.Reporting.OOXML
Imports Telerik.Reporting.Drawing
Imports System.Web
Imports Relatorios.EFA.RelatoriosPessoal
Imports TalroZo.SubSonic
Imports Relatorios.Common
Imports InovarDAL
Imports Relatorios.Pessoal
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports Newtonsoft.Json

Imports DataWareHouse

Namespace Pessoal

    Partial Public Class PessoalMunicipiosService

        ''' <summary>
        ''' Each DTO combines one staff row with the school codes read once at the start, so the
        ''' school query must run before the loop.
        ''' </summary>
        Public Function GetListaPessoalRH_SIGA() As List(Of DALDTOsPESSOAL.DTOGarredexInfoPessoal)
            Dim l As New List(Of DALDTOsPESSOAL.DTOGarredexInfoPessoal)

            Dim s As String = ""

            Dim ClassCode As String = ""
            Dim ClassCodeNovo As String = ""

            ' Only the first row of Escola is read. If the table is empty, ClassCode and
            ' ClassCodeNovo stay "" and every DTO gets empty school codes.
            s = "SELECT ESCOLA, CODIGONOVO FROM Escola "

            Dim d_infoEscola As DataTable = SQL.Q(BdItem.PESSOAL, s, SQL.EmptyParam)
            If d_infoEscola.Rows.Count > 0 Then
                ClassCode = d_infoEscola.Rows(0).Try("ESCOLA", "")
                ClassCodeNovo = d_infoEscola.Rows(0).Try("CODIGONOVO", "")
            End If

            ' The two SELECTs joined by UNION are identical except for the DOCENTE filter ('S' and
            ' then 'N'), so staff with any other DOCENTE value are left out. UNION also drops
            ' exact duplicate rows, and both halves keep only non-deleted records with a non-zero
            ' ExportaDadosSIGA, treating null as zero.
            s = "SELECT P.PK_Pessoal, P.DescrIdentificacao AS NumeroIdentificacao, P.Sexo, P.NUMPROC AS Processo, P.NOME, P.CF, P.DOCENTE, P.MORADA, P.TELEF, P.TelefInstitucional AS TelemovelInstitucional, P.EmailInstitucional, T.Codigo AS CP4, "
            s &= "CASE WHEN (T .CP3 IS NULL) THEN '' ELSE T .CP3 END AS CP3, T.Localidade AS CPLocalidade, MS.Situacao, "
            ' CategoriaProfissional when tipocct is empty or null: TabelaNiveis is searched by
            ' Nivel = escalao only when IDEscalaoGrupo is 0 or null, taking Descricao for teachers
            ' and Categoria otherwise; a set IDEscalaoGrupo yields ''. When tipocct is set,
            ' TabelaNiveis_2014 is used instead. Example: a non-teacher with tipocct set and
            ' IDEscalaoGrupo 7 gets the row with ID 7, returning Categoria if it is non-empty,
            ' else Descricao.
            s &= "CASE WHEN (isnull(p.tipocct, '') = '') "
            s &= "THEN "
            s &= "case when (isnull(P.IDEscalaoGrupo,0) = 0) then (select top(1) case when (P.DOCENTE = 'S') then tn.Descricao else cast(TN.Categoria AS varchar(500)) end from TabelaNiveis AS TN where (TN.Nivel = P.escalao)) "
            s &= "else '' End "
            s &= "ELSE case when (P.DOCENTE = 'S') then (select top(1) tn.Descricao from TabelaNiveis_2014 AS TN where (TN.Nivel = P.escalao)) "
            s &= "else case when (isnull(P.IDEscalaoGrupo,0) = 0) then "
            s &= "(select top(1) case when(ISNULL(cast(TN.Categoria AS varchar(500)),'') <> '') then cast(TN.Categoria AS varchar(500)) else TN.Descricao end from TabelaNiveis_2014 AS TN where (TN.Nivel = P.ESCALAO)) "
            s &= "else "
            s &= "(select top(1) case when(ISNULL(cast(TN.Categoria AS varchar(500)),'') <> '') then cast(TN.Categoria AS varchar(500)) else TN.Descricao end from TabelaNiveis_2014 AS TN where (TN.ID = P.IDEscalaoGrupo)) End End END AS CategoriaProfissional, "
            ' CodMECategoriaProfissional follows the same branches as CategoriaProfissional but
            ' returns Nivel. Both arms of the DOCENTE case on the old table give tn.Nivel, so with
            ' an empty tipocct the teacher flag makes no difference here.
            s &= "CASE WHEN (isnull(p.tipocct, '') = '') "
            s &= "THEN  case when (isnull(P.IDEscalaoGrupo,0) = 0) " & vbTab & "then (select top(1) case when (P.DOCENTE = 'S') then tn.Nivel else tn.Nivel end from TabelaNiveis AS TN where (TN.Nivel = P.escalao)) else '' End "
            s &= "ELSE  case when (P.DOCENTE = 'S') then (select top(1) tn.Nivel from TabelaNiveis_2014 AS TN where (TN.Nivel = P.escalao)) else case when (isnull(P.IDEscalaoGrupo,0) = 0) then (select top(1) TN.Nivel from TabelaNiveis_2014 AS TN where (TN.Nivel = P.ESCALAO)) "
            s &= "else (select top(1) TN.Nivel from TabelaNiveis_2014 AS TN where (TN.ID = P.IDEscalaoGrupo)) End End END AS CodMECategoriaProfissional, P.DATA_NAS, P.DataCessacaoFuncao, CessF.Descricao AS MotivoCessouFuncoes, P.DataEntradaEscola, P.InicioVinculo AS InicioContrato "
            s &= "FROM  Pessoal AS P LEFT OUTER JOIN "
            s &= "T_CODIGOS_POSTAIS AS T ON P.ID_CodPostal = T.ID_Codigo_Postal LEFT OUTER JOIN "
            s &= "ME_Situacao_PD AS MS ON P.Situacao = MS.ID LEFT OUTER JOIN "
            s &= "ME_Distritos AS D2 ON P.Provimento = D2.ID LEFT OUTER JOIN "
            s &= "D_MotivoCessacaoFuncao AS CessF ON P.FK_MotivoCessacaoFuncao = CessF.PK_MotivoCessacaoFuncao "
            s &= "WHERE (P.Deleted = 0) AND (P.DOCENTE = 'S') AND (ISNULL(P.ExportaDadosSIGA,0) <> 0) "
            s &= "UNION "
            s &= "SELECT P.PK_Pessoal, P.DescrIdentificacao AS NumeroIdentificacao, P.Sexo, P.NUMPROC AS Processo, P.NOME, P.CF, P.DOCENTE, P.MORADA, P.TELEF, P.TelefInstitucional AS TelemovelInstitucional, P.EmailInstitucional, T.Codigo AS CP4, "
            s &= "CASE WHEN (T .CP3 IS NULL) THEN '' ELSE T .CP3 END AS CP3, T.Localidade AS CPLocalidade, MS.Situacao, "
            s &= "CASE WHEN (isnull(p.tipocct, '') = '') "
            s &= "THEN "
            s &= "case when (isnull(P.IDEscalaoGrupo,0) = 0) then (select top(1) case when (P.DOCENTE = 'S') then tn.Descricao else cast(TN.Categoria AS varchar(500)) end from TabelaNiveis AS TN where (TN.Nivel = P.escalao)) "
            s &= "else '' End "
            s &= "ELSE case when (P.DOCENTE = 'S') then (select top(1) tn.Descricao from TabelaNiveis_2014 AS TN where (TN.Nivel = P.escalao)) "
            s &= "else case when (isnull(P.IDEscalaoGrupo,0) = 0) then "
            s &= "(select top(1) case when(ISNULL(cast(TN.Categoria AS varchar(500)),'') <> '') then cast(TN.Categoria AS varchar(500)) else TN.Descricao end from TabelaNiveis_2014 AS TN where (TN.Nivel = P.ESCALAO)) "
            s &= "else "
            s &= "(select top(1) case when(ISNULL(cast(TN.Categoria AS varchar(500)),'') <> '') then cast(TN.Categoria AS varchar(500)) else TN.Descricao end from TabelaNiveis_2014 AS TN where (TN.ID = P.IDEscalaoGrupo)) End End END AS CategoriaProfissional, "
            s &= "CASE WHEN (isnull(p.tipocct, '') = '') "
            s &= "THEN  case when (isnull(P.IDEscalaoGrupo,0) = 0) " & vbTab & "then (select top(1) case when (P.DOCENTE = 'S') then tn.Nivel else tn.Nivel end from TabelaNiveis AS TN where (TN.Nivel = P.escalao)) else '' End "
            s &= "ELSE  case when (P.DOCENTE = 'S') then (select top(1) tn.Nivel from TabelaNiveis_2014 AS TN where (TN.Nivel = P.escalao)) else case when (isnull(P.IDEscalaoGrupo,0) = 0) then (select top(1) TN.Nivel from TabelaNiveis_2014 AS TN where (TN.Nivel = P.ESCALAO)) "
            s &= "else (select top(1) TN.Nivel from TabelaNiveis_2014 AS TN where (TN.ID = P.IDEscalaoGrupo)) End End END AS CodMECategoriaProfissional, P.DATA_NAS, P.DataCessacaoFuncao, CessF.Descricao AS MotivoCessouFuncoes, P.DataEntradaEscola, P.InicioVinculo AS InicioContrato "
            s &= "FROM  Pessoal AS P LEFT OUTER JOIN "
            s &= "T_CODIGOS_POSTAIS AS T ON P.ID_CodPostal = T.ID_Codigo_Postal LEFT OUTER JOIN "
            s &= "ME_Situacao_PD AS MS ON P.Situacao = MS.ID LEFT OUTER JOIN "
            s &= "ME_Distritos AS D2 ON P.Provimento = D2.ID LEFT OUTER JOIN "
            s &= "D_MotivoCessacaoFuncao AS CessF ON P.FK_MotivoCessacaoFuncao = CessF.PK_MotivoCessacaoFuncao "
            ' This half matches the first one line for line, so a change to any column expression
            ' must be made in both halves. UNION requires the same column count and compatible
            ' types in each.
            s &= "WHERE (P.Deleted = 0) AND (P.DOCENTE = 'N') AND (ISNULL(P.ExportaDadosSIGA,0) <> 0) "

            Dim d_pessoal As DataTable = SQL.Q(BdItem.PESSOAL, s, SQL.EmptyParam)

            ' UNION output has no guaranteed order, so the rows are re-sorted by Nome through the
            ' Sort extension and converted to a new table before mapping.
            For Each row As System.Data.DataRow In d_pessoal.Sort("Nome", True).ToTable().Rows
                Dim pkid As Int32 = row.Try("PK_Pessoal", 0)
                Dim nome As String = row.Try("Nome", "")
                ' The NIF falls back to "0", not "", when passed to Try, as does
                ' CodMECategoriaProfissional below. The other text fields use "".
                Dim nif As String = row.Try("CF", "0")
                Dim esDocente As String = row.Try("Docente", "")
                Dim morada As String = row.Try("Morada", "")
                Dim cp4 As String = row.Try("CP4", "")
                Dim cp3 As String = row.Try("CP3", "")
                Dim cpLocalidade As String = row.Try("CPLocalidade", "")
                Dim telefone As String = row.Try("Telef", "")
                Dim tlmInstit As String = row.Try("TelemovelInstitucional", "")
                Dim contemailInstit As String = row.Try("EmailInstitucional", "")
                Dim SituacaoMinEduECultura As String = row.Try("Situacao", "")

                Dim situacao As String = SituacaoMinEduECultura

                Dim NumeroIdentificacao As String = row.Try("NumeroIdentificacao", "")

                Dim DataNascimento As String = ""
                Dim DataCessouFuncao As String = ""

                ' The explicit DBNull check keeps null dates as "" instead of formatting the
                ' 1900-01-01 default given to Try. Only non-null values go through
                ' To_ddmmyyyy_ZeroPadded. The same pattern is applied to the three dates below.
                If row("DATA_NAS") IsNot DBNull.Value Then
                    DataNascimento = row.Try("DATA_NAS", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                If row("DataCessacaoFuncao") IsNot DBNull.Value Then
                    DataCessouFuncao = row.Try("DataCessacaoFuncao", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                Dim DataEntradaEscola As String = ""
                If row("DataEntradaEscola") IsNot DBNull.Value Then
                    DataEntradaEscola = row.Try("DataEntradaEscola", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                Dim InicioContrato As String = ""
                If row("InicioContrato") IsNot DBNull.Value Then
                    InicioContrato = row.Try("InicioContrato", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                ' The teacher flag becomes a Boolean only when the trimmed DOCENTE value equals
                ' "S". False and "" are passed as fixed arguments for every row, and Processo
                ' defaults to 0 when Try is given no value.
                l.Add(New DALDTOsPESSOAL.DTOGarredexInfoPessoal(nome, nif, morada, cp4, cp3, cpLocalidade, telefone, tlmInstit, _
                                                                  contemailInstit, Trim(esDocente) = "S", ClassCode, _
                                                            ClassCodeNovo, situacao, NumeroIdentificacao, _
                                                            row.Try("CategoriaProfissional", ""), _
                                                            row.Try("CodMECategoriaProfissional", "0"), _
                                                            row.Try("Processo", 0), False, "", _
                                                            DataNascimento, DataCessouFuncao, row.Try("MotivoCessouFuncoes", ""), _
                                                            DataEntradaEscola, InicioContrato, row.Try("Sexo", "")))
            Next

            Return l
        End Function


        ''' <summary>
        ''' Returns one row per matching staff member per service-time row for AnoCivil. The WHERE
        ''' test on TS.Ano turns the LEFT JOIN to PessoalTempoServico into a required match, so
        ''' staff with no service-time row for that year are excluded even if their key is in LPks.
        ''' </summary>
        Public Function GetListaPessoal(ByVal AnoCivil As Integer, ByVal LPks As List(Of Integer)) As DataTable

            Dim strSql As String

            strSql = "SELECT "
            strSql &= "p.PK_Pessoal AS [Identificador_Pessoal], "
            strSql &= "P.Nome, "
            strSql &= "P.NumArquivo AS [Numero Arquivo], "
            strSql &= "P.NUMPROC AS Processo, "
            strSql &= "P.CF AS NIF,"
            ' Dates are built as text in yyyy/mm/dd form with zero padding. For example, the 7th
            ' of March gives '/03/07' after the year. A null date makes the whole expression NULL,
            ' since string concatenation with NULL yields NULL under SQL Server's default setting.
            strSql &= "cast(YEAR(P.DATA_NAS) AS VARCHAR(50)) + '/' + case when (month(p.DATA_NAS)<10) then '0' else '' end + cast(month(p.DATA_NAS) AS VARCHAR(50)) + '/' + case when (day(p.DATA_NAS)<10) then '0' else '' end + cast(day(p.DATA_NAS) AS VARCHAR(50))  AS [Data Nascimento], "
            strSql &= "N.Nacionalidade, "
            strSql &= "P.Sexo, "
            strSql &= "P.DECDEF AS [Declarante Def.], "
            strSql &= "TI.Descricao AS [Tipo Identificacao], "
            ' The identification number is split at a fixed width. The first 8 characters go to
            ' one column and the rest, from character 9 on, to the other. For example,
            ' '123456789ZZ1' gives '12345678' and '9ZZ1'.
            strSql &= "left(P.NumeroIdentificacao,8) AS [Numero Identifificacao], "
            strSql &= "substring(P.NumeroIdentificacao,9,len(p.NumeroIdentificacao)) AS [Numero Identifificacao Restante], "
            strSql &= "cast(YEAR(P.DATA_VAL) AS VARCHAR(50)) + '/' + case when (month(p.DATA_VAL)<10) then '0' else '' end + cast(month(p.DATA_VAL) AS VARCHAR(50)) + '/' + case when (day(p.DATA_VAL)<10) then '0' else '' end + cast(day(p.DATA_VAL) AS VARCHAR(50))  AS [Validade Identifificacao], "
            strSql &= "p.NIB [NIB], "
            strSql &= "p.IBAN [IBAN], "
            strSql &= "p.SWIFT_BIC [SWIFT_BIC],"
            strSql &= "C.CATEGORIA AS [Categoria Profissional], "
            strSql &= "cast(YEAR(P.DataEntradaEscola) AS VARCHAR(50)) + '/' + case when (month(p.DataEntradaEscola)<10) then '0' else '' end + cast(month(p.DataEntradaEscola) AS VARCHAR(50)) + '/' + case when (day(p.DataEntradaEscola)<10) then '0' else '' end + cast(day(p.DataEntradaEscola) AS VARCHAR(50)) AS [Data Entrada Escola], "
            strSql &= "cast(YEAR(P.DATAINIC) AS VARCHAR(50)) + '/' + case when (month(p.DATAINIC)<10) then '0' else '' end + cast(month(p.DATAINIC) AS VARCHAR(50)) + '/' + case when (day(p.DATAINIC)<10) then '0' else '' end + cast(day(p.DATAINIC) AS VARCHAR(50)) AS [Data Entrada Funcao Publica], "
            strSql &= "p.INDICE [Indice Vencimento], "
            ' A value of 13 or more gives 'Superior a P13', and a value from 1 to 12 such as 5
            ' gives 'Entre P5 e P6'. Zero, negative or null values fall through to ''.
            strSql &= "case when (p.RemunTransitoriaIntervalo>=13) then 'Superior a P13' else case when (p.RemunTransitoriaIntervalo>0) then 'Entre P' + cast(p.RemunTransitoriaIntervalo as varchar(50)) + ' e P' + cast(p.RemunTransitoriaIntervalo+1 as varchar(50)) else '' end end [Intervalo Remun Transitoria], "
            ' A positive transitional pay value wins. Otherwise the salary of the most recent
            ' PessoalEscaloes row is taken, ordered by DataAlteracao descending and skipping rows
            ' whose date is null. With no such row the column is NULL.
            strSql &= "case when (isnull(p.remuneracaotransitoria,0)>0) then p.remuneracaotransitoria else (SELECT  TOP 1 CNNInovarPessoal.Escaloes.Vencimento "
            strSql &= "FROM CNNInovarPessoal.PessoalEscaloes INNER JOIN "
            strSql &= "CNNInovarPessoal.Escaloes ON CNNInovarPessoal.PessoalEscaloes.IDEscalao = CNNInovarPessoal.Escaloes.PK_Escaloes "
            strSql &= "WHERE (CNNInovarPessoal.PessoalEscaloes.IDFuncionario = p.pk_pessoal) AND (CNNInovarPessoal.PessoalEscaloes.DataAlteracao IS NOT NULL) "
            strSql &= "ORDER BY CNNInovarPessoal.PessoalEscaloes.DataAlteracao DESC) end [Vencimento Base], "
            strSql &= "V.CodVinc AS [Codigo Vinculo], "
            strSql &= "V.VinculoContinente AS Vinculo, "
            ' The school code comes from the agrupamento join when EscolaExerceAgrupamento is
            ' non-zero, and from the escola join otherwise. Both joins use P.Escola but against
            ' different key columns.
            strSql &= "case when (P.EscolaExerceAgrupamento <> 0) then MA2.Cod_Agrupamento else me2.Cod_Escola END AS [Codigo Escola Exerce], "
            ' FOR XML PATH('') concatenates each qualification prefixed with ', ' into one string.
            ' SUBSTRING starting at 3 removes the leading separator, and the result is capped at
            ' 255 characters.
            strSql &= "(select substring( "
            strSql &= "(select ', '+FormacaoAcademica AS 'data()' from CNNInovarPessoal.PessoalHabilitacoes INNER JOIN "
            strSql &= "CNNInovarPessoal.ME_FormacaoAcademica ON CNNInovarPessoal.PessoalHabilitacoes.Habilitacao = CNNInovarPessoal.ME_FormacaoAcademica.PK_FormacaoAcademica "
            strSql &= "where(CNNInovarPessoal.PessoalHabilitacoes.FK_Pessoal = P.PK_Pessoal) "
            strSql &= "for xml path('')) ,3, 255)) as [Habilitacao], "
            strSql &= "MS.Situacao [Situacao Na Escola], "
            ' IRS status is 'I' when IsentoIRS is 1, otherwise 'A' when the situation's CodSitND
            ' is 1090, otherwise 'N'. IsentoIRS is checked first, so it takes precedence.
            strSql &= "case when (p.IsentoIRS=1) then 'I' else case when (ms.CodSitND = 1090) then 'A' else 'N' end end [Situacao IRS], "
            strSql &= "cast(YEAR(P.TermoContrato) AS VARCHAR(50)) + '/' + case when (month(p.TermoContrato)<10) then '0' else '' end + cast(month(p.TermoContrato) AS VARCHAR(50)) + '/' + case when (day(p.TermoContrato)<10) then '0' else '' end + cast(day(p.TermoContrato) AS VARCHAR(50)) as [Data Fim Contrato], "
            ' Seniority adds up antiguidade for every service-time year up to and including the
            ' year of the joined row. For example, 120 days in the year before AnoCivil plus 365
            ' in AnoCivil gives 485.
            strSql &= "(SELECT    sum(antiguidade) "
            strSql &= "                FROM PessoalTempoServico "
            strSql &= "WHERE     (PessoalTempoServico.FK_Pessoal = p.PK_Pessoal) AND (PessoalTempoServico.Ano <= TS.Ano)) AS [Dias Antiguidade Funcao Publica], "
            ' Carriage returns and line feeds are replaced with spaces so a multi-line address
            ' fits on one line of the output.
            strSql &= "replace(replace(P.Morada, char(13),' '),char(10), ' ') AS Morada, "
            ' Gives 'CP4-CP3 ' with a trailing space. A null CP3 gives 'CP4- ', and a null Codigo
            ' makes the whole value NULL.
            strSql &= "T.Codigo + '-' + CASE WHEN (T.CP3 IS NULL) THEN '' ELSE T.CP3 END + ' ' AS [Codigo Postal], "
            strSql &= "T.Localidade  as [Localidade Codigo Postal], "
            strSql &= "P.TELEF AS [Nº Telefone], "
            ' Only the first character of the civil status is kept. The concelho and freguesia
            ' codes below keep only their last two characters.
            strSql &= "left(E.EstadoCivil,1) AS [Estado Civil], "
            strSql &= "d.CodDist as [Codigo Distrito Residencia], "
            strSql &= "D.Distrito, "
            strSql &= "right(mc.CodConc,2) as [Codigo Concelho Residencia], "
            strSql &= "MC.Concelho, "
            strSql &= "right(f.CodFreg,2) as [Codigo Freguesia Residencia], "
            strSql &= "F.Freguesia, "
            strSql &= "P.NUMFIL AS [Numero Dependentes], "
            strSql &= "P.NFILDEF AS [Numero Dependentes Def.], "
            strSql &= "P.NUMTIT AS [Numero Titulares IRS], "
            strSql &= "p.TAXAIRS AS [Taxa IRS Solicitada], "
            strSql &= "PSF.Escalao as [Escalao Abono Familia], "
            strSql &= "psf.RendimentoEscalao as [Rendimento Escalao Abono Familia], "
            strSql &= "PSF.RegimeMonoparental as [Regime Monoparental], "
            strSql &= "PSF.Gravidez as [Gravidez Risco], "
            strSql &= ""
            ' MAX reduces several discount rows to a single beneficiary number. The fixed discount
            ' identifiers (3 and 33 here, then 2 and 21) select which discount each column
            ' reports.
            strSql &= "(SELECT    MAX(NumBeneficiario)"
            strSql &= "                FROM PessoalDescontos INNER JOIN Descontos ON FK_Desconto = PK_Desconto "
            strSql &= "WHERE     (FK_Pessoal = p.PK_Pessoal) AND (TipoDesconto IN (3, 33))) AS [Nº ADSE], "
            strSql &= "(SELECT    MAX(NumBeneficiario)"
            strSql &= "                FROM PessoalDescontos "
            strSql &= "WHERE     (FK_Pessoal = p.PK_Pessoal) AND (FK_Desconto = 2)) AS [Nº CGA], "
            strSql &= "(SELECT    MAX(NumBeneficiario)"
            strSql &= "                FROM PessoalDescontos "
            strSql &= "WHERE     (FK_Pessoal = p.PK_Pessoal) AND (FK_Desconto = 21)) AS [Nº SS], "
            strSql &= "MCF.Descricao AS [Motivo Cessou], "
            ' Style 105 tells CONVERT to read dd-mm-yyyy when the source value is text.
            strSql &= "CONVERT(DATETIME,P.DataCessacaoFuncao,105) AS [Data Cessou], "
            strSql &= "P.NumeroFuncionarioMunicipio as [Numero Municipio] "
            strSql &= "FROM CNNInovarPessoal.Pessoal AS P LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_QZP AS MQZP ON P.CodProvimentoME = MQZP.CodQZP LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.CategoriaProfissional AS C ON P.ID_Categoria = C.PK_CategoriaProfissional LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Acessos AS V ON P.Vinculo = V.PK_MEAcessos LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.EstadosCivis AS E ON P.ID_EstadoCivil = E.PK_EstadoCivil LEFT OUTER JOIN "
            strSql &= "CNNInovarMISI.[T_CODIGOS_POSTAIS] AS T ON P.ID_CodPostal = T.ID LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.Me_TipoIdentificacao AS TI ON P.FK_TipoIdentificacao = TI.PK_ME_TipoIdentificacao LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.Me_Nacionalidade AS N ON P.Nacionalidade = N.PK_Nacionalidade LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.Me_Distritos AS D ON P.Distrito = D.PK_MEDistrito LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Concelhos AS MC ON P.Concelho = MC.PK_MEConcelho LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Situacao_PD AS MS ON P.Situacao = Ms.PK_SituacaoPD LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.Me_Distritos AS D2 ON P.Provimento = d2.PK_MEDistrito LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Escolas AS ME ON P.CodProvimentoME = ME.Cod_Escola LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Agrupamentos AS MA ON P.CodProvimentoME = MA.Cod_Agrupamento LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Escolas AS ME2 ON P.Escola = me2.PK_MEEscola LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Agrupamentos AS MA2 ON P.escola = MA2.PK_Agrupamento LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.Pessoal AS P2 ON P.ID_FuncResponsavel = P2.PK_Pessoal LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.ME_Freguesias AS F ON P.Freguesia = F.PK_MEFreguesia LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.D_MotivoCessacaoFuncao" & vbTab & "AS MCF ON P.FK_MotivoCessacaoFuncao = MCF.PK_MotivoCessacaoFuncao  LEFT OUTER JOIN "
            strSql &= "CNNInovarPessoal.PessoalTempoServico AS TS on P.PK_Pessoal = TS. FK_Pessoal left outer join "
            ' Family allowance data is joined on the same year as the service-time row, so it also
            ' follows AnoCivil.
            strSql &= "CNNInovarPessoal.PessoalSubsidioFamiliar as PSF on p.PK_Pessoal=psf.FK_Pessoal and ts.Ano=psf.AnoCivil "
            ' AnoCivil is bound as a parameter, while the key list is inlined as text by BuildIN.
            strSql &= "WHERE (P.Deleted = 0) and (TS.Ano = @AnoCivil) and (p.activo<>0) and (p.docente='N') " & _
                   "and (p.PK_Pessoal in " & GLOBAL_.UtilService.BuildIN(LPks, "") & ") "
            strSql &= "order by p.NOME"

            ' The CNNInovarPessoal. and CNNInovarMISI. placeholders are replaced with the
            ' configured database names plus '.dbo.' so the query can span both databases. This
            ' must happen before SQL.Q, and the placeholder prefix must match exactly for Replace
            ' to find it.
            strSql = Replace(strSql, "CNNInovarPessoal.", SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Pessoal & ".dbo.")
            strSql = Replace(strSql, "CNNInovarMISI.", SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Misi & ".dbo.")

            Dim s As New GLOBAL_.UtilService

            Dim D As DataTable

            ' The query runs against the Pessoal connection with only @AnoCivil as a parameter,
            ' and the result is returned as is.
            D = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter("AnoCivil", AnoCivil))
            Return D
        End Function

        ''' <summary>
        ''' Returns one row per descendant of active, non-deleted, non-teaching staff in LPks, each
        ''' tagged 'D' in the Tipo column. Table names come from the DALPESSOAL.Tables constants
        ''' instead of being hard-coded.
        ''' </summary>
        Public Function GetListaDescendesntes(ByVal LPks As List(Of Integer)) As DataTable

            Dim s As New GLOBAL_.UtilService

            Dim strSql As String = "select PD.fk_pessoal AS [Identificador_Pessoal], P.NUMPROC AS [Processo], P.Nome AS [Nome],  "
            strSql &= "'D' as [Tipo], "
            strSql &= "PD.NomeDescendente AS [Nome descendente], "
            strSql &= "PD.Sexo, "
            ' Same yyyy/mm/dd text formatting as in GetListaPessoal, and a null birth date gives
            ' NULL.
            strSql &= "cast(YEAR(PD.DataNascimento) AS VARCHAR(50)) + '/' + case when (month(PD.DataNascimento)<10) then '0' else '' end + cast(month(PD.DataNascimento) AS VARCHAR(50)) + '/' + case when (day(PD.DataNascimento)<10) then '0' else '' end + cast(day(PD.DataNascimento) AS VARCHAR(50))  AS [Data Nascimento],  "
            ' Only 0 maps to 'N'. Any other value, including null (where the comparison is
            ' unknown), gives 'S'. The Deficiente flag below follows the same rule.
            strSql &= "CASE WHEN Pd.AbonoFamilia = 0 THEN 'N' ELSE 'S' END AS [Abono Familia], "
            strSql &= "case when Pd.Deficiente=0 then 'N' else 'S' end as [Descendente Deficiente], "
            strSql &= "P.NumeroFuncionarioMunicipio as [Numero Municipio] "
            strSql &= "from " & DALPESSOAL.Tables.PessoalDescendente & " AS PD inner join " & DALPESSOAL.Tables.Pessoal & " AS P on PD.FK_Pessoal = P.PK_Pessoal "
            ' DATEDIFF with YY counts calendar-year boundaries, not full years of age. Someone
            ' born late in year X is counted as 26 from the first day of year X+26, even though
            ' they are still 25, so the age cut-off applies by calendar year.
            strSql &= "where P.DOCENTE='N' and P.Deleted = 0 and P.activo<>0 and (p.PK_Pessoal in " & GLOBAL_.UtilService.BuildIN(LPks, "") & ") and (DATEDIFF(YY,PD.DataNascimento,getdate())<=25)  "
            strSql &= "order by P.nome "

            Dim D As DataTable

            ' All values are inlined in the SQL text, so the call passes SQL.EmptyParam.
            D = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.EmptyParam)

            Return D

        End Function


    End Class
End Namespace
