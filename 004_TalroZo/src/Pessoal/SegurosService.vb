' Maintains insurer records and builds, stores and audits a monthly contribution file from payroll
' data. CalculaValorFicheiroSeguros turns pay records, allowance sums, rate tables and absence-day
' records into a list of line DTOs. The registry methods store those lines under one header record
' per year and month. DaFicheiroSeguros is the usual entry point: it finds the header with
' DaIDFicheiroSeguros, and when there is none and the month is not blocked it calculates and saves
' through GravaFicheiroSeguros, then reads the stored lines back. Edits and deletions of stored
' lines write an audit row through InsereRegistoFicheiroSegurosValoresLOG before they change data.
Imports TalroZo.GLOBAL_.UtilService

Imports InovarDal

Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace Pessoal
''' <summary>
''' Holds no fields, so instances can be created per call. Each method reaches the database either
''' through the DALVENC active-record types or through raw SQL on the VencimentosP connection.
''' </summary>
Public Class SegurosService

    ''' <summary>
    ''' Loads the insurer whose Nome column equals the Sigla argument through the active-record
    ''' constructor. A row that loads is not new, so IsNew = False means a row with that name
    ''' exists.
    ''' </summary>
    Public Function VerificaExisteSeguro(ByVal Sigla As String) As Boolean
        Dim ExisteSeguro As Boolean = False

        Dim S As New GalmelioDal.DALVENC.Seguradora(DALVENC.Seguradora.Columns.Nome, Sigla)
        If S.IsNew = False Then
            ExisteSeguro = True
        End If

        Return ExisteSeguro
    End Function
    ''' <summary>
    ''' Runs the same name check but leaves out the row whose Numero equals IgnoraId, so a record
    ''' being edited is not counted as a duplicate of itself. Any other matching row returns True.
    ''' </summary>
    Public Function VerificaExisteSeguro(ByVal Sigla As String, ByVal IgnoraId As Integer) As Boolean
        Dim ExisteSeguro As Boolean = False
        Dim Dt As DataTable = DALVENC.DB.Select.From(DALVENC.Seguradora.Schema).Where(DALVENC.Seguradora.Columns.Nome).IsEqualTo(Sigla).And(DALVENC.Seguradora.Columns.Numero).IsNotEqualTo(IgnoraId).ExecuteDataSet().Tables(0)

        If Dt.Rows.Count > 0 Then
            ExisteSeguro = True
        End If

        Return ExisteSeguro
    End Function
    ''' <summary>
    ''' Returns Nothing when no row has that Nome. When several rows match, only the first row
    ''' returned is mapped. Missing columns fall back to 0 or an empty string through DataRows.Try.
    ''' </summary>
    Public Function DevSeguro(ByVal Sigla As String) As DALDTOs.DTOSeguradora
        Dim S As DALDTOs.DTOSeguradora = Nothing
        Dim Dt As DataTable = DALVENC.DB.Select.From(DALVENC.Seguradora.Schema).Where(DALVENC.Seguradora.Columns.Nome).IsEqualTo(Sigla).ExecuteDataSet().Tables(0)

        If Dt.Rows.Count > 0 Then
            Dim Rw As DataRow = Dt.Rows(0)
            S = New DALDTOs.DTOSeguradora
            S.Id = DataRows.Try(Rw, DALVENC.Seguradora.Columns.Numero, 0)
            S.Email = DataRows.Try(Of String)(Rw, DALVENC.Seguradora.Columns.Email, "")
            S.IdCodPostal = DataRows.Try(Rw, DALVENC.Seguradora.Columns.IDCodigoPostal, 0)
            S.Morada1 = DataRows.Try(Of String)(Rw, DALVENC.Seguradora.Columns.Morada, "")
            S.Morada2 = DataRows.Try(Of String)(Rw, DALVENC.Seguradora.Columns.Morada2, "")
            S.NIB = DataRows.Try(Of String)(Rw, DALVENC.Seguradora.Columns.NConta, "")
            S.Nome = DataRows.Try(Of String)(Rw, DALVENC.Seguradora.Columns.Nome, "")
        End If

        Return S
    End Function
    ''' <summary>
    ''' Loads by Seg.Id and overwrites every mapped field before saving under the given user. NIB is
    ''' written to NConta and Morada1 to Morada, so these names must stay paired with DevSeguro's
    ''' reads.
    ''' </summary>
    Public Sub GravaSeguro(ByVal Seg As DALDTOs.DTOSeguradora, ByVal Utilizador As String)
        Dim S As New GalmelioDal.DALVENC.Seguradora(Seg.Id)
        S.Nome = Seg.Nome
        S.NConta = Seg.NIB
        S.Email = Seg.Email
        S.Morada = Seg.Morada1
        S.Morada2 = Seg.Morada2
        S.IDCodigoPostal = Seg.IdCodPostal
        S.Save(Utilizador)
    End Sub
    ''' <summary>
    ''' Deletes every insurer row whose Numero equals Id and passes the user name through to the DAL
    ''' delete call.
    ''' </summary>
    Public Sub ApagarSeguro(ByVal Id As Integer, ByVal Utilizador As String)
        DALVENC.Seguradora.Delete(DALVENC.Seguradora.Columns.Numero, Id, Utilizador)
    End Sub

#Region "Descontos Recorrentes"

#Region "Ficheiros"

    ''' <summary>
    ''' Builds the lines in stages whose order matters. First come staff with DescontaSS = 0, at a
    ''' fixed 10 percent, with their type 1 absence days and any subsidy-month lines. Their amounts
    ''' and rates are then adjusted and their Desconto computed. Staff with DescontaSS &lt;&gt; 0
    ''' are appended next, with table-driven rates, and days are reduced. Stored deductions then
    ''' fill any Desconto still at zero. Meal-allowance lines are split off if requested,
    ''' zero-remuneration lines are dropped, entity rates are applied and the list is sorted by
    ''' name. Moving a stage changes which lines it reaches.
    ''' </summary>
    Public Function CalculaValorFicheiroSeguros(ByVal Mes As Integer, ByVal Ano As Integer, ByVal IncluirSR As Boolean) As List(Of DALDTOs.DTOLinhaFicheiroSeguros)
        Dim L As New List(Of DALDTOs.DTOLinhaFicheiroSeguros)

        Dim MesString As String
        Dim MesReferencia As String
        Dim NaturezaRemun As String
        Dim NumDias As Integer

        Dim VenUtilSer As New UtilVencimentosService
        Dim PesServ As New PessoalService

        Dim DicDocumentosIRS As Dictionary(Of Integer, DALDTOs.DTOPessoalDescontos) = PesServ.DevDcInformacaoDescontosSegSocialPessoal
        Dim DcNumeroProcessoFuncs As Dictionary(Of Integer, Integer) = PesServ.DevDicNumerosProcessosPessoal
        Dim DcNumSegSocPessoal As Dictionary(Of Integer, String) = PesServ.DevDcNumSegSocPessoal

        ' Mes 13 and 14 are the two subsidy runs named in the labels below: nature "F" or "N",
        ' zero days, and a reference month taken from the month the service reports for that
        ' subsidy in Ano. Any other Mes is an ordinary month with nature "P" and 30 days.
        Select Case Mes
            Case 13 ' Subsidio de Férias
                NaturezaRemun = "F"
                MesString = "SF"
                Dim MesSubFerias As Integer = VenUtilSer.DaMesSubFeriasExpCGA(Ano)
                ' Zero-pads the subsidy month, so a returned month of 6 gives the year digits
                ' followed by "06", and 11 gives the year followed by "11".
                MesReferencia = CStr(Ano) & (If(MesSubFerias < 10, "0", "")) & CStr(MesSubFerias)
                NumDias = 0

            Case 14 ' Subsidio de Natal
                NaturezaRemun = "N"
                MesString = "SN"

                Dim MesSubNatal As Integer = VenUtilSer.DaMesSubNatalExpCGA(Ano)
                MesReferencia = CStr(Ano) & (If(MesSubNatal < 10, "0", "")) & CStr(MesSubNatal)
                NumDias = 0

            Case Else
                NaturezaRemun = "P"
                ' Mes 7 gives MesString "07" and MesReferencia the year digits followed by "07".
                ' Every line's AnoMes_Referencia is set from this value near the end.
                MesString = (If(Mes < 10, "0", "")) & CStr(Mes)
                MesReferencia = CStr(Ano) & MesString
                NumDias = 30

        End Select

        Dim DcEscolaSeguro As DALVENC.Escola
        DcEscolaSeguro = New DALVENC.Escola(1)
        Dim CodSeguro As String = DcEscolaSeguro.CodigoSS
        Dim DesignacaoSeguro As String = DcEscolaSeguro.DescricaoSS
        Dim NumeroSeguradora As String = DcEscolaSeguro.NumeroSS

        Dim lstIdsAbonosCGA As List(Of Integer) = VenUtilSer.DaListaIdsAbonosCGA(0)
        Dim lstIdsAbonosSS As List(Of Integer) = VenUtilSer.DaListaIdsAbonosSS(0)

        ' This 10 percent allowance list drives the first query and the subsidy-month queries for
        ' staff with DescontaSS = 0. The DescontaSS <> 0 queries use lstIdsAbonosSS instead.
        Dim lstIdsAbonosSS_10Perc As List(Of Integer) = VenUtilSer.DaListaIdsAbonosSS10Perc(0)

        ' The rate table's name depends on Ano and is pasted into the later SQL text as a table
        ' name, so whatever the service returns must be a table that exists on the VencimentosP
        ' connection.
        Dim TabelaTaxasSS As String = VenUtilSer.DaNomeTabelaTaxasSegurancaSocial(Ano)
        Dim Qu As String


        Qu = "SELECT MIN(Vencimentos.ID) AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total "
        Qu += "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento "
        ' The month list is built by string concatenation: Mes = 5 gives IN(5, 25, 35), so pay
        ' records stored under month codes prefixed with 2 or 3 are included with the plain month.
        ' Mes = 13 gives IN(13, 213, 313). Grouping is by person rather than by pay record, so
        ' each person gets one row: the smallest matching pay id and the rounded sum over all of
        ' them.
        Qu += "WHERE (Vencimentos.Mes IN(" & Mes & ", 2" & Mes & ", 3" & Mes & ")) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS = 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS_10Perc, "") & ") "
        Qu += "GROUP BY Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS "
        Dim Dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)

        Dim LstIdsVenc As New List(Of Integer)
        For Each R As DataRow In Dt.Rows
            Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
            DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
            DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
            DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
            ' When the per-person discount information holds an entry for this person, its
            ' NumBeneficiario replaces the SegurancaSocial column value.
            If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
            DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
            ' A null birth date becomes the fallback DateTime, so calculated lines always carry a
            ' formatted Data_Nascimento.
            DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
            DTOLFS.Numero_Dias = NumDias
            DTOLFS.Sinal_Remuneracao = "+"
            DTOLFS.SinalDias = "+"
            DTOLFS.Sigla_NaturezaRemun = NaturezaRemun
            DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
            ' Fixed rate for this group. It can be replaced further down for staff with
            ' InscritoCGA15Dez set, and it is the rate used when Desconto is computed for these
            ' lines.
            DTOLFS.Taxa_Funcionario = 10R
            DTOLFS.Desconto = 0R
            DTOLFS.IdTaxa = 1
            DTOLFS.DiasDescontar = 0
            DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
            L.Add(DTOLFS)
            ' LstIdsVenc collects every pay id placed in L. The later Remun1, deduction and
            ' meal-allowance queries are restricted to it.
            LstIdsVenc.Add(DTOLFS.FK_Vencimento)
        Next

        ' The -1 placeholder keeps the In and BuildIN lists used below from being empty when the
        ' first query produced no line.
        If LstIdsVenc.Count = 0 Then LstIdsVenc.Add(-1)

        'Espcial isenção de descontos CGA
        '- Descontar pelas faltas ao trabalho coincidentes com o 1.º dia de baixa médica Doença Prolongada caso existam para o vencimentoo de Subsidio de "Feras Sub Natal" ou Subsidio de Natal consoante exitam. 

        Dim DcNumDias As New Dictionary(Of String, Integer)
        ' Reads the Remun1 rows of Tipo 1 for the collected pay ids. They give a day count per
        ' person and pay record.
        Dt = DALVENC.DB.Select(DALVENC.Remun1.Columns.Dias, DALVENC.Remun1.Columns.IDFuncionario, DALVENC.Remun1.Columns.IDVencimento).
                From(DALVENC.Remun1.Schema).
                Where(DALVENC.Remun1.Columns.Tipo).IsEqualTo(1).
                And(DALVENC.Remun1.Columns.IDVencimento).In(LstIdsVenc).
                ExecuteDataSet().Tables(0)

        For Each Rw As DataRow In Dt.Rows
            Dim NumDias1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.Dias, 0)
            Dim IDFunc1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.IDFuncionario, 0)
            Dim IDVenc1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.IDVencimento, 0)
            ' The key joins person and pay id, so person 42 on pay 1001 gives "42#1001". When
            ' several rows share a key, the first one read is kept and the rest are ignored.
            If DcNumDias.ContainsKey(IDFunc1 & "#" & IDVenc1) = False Then
                DcNumDias.Add(IDFunc1 & "#" & IDVenc1, NumDias1)
            End If
        Next

        For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In L
            If DcNumDias.ContainsKey(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento) = True Then
                ' Only recorded here; the days are subtracted once, in the loop over every line
                ' below.
                DtoFol.DiasDescontar = DcNumDias.Item(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento)
            End If
        Next

        'SUBSIDIO DE FÉRIAS 
        'SUBSIDIO DE NATAL
        Select Case Mes
            ' The cases are expressions evaluated in order, so when Mes equals the month returned
            ' for the holiday subsidy this branch runs and the second branch is skipped even if it
            ' returns the same month. If the service returns 6 and Mes = 6, the Mes = 13 pay
            ' records are added as "F" lines next to the month's ordinary lines.
            Case VenUtilSer.DaMesSubFeriasExpCGA(Ano)
                Qu = "SELECT Vencimentos.ID AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total "
                Qu += "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento "
                ' Unlike the first query, this one also groups by pay id, so a person with two Mes
                ' = 13 pay records gets two lines, each with its own id and total.
                Qu += "WHERE (Vencimentos.Mes = 13) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS = 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS_10Perc, "") & ") "
                Qu += "GROUP BY Vencimentos.ID, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS "

                Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
                For Each R As DataRow In Dt.Rows
                    Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
                    DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
                    DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
                    DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
                    If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
                    DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
                    DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
                    DTOLFS.Numero_Dias = 0
                    DTOLFS.Sinal_Remuneracao = "+"
                    DTOLFS.SinalDias = "+"
                    DTOLFS.Sigla_NaturezaRemun = "F"
                    DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
                    DTOLFS.Taxa_Funcionario = 10R
                    DTOLFS.Desconto = 0R
                    DTOLFS.IdTaxa = 1
                    DTOLFS.DiasDescontar = 0
                    DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
                    L.Add(DTOLFS)
                    ' These ids are added after the Tipo 1 lookup, so they take part only in the
                    ' later Tipo 2, deduction and meal-allowance queries.
                    LstIdsVenc.Add(DTOLFS.FK_Vencimento)
                Next

            ' Mirrors the holiday branch for the Mes = 14 pay records, with nature "N".
            Case VenUtilSer.DaMesSubNatalExpCGA(Ano)
                Qu = "SELECT Vencimentos.ID AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total "
                Qu += "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento "
                Qu += "WHERE (Vencimentos.Mes = 14) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS = 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS_10Perc, "") & ") "
                Qu += "GROUP BY Vencimentos.ID, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS "
                Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
                For Each R As DataRow In Dt.Rows
                    Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
                    DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
                    DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
                    DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
                    If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
                    DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
                    DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
                    DTOLFS.Numero_Dias = 0
                    DTOLFS.Sinal_Remuneracao = "+"
                    DTOLFS.SinalDias = "+"
                    DTOLFS.Sigla_NaturezaRemun = "N"
                    DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
                    DTOLFS.Taxa_Funcionario = 10R
                    DTOLFS.Desconto = 0R
                    DTOLFS.IdTaxa = 1
                    DTOLFS.DiasDescontar = 0
                    DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
                    L.Add(DTOLFS)
                    LstIdsVenc.Add(DTOLFS.FK_Vencimento)
                Next
        End Select

        ' PESSOAL SEM VÍNCULO
        Qu = DALVENC.DB.Select(DALVENC.Vencimento.IDFuncionarioColumn.QualifiedName & " AS IDFuncionario", DALVENC.Vencimento.IdColumn.QualifiedName & " AS IdVencimento", "SUM(" & DALVENC.VencimentosAbono.Columns.Valor & ") AS Total2").
            From(DALVENC.Vencimento.Schema).
            InnerJoin(DALVENC.Pessoal.Pk_PessoalColumn, DALVENC.Vencimento.IDFuncionarioColumn).
            InnerJoin(DALVENC.VencimentosAbono.IDVencimentoColumn, DALVENC.Vencimento.IdColumn).BuildSqlStatement
        ' The WHERE is appended as raw text after the builder's statement and keeps only the
        ' Vinculo value 11. It has no month, year or allowance filter, so each row is the sum of
        ' every allowance on one pay record.
        Qu &= " WHERE " & DALVENC.Pessoal.Columns.Vinculo & "=11"
        Qu &= " GROUP BY " & DALVENC.Vencimento.IDFuncionarioColumn.QualifiedName & ", " & DALVENC.Vencimento.IdColumn.QualifiedName
        Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
        For Each R As DataRow In Dt.Rows
            Dim IdFunc1 As Integer = DataRows.Try(R, "IDFuncionario", 0)
            Dim Valor1 As Double = DataRows.Try(Of Double)(R, "Total2", 0R)
            Dim idVenc As Integer = DataRows.Try(R, "IdVencimento", 0)
            ' Updates only lines already in L whose person and pay id both match. The first
            ' group's lines carry the smallest pay id per person, so they take the total of that
            ' one pay record.
            Dim LstDtoLinha1 As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.FK_Pessoal = IdFunc1 And x.FK_Vencimento = idVenc)
            For Each DTOFol1 As DALDTOs.DTOLinhaFicheiroSeguros In LstDtoLinha1
                ' Replaces the amount with the rounded sum, so 1234.567 becomes 1234.57.
                DTOFol1.Remuneracao_Final = Math.Round(Valor1, 2)
            Next
        Next

        ' Calcular a Taxa para Pessoal que se inscreveu na CGA, isto vai ser descontada na Seg. Social, mas a taxa fica clara que se mantém na CGA
        Dt = DALVENC.DB.Select(DALVENC.Pessoal.Columns.Pk_Pessoal, DALVENC.Pessoal.TaxaSSFuncinarioDescCGAColumn.QualifiedName).
            From(DALVENC.Pessoal.Schema).
            Where(DALVENC.Pessoal.Columns.InscritoCGA15Dez).IsNotEqualTo(0).
            ExecuteDataSet.Tables(0)
        ' Covers every person with InscritoCGA15Dez not equal to 0. This runs before the
        ' DescontaSS <> 0 lines are appended, so only that person's lines already in L get the new
        ' rate.
        For Each R As DataRow In Dt.Rows
            Dim IdFunc1 As Integer = DataRows.Try(R, DALVENC.Pessoal.Columns.Pk_Pessoal, 0)
            Dim Valor1 As Double = DataRows.Try(Of Double)(R, DALVENC.Pessoal.Columns.TaxaSSFuncinarioDescCGA, 0R)
            ' A stored TaxaSSFuncinarioDescCGA is a fraction and is turned into a percentage, so
            ' 0.11 becomes 11. A stored 0 is replaced by the service's value for the year, used as
            ' returned.
            If Valor1 = 0 Then
                Valor1 = VenUtilSer.DaTaxaEntidadeSS_FuncDescontamCGA(Ano, False, 0, 0)
            Else
                Valor1 *= 100
            End If
            Dim LstDtoLinha1 As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.FK_Pessoal = IdFunc1)
            For Each DTOFol1 As DALDTOs.DTOLinhaFicheiroSeguros In LstDtoLinha1
                DTOFol1.Taxa_Funcionario = Valor1
            Next
        Next

        For Each DtoLin As DALDTOs.DTOLinhaFicheiroSeguros In L
            ' Computes Desconto only for the lines present now. A line of 1000.00 at rate 10 gives
            ' 1000 × 0.10 = 100.00, passed through Arredonda with 2 places. Lines appended later
            ' start at 0 and may be filled from stored deductions further down.
            DtoLin.Desconto = Arredonda(DtoLin.Remuneracao_Final * (DtoLin.Taxa_Funcionario / 100), 2, False)
        Next

        Qu = "SELECT MIN(Vencimentos.ID) AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total, ROUND(" & TabelaTaxasSS & ".Taxa * 100, 2) AS Taxa, " & TabelaTaxasSS & ".ID as IDTaxa "
        Qu &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento INNER JOIN " & TabelaTaxasSS & " ON Pessoal.TaxaSS = " & TabelaTaxasSS & ".ID "
        ' The second group is staff with DescontaSS <> 0 and the standard allowance list. It is
        ' joined to the year's rate table through Pessoal.TaxaSS and uses the same month-code
        ' list, giving one row per person with the smallest pay id.
        Qu &= "WHERE (Vencimentos.Mes IN(" & Mes & ", 2" & Mes & ", 3" & Mes & ")) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS <> 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS, "") & ") "
        Qu &= "GROUP BY Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS, " & TabelaTaxasSS & ".Taxa, " & TabelaTaxasSS & ".ID "

        Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
        For Each R As DataRow In Dt.Rows
            Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
            DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
            DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
            DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
            If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
            DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
            DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
            DTOLFS.Numero_Dias = NumDias
            DTOLFS.Sinal_Remuneracao = "+"
            DTOLFS.SinalDias = "+"
            DTOLFS.Sigla_NaturezaRemun = NaturezaRemun
            DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
            ' The employee rate comes from Valor_Percentagem in the per-person discount
            ' information. Without an entry, Taxa_Funcionario keeps the DTO's initial value.
            Dim DTODescontos As DALDTOs.DTOPessoalDescontos = Dictionaries.Try(Of Integer, DALDTOs.DTOPessoalDescontos)(DicDocumentosIRS, DTOLFS.FK_Pessoal, Nothing)
            If Not DTODescontos Is Nothing Then
                DTOLFS.Taxa_Funcionario = DTODescontos.Valor_Percentagem
            End If
            DTOLFS.Desconto = 0R
            ' IdTaxa records which row of the year's rate table applied; the first group always
            ' uses 1.
            DTOLFS.IdTaxa = DataRows.Try(R, "IDTaxa", 0)
            DTOLFS.DiasDescontar = 0
            DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
            L.Add(DTOLFS)
            LstIdsVenc.Add(DTOLFS.FK_Vencimento)
        Next

        'Pessoal profissional
        Dim LstProf As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.Sigla_NaturezaRemun = "P")
        ' Reapplies the Tipo 1 day counts to every "P" line, now including the second group. It
        ' assigns rather than adds, so the first group's values are unchanged.
        For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In LstProf
            If DcNumDias.ContainsKey(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento) = True Then
                DtoFol.DiasDescontar = DcNumDias.Item(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento)
            End If
        Next

        'Pessoal profissional - Baixa médica Doença Prolongada promovidos com Subsídio
        '- Encontrar as faltas para baixa médica 
        '	Data-faltas_funcionario.Data_Falta>= [médico-baixas_medicas.dataini] e 
        ' 	Data-faltas_funcionario.Data_Falta>= [médico-baixas_medicas.datafim]
        Dim DcNumDias1 As New Dictionary(Of String, Integer)
        ' Looks up the Tipo 2 rows over the extended id list, which includes subsidy pay ids,
        ' though only "P" lines read them.
        Dt = DALVENC.DB.Select(DALVENC.Remun1.Columns.Dias, DALVENC.Remun1.Columns.IDFuncionario, DALVENC.Remun1.Columns.IDVencimento).
                From(DALVENC.Remun1.Schema).
                Where(DALVENC.Remun1.Columns.Tipo).IsEqualTo(2).
                And(DALVENC.Remun1.Columns.IDVencimento).In(LstIdsVenc).
                ExecuteDataSet().Tables(0)

        For Each Rw As DataRow In Dt.Rows
            Dim NumDias1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.Dias, 0)
            Dim IDFunc1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.IDFuncionario, 0)
            Dim IDVenc1 As Integer = DataRows.Try(Rw, DALVENC.Remun1.Columns.IDVencimento, 0)
            If DcNumDias1.ContainsKey(IDFunc1 & "#" & IDVenc1) = False Then
                DcNumDias1.Add(IDFunc1 & "#" & IDVenc1, NumDias1)
            End If
        Next

        LstProf = L.FindAll(Function(x) x.Sigla_NaturezaRemun = "P")

        For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In LstProf
            ' Tipo 2 days are added to the Tipo 1 days already set, so 3 of Tipo 1 and 2 of Tipo 2
            ' give DiasDescontar 5.
            If DcNumDias1.ContainsKey(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento) = True Then
                Dim NumDias1 As Integer = DcNumDias1.Item(DtoFol.FK_Pessoal & "#" & DtoFol.FK_Vencimento)
                DtoFol.DiasDescontar += NumDias1
            End If
        Next

        For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In L
            ' A "P" line with 30 days and 5 to deduct ends at 25. With 32 to deduct it ends at -2
            ' and SinalDias becomes "-". Subsidy lines start at 0 with nothing to deduct and stay
            ' 0. Lines appended after this loop keep the days they were built with.
            DtoFol.Numero_Dias = System.Math.Round(DtoFol.Numero_Dias - DtoFol.DiasDescontar, 1)
            If DtoFol.Numero_Dias < 0 Then DtoFol.SinalDias = "-"
        Next

        'SUBSIDIO DE FÉRIAS 
        'SUBSIDIO DE NATAL
        Select Case Mes
            ' Uses the same ordered evaluation of computed cases as the earlier Select. These
            ' DescontaSS <> 0 subsidy lines are added after the day adjustment and keep 0 days.
            Case VenUtilSer.DaMesSubFeriasExpCGA(Ano)
                Qu = "SELECT Vencimentos.ID AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total, ROUND(" & TabelaTaxasSS & ".Taxa * 100, 2) AS Taxa, " & TabelaTaxasSS & ".ID as IDTaxa "
                Qu &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento INNER JOIN " & TabelaTaxasSS & " ON Pessoal.TaxaSS = " & TabelaTaxasSS & ".ID "
                Qu &= "WHERE (Vencimentos.Mes = 13) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS <> 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS, "") & ") "
                Qu &= "GROUP BY Vencimentos.ID, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS, " & TabelaTaxasSS & ".Taxa, " & TabelaTaxasSS & ".ID "
                Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
                For Each R As DataRow In Dt.Rows
                    Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
                    DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
                    DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
                    DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
                    If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
                    DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
                    DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
                    DTOLFS.Numero_Dias = 0
                    DTOLFS.Sinal_Remuneracao = "+"
                    DTOLFS.SinalDias = "+"
                    DTOLFS.Sigla_NaturezaRemun = "F"
                    DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
                    Dim DTODescontos As DALDTOs.DTOPessoalDescontos = Dictionaries.Try(Of Integer, DALDTOs.DTOPessoalDescontos)(DicDocumentosIRS, DTOLFS.FK_Pessoal, Nothing)
                    If Not DTODescontos Is Nothing Then DTOLFS.Taxa_Funcionario = DTODescontos.Valor_Percentagem
                    DTOLFS.Desconto = 0R
                    DTOLFS.IdTaxa = DataRows.Try(R, "IDTaxa", 0)
                    DTOLFS.DiasDescontar = 0
                    DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
                    L.Add(DTOLFS)
                    LstIdsVenc.Add(DTOLFS.FK_Vencimento)
                Next
            Case VenUtilSer.DaMesSubNatalExpCGA(Ano)
                Qu = "SELECT Vencimentos.ID AS IDVencimento, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)) AS Nome, Pessoal.DATA_NAS, ROUND(SUM(VencimentosAbonos.Valor), 2) AS Total, ROUND(" & TabelaTaxasSS & ".Taxa * 100, 2) AS Taxa, " & TabelaTaxasSS & ".ID as IDTaxa "
                Qu &= "FROM Vencimentos INNER JOIN Pessoal ON Vencimentos.IDFuncionario = Pessoal.Pk_Pessoal INNER JOIN VencimentosAbonos ON Vencimentos.ID = VencimentosAbonos.IDVencimento INNER JOIN " & TabelaTaxasSS & " ON Pessoal.TaxaSS = " & TabelaTaxasSS & ".ID "
                Qu &= "WHERE (Vencimentos.Mes = 14) AND (Vencimentos.Ano = " & Ano & ") AND (Pessoal.DescontaSS <> 0) AND (VencimentosAbonos.IDAbono IN " & BuildIN(lstIdsAbonosSS, "") & ") "
                Qu &= "GROUP BY Vencimentos.ID, Pessoal.Pk_Pessoal, Pessoal.SegurancaSocial, CAST(Pessoal.NOME AS VARCHAR(60)), Pessoal.DATA_NAS, " & TabelaTaxasSS & ".Taxa, " & TabelaTaxasSS & ".ID "
                Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)
                For Each R As DataRow In Dt.Rows
                    Dim DTOLFS As New DALDTOs.DTOLinhaFicheiroSeguros
                    DTOLFS.FK_Vencimento = DataRows.Try(R, "IDVencimento", 0)
                    DTOLFS.FK_Pessoal = DataRows.Try(R, "Pk_Pessoal", 0)
                    DTOLFS.Numero_SS = DataRows.Try(Of String)(R, "SegurancaSocial", "")
                    If DicDocumentosIRS.ContainsKey(DTOLFS.FK_Pessoal) Then DTOLFS.Numero_SS = DicDocumentosIRS.Item(DTOLFS.FK_Pessoal).NumBeneficiario
                    DTOLFS.Nome_Beneficiario = DataRows.Try(Of String)(R, "Nome", "")
                    DTOLFS.Data_Nascimento = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(R, "DATA_NAS", New DateTime(1900, 1, 1)))
                    DTOLFS.Numero_Dias = 0
                    DTOLFS.Sinal_Remuneracao = "+"
                    DTOLFS.SinalDias = "+"
                    DTOLFS.Sigla_NaturezaRemun = "N"
                    DTOLFS.Remuneracao_Final = DataRows.Try(Of Double)(R, "Total", 0R)
                    Dim DTODescontos As DALDTOs.DTOPessoalDescontos = Dictionaries.Try(Of Integer, DALDTOs.DTOPessoalDescontos)(DicDocumentosIRS, DTOLFS.FK_Pessoal, Nothing)
                    If Not DTODescontos Is Nothing Then DTOLFS.Taxa_Funcionario = DTODescontos.Valor_Percentagem
                    DTOLFS.Desconto = 0R
                    DTOLFS.DiasDescontar = 0
                    DTOLFS.IdTaxa = DataRows.Try(R, "IDTaxa", 0)
                    DTOLFS.Numero_Processo = Dictionaries.Try(Of Integer, Integer)(DcNumeroProcessoFuncs, DTOLFS.FK_Pessoal, 0)
                    L.Add(DTOLFS)
                    LstIdsVenc.Add(DTOLFS.FK_Vencimento)
                Next
        End Select

        ' Reads stored deductions whose Desconto type is 12 on the collected pay ids, with their
        ' pay id and amount.
        Dt = DALVENC.DB.Select(DALVENC.VencimentosDesconto.IDVencimentoColumn.QualifiedName & " AS IdVencimento", DALVENC.VencimentosDesconto.ValorDescontoColumn.QualifiedName & " AS ValorDesconto ").
            From(DALVENC.Desconto.Schema).
            InnerJoin(DALVENC.VencimentosDesconto.IDDescontoColumn, DALVENC.Desconto.IdColumn).
            Where(DALVENC.Desconto.Columns.TipoDesconto).IsEqualTo(12).
            And(DALVENC.VencimentosDesconto.Columns.IDVencimento).In(LstIdsVenc).
            ExecuteDataSet.Tables(0)
        For Each R As DataRow In Dt.Rows
            Dim ValorDesconto As Double = DataRows.Try(Of Double)(R, "ValorDesconto", 0R)
            Dim idVencimento As Integer = DataRows.Try(R, "IdVencimento", 0)
            ' Only lines still at Desconto 0 on that pay id receive the value, so amounts computed
            ' from a percentage above are kept. Once a line is filled with a nonzero amount it no
            ' longer matches, so later rows for the same pay id leave it alone.
            Dim LstDtoFol As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.Desconto = 0 And x.FK_Vencimento = idVencimento)
            For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In LstDtoFol
                DtoFol.Desconto = ValorDesconto
            Next
        Next

        ' SUBSIDIOS DE REFEICAO
        If IncluirSR Then
            ' Selects meal-allowance data: allowances whose budget classification is 'P50' with a
            ' nonzero value, joined to the VencSubRefeicao day counts and the pay record's card
            ' value, for the collected pay ids.
            Qu = "SELECT VencSubRefeicao.IDVencimento, VencSubRefeicao.DiasValorBase, VencSubRefeicao.Faltas, VencimentosAbonos.Valor, Vencimentos.ValorSubRefeicaoCartao "
            Qu &= "FROM  VencSubRefeicao INNER JOIN TabelaOrcamentos INNER JOIN VencimentosAbonos ON TabelaOrcamentos.ID = VencimentosAbonos.IDAbono ON VencSubRefeicao.IDVencimento = VencimentosAbonos.IDVencimento "
            Qu &= "INNER JOIN Vencimentos ON Vencimentos.ID = VencimentosAbonos.IDVencimento "
            Qu &= "WHERE (TabelaOrcamentos.TipoClassificacao = 'P50') AND (VencimentosAbonos.Valor <> 0) AND VencSubRefeicao.IDVencimento IN " & BuildIN(LstIdsVenc, "")

            Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)

            ' The snapshot is taken before this block adds anything, so the new "R" and "SR" lines
            ' are never used as source lines.
            Dim LstProf1 As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.Sigla_NaturezaRemun = "P")

            Dim IDVenc As Long
            Dim Valor As Double = 0
            Dim DiasUteis As Double = 0
            Dim NumFaltas As Double = 0
            Dim ValorFaltas As Double = 0
            Dim ValorRemun As Double = 0

            For Each Dr As DataRow In Dt.Rows
                IDVenc = 0
                Valor = 0
                DiasUteis = 0
                ValorFaltas = 0
                ValorRemun = 0
                IDVenc = DataRows.Try(Dr, "IDVencimento", 0)
                Valor = DataRows.Try(Of Double)(Dr, "Valor", 0R)
                DiasUteis = DataRows.Try(Of Double)(Dr, "DiasValorBase", 0R)
                NumFaltas = DataRows.Try(Dr, "Faltas", 0)
                ' Worked days are the base days minus absences, so 22 base days with 2 absences
                ' give 20.
                If NumFaltas > 0 Then DiasUteis -= NumFaltas

                If Valor <> 0 And DiasUteis <> 0 Then
                    ' The daily value depends on year, month and whether the pay record has a
                    ' positive card value. ValorFaltas is worked days times that daily value, and
                    ' ValorRemun is the part of the allowance above it. For example, Valor 100.00
                    ' with 20 days at 4.50 gives ValorFaltas 90.00 and ValorRemun 10.00.
                    Dim ValDia As Double = UtilVencimentosService.GetValorBaseDiaSubRefeicaoParaCalculo(Ano, Mes, DataRows.Try(Dr, "ValorSubRefeicaoCartao", 0) > 0)
                    ValorFaltas = Arredonda(DiasUteis * ValDia, 2, False)
                    ValorRemun = Arredonda(Valor - ValorFaltas, 2, False)

                    ' Find returns the first "P" line on that pay id. A row with no such line adds
                    ' nothing.
                    Dim DTOFic As DALDTOs.DTOLinhaFicheiroSeguros = LstProf1.Find(Function(x) x.FK_Vencimento = IDVenc)
                    If Not DTOFic Is Nothing Then
                        ' When ValorRemun is above 0, the allowance is split into an "R" line for
                        ' the excess (10.00 in the example) and an "SR" line for the day-based
                        ' part (90.00). Otherwise a single "SR" line carries the whole Valor. Each
                        ' new line copies identity, rates and day sign from the source line and
                        ' uses the worked days as Numero_Dias.
                        If ValorRemun > 0 Then
                            Dim DtoNovo As DALDTOs.DTOLinhaFicheiroSeguros = New DALDTOs.DTOLinhaFicheiroSeguros
                            DtoNovo.FK_Vencimento = DTOFic.FK_Vencimento
                            DtoNovo.FK_Pessoal = DTOFic.FK_Pessoal
                            DtoNovo.Numero_SS = DTOFic.Numero_SS
                            DtoNovo.Nome_Beneficiario = DTOFic.Nome_Beneficiario
                            DtoNovo.Data_Nascimento = DTOFic.Data_Nascimento
                            DtoNovo.Numero_Dias = DiasUteis
                            DtoNovo.Sinal_Remuneracao = "+"
                            DtoNovo.SinalDias = DTOFic.SinalDias
                            DtoNovo.Sigla_NaturezaRemun = "R"
                            DtoNovo.Remuneracao_Final = ValorRemun
                            DtoNovo.Taxa_Funcionario = DTOFic.Taxa_Funcionario
                            DtoNovo.Desconto = 0
                            DtoNovo.DiasDescontar = CInt(NumFaltas)
                            DtoNovo.IdTaxa = DTOFic.IdTaxa
                            DtoNovo.Numero_Processo = DTOFic.Numero_Processo
                            L.Add(DtoNovo)

                            DtoNovo = New DALDTOs.DTOLinhaFicheiroSeguros
                            DtoNovo.FK_Vencimento = DTOFic.FK_Vencimento
                            DtoNovo.FK_Pessoal = DTOFic.FK_Pessoal
                            DtoNovo.Numero_SS = DTOFic.Numero_SS
                            DtoNovo.Nome_Beneficiario = DTOFic.Nome_Beneficiario
                            DtoNovo.Data_Nascimento = DTOFic.Data_Nascimento
                            DtoNovo.Numero_Dias = DiasUteis
                            DtoNovo.Sinal_Remuneracao = "+"
                            DtoNovo.SinalDias = DTOFic.SinalDias
                            DtoNovo.Sigla_NaturezaRemun = "SR"
                            DtoNovo.Remuneracao_Final = ValorFaltas
                            DtoNovo.Taxa_Funcionario = DTOFic.Taxa_Funcionario
                            DtoNovo.Desconto = 0
                            DtoNovo.DiasDescontar = CInt(NumFaltas)
                            DtoNovo.IdTaxa = DTOFic.IdTaxa
                            DtoNovo.Numero_Processo = DTOFic.Numero_Processo
                            L.Add(DtoNovo)

                        Else
                            Dim DtoNovo As DALDTOs.DTOLinhaFicheiroSeguros = New DALDTOs.DTOLinhaFicheiroSeguros
                            DtoNovo.FK_Vencimento = DTOFic.FK_Vencimento
                            DtoNovo.FK_Pessoal = DTOFic.FK_Pessoal
                            DtoNovo.Numero_SS = DTOFic.Numero_SS
                            DtoNovo.Nome_Beneficiario = DTOFic.Nome_Beneficiario
                            DtoNovo.Data_Nascimento = DTOFic.Data_Nascimento
                            DtoNovo.Numero_Dias = DiasUteis
                            DtoNovo.Sinal_Remuneracao = "+"
                            DtoNovo.SinalDias = DTOFic.SinalDias
                            DtoNovo.Sigla_NaturezaRemun = "SR"
                            DtoNovo.Remuneracao_Final = Valor
                            DtoNovo.Taxa_Funcionario = DTOFic.Taxa_Funcionario
                            DtoNovo.Desconto = 0
                            DtoNovo.DiasDescontar = CInt(NumFaltas)
                            DtoNovo.IdTaxa = DTOFic.IdTaxa
                            DtoNovo.Numero_Processo = DTOFic.Numero_Processo
                            L.Add(DtoNovo)

                        End If
                    End If

                End If

            Next

        End If

        ' Testar Remuneração 0 para remover da Lista
        L.RemoveAll(Function(x) x.Remuneracao_Final = 0)

        ' reconhecimento do mes de referencia
        For Each DtoLin As DALDTOs.DTOLinhaFicheiroSeguros In L
            ' Every line still in the list, subsidy and meal-allowance lines included, gets the
            ' reference computed from Mes at the start.
            DtoLin.AnoMes_Referencia = MesReferencia
        Next

        ' junta o seguro a cada um dos vencs
        Dt = DALVENC.DB.Select(DALVENC.Pessoal.Columns.Pk_Pessoal, DALVENC.TaxasSegurancaSocialMaior2010.Columns.Valor1Taxa).
            From(DALVENC.TaxasSegurancaSocialMaior2010.Schema).
            InnerJoin(DALVENC.Pessoal.TaxaSSColumn, DALVENC.TaxasSegurancaSocialMaior2010.IdColumn).Where(DALVENC.Pessoal.Columns.TaxaSS).IsNotEqualTo(1).
            ExecuteDataSet().Tables(0)
        ' Reads the entity rate from TaxasSegurancaSocialMaior2010 for every person whose TaxaSS
        ' is not 1 and applies it to all of that person's lines. Valor1Taxa 0.2 on 1000.00 gives
        ' Taxa_Entidade 20 and ValorEntidade 200.00. People with TaxaSS 1 keep the DTO's initial
        ' values.
        For Each R As DataRow In Dt.Rows
            Dim IdFunc1 As Integer = DataRows.Try(R, DALVENC.Pessoal.Columns.Pk_Pessoal, 0)
            Dim Valor1 As Double = DataRows.Try(Of Double)(R, DALVENC.TaxasSegurancaSocialMaior2010.Columns.Valor1Taxa, 0R)
            Dim LstDtoFol As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = L.FindAll(Function(x) x.FK_Pessoal = IdFunc1)
            For Each DtoFol As DALDTOs.DTOLinhaFicheiroSeguros In LstDtoFol
                DtoFol.Taxa_Entidade = Valor1 * 100
                DtoFol.ValorEntidade = Math.Round(DtoFol.Remuneracao_Final * Valor1, 2)
            Next
        Next

        'ordenar por nome_beneficiario
        L = (From Lin In L Order By Lin.Nome_Beneficiario).ToList()
        ' The list was reordered by Nome_Beneficiario just above. LINQ ordering is stable, so
        ' lines sharing a name keep the order in which they were built.
        Return L
    End Function

#Region "A Pagar"
#End Region

#End Region

#Region "Registo Ficheiro Seguros"


    ''' <summary>
    ''' Months come back in descending order, so the first row is the highest month stored for the
    ''' year. With no header, the Integer initialised from Nothing stays 0.
    ''' </summary>
    Public Function DaUltimoMesGravadoFicheiroSeguros(ByVal Ano As Integer) As Integer
        Dim UltimoMesGravado As Integer = Nothing
        Dim Ds As DataSet = DALVENC.DB.Select(DALVENC.FicheiroSeguro.Columns.Mes).
                            From(DALVENC.FicheiroSeguro.Schema).
                            Where(DALVENC.FicheiroSeguro.Columns.Ano).IsEqualTo(Ano).
                            OrderDesc(DALVENC.FicheiroSeguro.Columns.Mes).
                            ExecuteDataSet
        If Ds.Tables(0).Rows.Count > 0 Then
            If Ds.Tables(0).Rows(0)(0) IsNot DBNull.Value Then UltimoMesGravado = CInt(Ds.Tables(0).Rows(0)(0))
        End If

        Return UltimoMesGravado
    End Function
    ''' <summary>
    ''' Loads the header by id and formats its CreatedOn. An id that loads nothing formats whatever
    ''' the new record holds.
    ''' </summary>
    Public Function DaDataCriacaoFicheiroSeguros(ByVal IDFicheiro As Integer) As String
        Dim DtoFSV As New DALVENC.FicheiroSeguro(IDFicheiro)
        Return Dates.To_ddmmyyyyhhmmss(DtoFSV.CreatedOn)
    End Function
    ''' <summary>
    ''' Prefers the newest log ModifiedOn for the file. When there is no log row, or the newest one
    ''' is null, it falls back to the header's own ModifiedOn.
    ''' </summary>
    Public Function DaUltimaDataAlteracaoFicheiroSS(ByVal IDFicheiro As Integer) As String
        Dim DtStr As String = ""
        Dim Ds As DataSet = DALVENC.DB.Select(DALVENC.FicheiroSegurosValoresLOG.Columns.ModifiedOn).
                            From(DALVENC.FicheiroSegurosValoresLOG.Schema).
                            Where(DALVENC.FicheiroSegurosValoresLOG.Columns.Fk_FicheiroSeguros).IsEqualTo(IDFicheiro).
                            OrderDesc(DALVENC.FicheiroSegurosValoresLOG.Columns.ModifiedOn).
                            ExecuteDataSet
        If Ds.Tables(0).Rows.Count <> 0 Then
            If Ds.Tables(0).Rows(0)(0) IsNot DBNull.Value Then
                DtStr = Dates.To_ddmmyyyyhhmmss(DataRows.Try(Of DateTime)(Ds.Tables(0).Rows(0), "ModifiedOn", New DateTime(1900, 1, 1, 0, 0, 0)))
            End If
        End If

        If DtStr = "" Then
            Dim DtoFSV As New DALVENC.FicheiroSeguro(IDFicheiro)
            DtStr = Dates.To_ddmmyyyyhhmmss(DtoFSV.ModifiedOn)
        End If

        Return DtStr
    End Function
    ''' <summary>
    ''' The log row is written first because it needs Ano and Mes from the header. The value rows
    ''' are then removed before the header they point to.
    ''' </summary>
    Public Sub ApagaFicheiroSeguros(ByVal IDFicheiroSeguro As Integer, ByVal Utilizador As String)
        Dim DtoFS As New DALVENC.Ficheiross(IDFicheiroSeguro)
        InsereRegistoFicheiroSegurosValoresLOG("APAGOU (Recalcular)", DtoFS.Ano, DtoFS.Mes, IDFicheiroSeguro, 0, 0, "", "", 0, "", "", "", 0R, 0R, 0R, "", "", "", 0R, 0R, 0R, Utilizador)

        DALVENC.FicheiroSegurosValore.Delete(DALVENC.FicheiroSegurosValore.Columns.Fk_FicheiroSeguros, IDFicheiroSeguro)

        DALVENC.FicheiroSeguro.Delete(IDFicheiroSeguro)

    End Sub
    ''' <summary>
    ''' Passes the line's current values as both the initial set and the new set in the log, then
    ''' deletes the row. The header is loaded only to supply Ano, Mes and its key.
    ''' </summary>
    Public Sub ApagaLinhaFicheiroSeguros(ByVal PKLinhaFicheiroSeguro As Integer, ByVal Utilizador As String)
        Dim DtoFSV As New DALVENC.FicheiroSegurosValore(PKLinhaFicheiroSeguro)
        Dim DtoFL As New DALVENC.FicheiroSeguro(DtoFSV.Fk_FicheiroSeguros)

        InsereRegistoFicheiroSegurosValoresLOG("APAGOU (Linha)", DtoFL.Ano, DtoFL.Mes, DtoFL.Pk_FicheiroSeguros, DtoFSV.Pk_FicheiroSegurosValores, DtoFSV.Fk_Pessoal, DtoFSV.NomeBeneficiario, DtoFSV.NumeroSS, DtoFSV.NumeroProcesso, DtoFSV.MesReferencia, DtoFSV.Natureza, DtoFSV.Sinal, DtoFSV.NumeroDias, DtoFSV.Remuneracao, DtoFSV.TaxaFuncionario, DtoFSV.MesReferencia, DtoFSV.Natureza, DtoFSV.Sinal, DtoFSV.NumeroDias, DtoFSV.Remuneracao, DtoFSV.TaxaFuncionario, Utilizador)
        DALVENC.FicheiroSegurosValore.Delete(PKLinhaFicheiroSeguro)
    End Sub
    ''' <summary>
    ''' Returns 0 when no header exists for that year and month; DaFicheiroSeguros reads 0 as "none
    ''' yet".
    ''' </summary>
    Public Function DaIDFicheiroSeguros(ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        Dim IDFicheiro As Integer = Nothing
        Dim Ds As DataSet = DALVENC.DB.Select(DALVENC.FicheiroSeguro.Columns.Pk_FicheiroSeguros).
                        From(DALVENC.FicheiroSeguro.Schema).
                        Where(DALVENC.FicheiroSeguro.Columns.Ano).IsEqualTo(Ano).
                        And(DALVENC.FicheiroSeguro.Columns.Mes).IsEqualTo(Mes).
                        ExecuteDataSet()
        If Ds.Tables(0).Rows.Count > 0 Then
            If Ds.Tables(0).Rows(0)(0) IsNot DBNull.Value Then IDFicheiro = CInt(Ds.Tables(0).Rows(0)(0))
        End If

        Return IDFicheiro
    End Function
    ''' <summary>
    ''' Loads the header by IDFicheiro, which is 0 when called from DaFicheiroSeguros, and
    ''' overwrites its year and month. Only a new header gets ValorDiarioSR, copied from the
    ''' previous month's file. The header is saved first so its key exists before the lines are
    ''' stored, and the lines are saved without a NISS update or a log row.
    ''' </summary>
    Public Function GravaFicheiroSeguros(ByVal IDFicheiro As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal L As List(Of DALDTOs.DTOLinhaFicheiroSeguros), ByVal LogUtilizadorIP As String) As Integer
        Dim DtoFIC As New DALVENC.FicheiroSeguro(IDFicheiro)
        DtoFIC.Ano = Ano
        DtoFIC.Mes = Mes
        If DtoFIC.IsNew Then DtoFIC.ValorDiarioSR = GetLastValorDiarioSubRef(Ano, Mes)

        DtoFIC.Save(LogUtilizadorIP)

        For Each DtoLin As DALDTOs.DTOLinhaFicheiroSeguros In L
            GravaLinhaFicheiroSeguro(DtoFIC.Pk_FicheiroSeguros, DtoLin, False, False, "", LogUtilizadorIP)
        Next

        Return DtoFIC.Pk_FicheiroSeguros
    End Function
    ''' <summary>
    ''' Loads the stored line by PK_LinhaFicheiroSeguros, so the same call inserts or updates and
    ''' returns the key. With GravaNISS, the person's SegurancaSocial is overwritten by the line's
    ''' number when that person exists. The log call comes before the field assignments so its
    ''' initial values are the ones still stored.
    ''' </summary>
    Public Function GravaLinhaFicheiroSeguro(ByVal IDFicheiroSeguros As Integer, ByVal L As DALDTOs.DTOLinhaFicheiroSeguros, ByVal GravaNISS As Boolean, ByVal InsereLOG As Boolean, ByVal Utilizador As String, ByVal LogUtilizadorIP As String) As Integer
        Dim DtoFSV As New DALVENC.FicheiroSegurosValore(L.PK_LinhaFicheiroSeguros)

        If GravaNISS Then
            Dim DtoFunc As New DALVENC.Pessoal(L.FK_Pessoal)
            If DtoFunc.IsNew = False Then
                DtoFunc.SegurancaSocial = L.Numero_SS
                DtoFunc.Save(LogUtilizadorIP)
            End If
        End If

        If InsereLOG Then
            Dim DtoFS As New DALVENC.FicheiroSeguro(IDFicheiroSeguros)
            If DtoFSV.IsNew Then
                InsereRegistoFicheiroSegurosValoresLOG("GRAVOU (Novo Registo)", DtoFS.Ano, DtoFS.Mes, IDFicheiroSeguros, 0, L.FK_Pessoal, L.Nome_Beneficiario, L.Numero_SS, L.Numero_Processo, "", "", "", 0, 0, 0, L.AnoMes_Referencia, L.Sigla_NaturezaRemun, L.Sinal_Remuneracao, L.Numero_Dias, L.Remuneracao_Final, L.Taxa_Funcionario, LogUtilizadorIP)
            Else
                InsereRegistoFicheiroSegurosValoresLOG("GRAVOU (Editar Registo)", DtoFS.Ano, DtoFS.Mes, IDFicheiroSeguros, DtoFSV.Pk_FicheiroSegurosValores, DtoFSV.Fk_Pessoal, DtoFSV.NomeBeneficiario, DtoFSV.NumeroSS, DtoFSV.NumeroProcesso, DtoFSV.MesReferencia, DtoFSV.Natureza, DtoFSV.Sinal, DtoFSV.NumeroDias, DtoFSV.Remuneracao, DtoFSV.TaxaFuncionario, L.AnoMes_Referencia, L.Sigla_NaturezaRemun, L.Sinal_Remuneracao, L.Numero_Dias, L.Remuneracao_Final, L.Taxa_Funcionario, LogUtilizadorIP)
            End If
        End If

        DtoFSV.Fk_FicheiroSeguros = IDFicheiroSeguros
        DtoFSV.Fk_Vencimento = L.FK_Vencimento
        DtoFSV.Fk_Pessoal = L.FK_Pessoal
        DtoFSV.NomeBeneficiario = L.Nome_Beneficiario
        DtoFSV.NumeroProcesso = L.Numero_Processo
        DtoFSV.NumeroSS = L.Numero_SS
        ' An empty birth date clears the stored date. Otherwise the string is parsed by
        ' CDateMinha, in the form To_ddmmyyyy_ZeroPadded produces when lines are read back.
        If L.Data_Nascimento = "" Then
            DtoFSV.DataNascimentoHasValue = False
        Else
            DtoFSV.DataNascimento = CDateMinha(L.Data_Nascimento)
        End If
        DtoFSV.MesReferencia = L.AnoMes_Referencia
        DtoFSV.Natureza = L.Sigla_NaturezaRemun
        DtoFSV.Sinal = L.Sinal_Remuneracao
        DtoFSV.NumeroDias = L.Numero_Dias
        DtoFSV.Remuneracao = L.Remuneracao_Final
        DtoFSV.TaxaFuncionario = L.Taxa_Funcionario
        DtoFSV.TaxaEntidade = L.Taxa_Entidade

        DtoFSV.RegistoManual = L.Registo_Manual
        DtoFSV.Save(LogUtilizadorIP)

        Return DtoFSV.Pk_FicheiroSegurosValores
    End Function
    Public Function DaFicheiroSeguros(ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean, ByVal LogUtilizadorIP As String) As DALDTOs.DTOFicheiroSeguros
        'procedimento se nao existir ficheiro e o mes calculado aproveitar
        Dim LV As New List(Of DALDTOs.DTOLinhaFicheiroSeguros)

        Dim IDFicheiro As Integer = DaIDFicheiroSeguros(Ano, Mes)

        ' Calculates, including meal allowance, and saves only when no header exists and the month
        ' is not blocked. An empty result saves nothing and leaves IDFicheiro at 0.
        If IDFicheiro = 0 And MesBloqueado = False Then
            Dim L As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = CalculaValorFicheiroSeguros(Mes, Ano, True)
            If L.Count > 0 Then IDFicheiro = GravaFicheiroSeguros(0, Ano, Mes, L, LogUtilizadorIP)
        End If

        ' Reads the stored lines ordered by TaxaEntidade and then by name, which differs from the
        ' name-only order of the calculation.
        Dim DsFicheiro As DataSet = DALVENC.DB.Select.
                                            From(DALVENC.FicheiroSegurosValore.Schema).
                                            Where(DALVENC.FicheiroSegurosValore.Columns.Fk_FicheiroSeguros).IsEqualTo(IDFicheiro).
                                            OrderAsc(DALVENC.FicheiroSegurosValore.Columns.TaxaEntidade).
                                            OrderAsc(DALVENC.FicheiroSSValore.Columns.NomeBeneficiario).ExecuteDataSet()
        For Each DrFicheiro As DataRow In DsFicheiro.Tables(0).Rows
            Dim DataNascString As String = ""
            ' A null DataNascimento becomes an empty string, which GravaLinhaFicheiroSeguro turns
            ' back into a cleared date on the next save.
            If DrFicheiro("DataNascimento") IsNot DBNull.Value Then
                DataNascString = Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(Of DateTime)(DrFicheiro, "DataNascimento", New DateTime(1900, 1, 1)))
            End If

            LV.Add(
                New DALDTOs.DTOLinhaFicheiroSeguros(
                    DataRows.Try(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Pk_FicheiroSegurosValores, 0), ' As Integer, _
                    IDFicheiro, ' ByVal FK_FicheiroSeguros As Integer, _
                    DataRows.Try(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Fk_Vencimento, 0), ' ByVal FK_Vencimento As Integer, _
                    DataRows.Try(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Fk_Pessoal, 0), ' ByVal FK_Pessoal As Integer, _
                    DataRows.Try(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.NumeroProcesso, 0), ' ByVal Numero_Processo As Integer, _
                    DataRows.Try(Of String)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.NomeBeneficiario, ""), ' ByVal Nome_Beneficiario As String, _
                    DataNascString, ' ByVal Data_Nascimento As String, _
                    DataRows.Try(Of String)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.NumeroSS, ""), ' ByVal Numero_SS As String, _
                    DataRows.Try(Of String)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.MesReferencia, ""), ' ByVal AnoMes_Referencia As String, _
                    DataRows.Try(Of String)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Natureza, ""), ' ByVal Sigla_NaturezaRemun As String, _
                "", ' ByVal Designacao_NaturezaRemun As String, _
                    DataRows.Try(Of String)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Sinal, ""), ' ByVal Sinal_Remuneracao As String, _
                    DataRows.Try(Of Double)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.NumeroDias, 0R), ' ByVal Numero_Dias As Double, _
                    DataRows.Try(Of Double)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.Remuneracao, 0R), ' ByVal Remuneracao_Final As Double, _
                    DataRows.Try(Of Double)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.TaxaFuncionario, 0R), ' ByVal Taxa_Funcionario As Double, _
                    DataRows.Try(Of Double)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.TaxaEntidade, 0R), ' ByVal Taxa_Entidade As Double, _
                    DataRows.Try(Of Boolean)(DrFicheiro, DALVENC.FicheiroSegurosValore.Columns.RegistoManual, False)
                )
            )
        Next

        Dim ValorDiarioSR As Double = 0R
        ' ValorDiarioSR stays 0 when the header has no value for it.
        Dim IDFicheiroSegurosValues As New DALVENC.FicheiroSeguro(IDFicheiro)
        If IDFicheiroSegurosValues.ValorDiarioSRHasValue Then
            ValorDiarioSR = IDFicheiroSegurosValues.ValorDiarioSR
        End If
        Return New DALDTOs.DTOFicheiroSeguros(IDFicheiro, Ano, Mes, ValorDiarioSR, LV)
    End Function
    Public Sub GravaRegistoGerouFicheiroSeguros(ByVal C As DALDTOs.DTOFicheiroSeguros, ByVal Utilizador As String)
        ' Only records in the log that the file was generated; no file data changes.
        InsereRegistoFicheiroSegurosValoresLOG("GEROU FICHEIRO", C.Ano_Ficheiro, C.Mes_Ficheiro, C.PK_FicheiroSeguro, 0, 0, "", "", 0, "", "", "", 0R, 0R, 0R, "", "", "", 0R, 0R, 0R, Utilizador)
    End Sub
    Private Sub InsereRegistoFicheiroSegurosValoresLOG(ByVal TipoLog As String, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FK_FicheiroSeguros As Integer, ByVal FK_FicheiroSegurosValores As Integer, ByVal FK_Pessoal As Integer, ByVal NomeBeneficiario As String, ByVal NumeroSS As String, ByVal NumeroProcesso As Integer, ByVal MesReferenciaInicial As String, ByVal NaturezaInicial As String, ByVal SinalInicial As String, ByVal NumeroDiasInicial As Double, ByVal RemuneracaoInicial As Double, ByVal TaxaFuncionarioInicial As Double, ByVal MesReferencia As String, ByVal Natureza As String, ByVal Sinal As String, ByVal NumeroDias As Double, ByVal Remuneracao As Double, ByVal TaxaFuncionario As Double, ByVal Utilizador As String)
        ' Loading id 0 starts a fresh log row on each call. Initial and new values are stored side
        ' by side, so callers pass empty or zero values for whichever side does not apply.
        Dim DtoFSVL As New DALVENC.FicheiroSegurosValoresLOG(0)

        DtoFSVL.TipoLog = TipoLog
        DtoFSVL.Ano = Ano
        DtoFSVL.Mes = Mes
        DtoFSVL.Fk_FicheiroSeguros = FK_FicheiroSeguros
        DtoFSVL.Fk_FicheiroSegurosValores = FK_FicheiroSegurosValores

        DtoFSVL.Fk_Pessoal = FK_Pessoal
        DtoFSVL.NomeBeneficiario = NomeBeneficiario
        DtoFSVL.NumeroSS = NumeroSS
        DtoFSVL.NumeroProcesso = NumeroProcesso

        DtoFSVL.MesReferenciaInicial = MesReferenciaInicial
        DtoFSVL.NaturezaInicial = NaturezaInicial
        DtoFSVL.SinalInicial = SinalInicial
        DtoFSVL.NumeroDiasInicial = NumeroDiasInicial
        DtoFSVL.RemuneracaoInicial = RemuneracaoInicial
        DtoFSVL.TaxaFuncionarioInicial = TaxaFuncionarioInicial

        DtoFSVL.MesReferencia = MesReferencia
        DtoFSVL.Natureza = Natureza
        DtoFSVL.Sinal = Sinal
        DtoFSVL.NumeroDias = NumeroDias
        DtoFSVL.Remuneracao = Remuneracao
        DtoFSVL.TaxaFuncionario = TaxaFuncionario

        DtoFSVL.Utilizador = Utilizador
        ' Save receives at most the first 50 characters of Utilizador through Mid, while the
        ' Utilizador field above gets the full string.
        DtoFSVL.Save(Mid(Utilizador, 1, 50))
    End Sub
    ''' <summary>
    ''' Groups line amounts by combined rate and returns two dictionaries in a fixed order that
    ''' callers read by position.
    ''' </summary>
    Public Function GetDicionariosValoresGridTaxas_Ficheiro(ByVal FicheiroSegurosValores As List(Of DALDTOs.DTOLinhaFicheiroSeguros)) As List(Of Dictionary(Of Double, List(Of Double)))
        Dim DcValorSS_92 As New Dictionary(Of Double, List(Of Double))

        Dim DcValorTotalSS_92 As New Dictionary(Of Double, List(Of Double))
        Dim DcValSoma2009 As New Dictionary(Of Double, List(Of Double))

        For Each DTOLinFS As DALDTOs.DTOLinhaFicheiroSeguros In FicheiroSegurosValores
            ' The key is the entity rate plus the employee rate, so 20 and 11 give 31.
            Dim TaxaSS As Double = Arredonda(DTOLinFS.Taxa_Entidade + DTOLinFS.Taxa_Funcionario, 2, False)
            ' SS
            Dim Valor As Double = DTOLinFS.Remuneracao_Final
            ' Lines signed "-" subtract from their rate's total.
            If DTOLinFS.Sinal_Remuneracao = "-" Then Valor = -1 * Valor


            'Soma 2012
            If DcValorTotalSS_92.ContainsKey(TaxaSS) = False Then DcValorTotalSS_92.Add(TaxaSS, New List(Of Double))

            If DcValSoma2009.ContainsKey(TaxaSS) = False Then DcValSoma2009.Add(TaxaSS, New List(Of Double))

            DcValSoma2009.Item(TaxaSS).Add(Valor)
        Next

        Dim ValorSS_92_2009 As Double = 0
        'Compara 2009
        For Each DTOTaxaSS As Double In DcValSoma2009.Keys
            Dim ValSoma As Double = 0

            For I As Integer = 0 To DcValSoma2009(DTOTaxaSS).Count - 1
                ValSoma += DcValSoma2009(DTOTaxaSS)(I)
            Next

            ' Each rate's sum is multiplied by rate/100 and rounded before it is added to the
            ' total. Lines of 1000 and 500 at rate 31 give 1500 × 0.31 = 465.00.
            ValorSS_92_2009 += Arredonda(ValSoma * (DTOTaxaSS / 100), 2, False)
        Next

        Dim LstDicionarios As New List(Of Dictionary(Of Double, List(Of Double)))
        Dim LstValorTotal As New List(Of Double)
        LstValorTotal.Add(ValorSS_92_2009)
        Dim DcValorTotal As New Dictionary(Of Double, List(Of Double))
        ' Index 0 holds a dictionary with the single key 111 whose one-element list is the total.
        ' Index 1 holds the per-rate lists of amounts.
        DcValorTotal.Add(111, LstValorTotal)
        LstDicionarios.Add(DcValorTotal)
        LstDicionarios.Add(DcValSoma2009)
        Return LstDicionarios
    End Function
    ''' <summary>
    ''' Adds an "R" meal-allowance line for each "P" line whose person has no "R" line in
    ''' LinhasFicheiro, valued at the month's working days minus counted absences, times
    ''' ValorDiario. It then stores ValorDiario on the header. It returns an error text, or an empty
    ''' string on success.
    ''' </summary>
    Public Function InsertRegistosSubsidioRefeicao(ByVal PkFicheiroSeguros As Integer, ByVal LinhasFicheiro As List(Of DALDTOs.DTOLinhaFicheiroSeguros), ByVal Ano As Integer, ByVal Mes As Integer, ByVal PBar As TaskBarEx.FrmProgressBar, ByVal ValorDiario As Double, ByVal UtilizadorLOG As String) As String

        ' Inserir registos de Subsidio de Refeicao para os profissionais que
        ' ficaram com 0. Pagar ao Regime Retroativo ou faltas.

        Dim TotalRecs As Integer
        Dim i As Integer

        Dim ValorRemun As Double

        Dim ErroDescricao As String = ""

        '1 Profissionais
        Dim LstProf As List(Of DALDTOs.DTOLinhaFicheiroSeguros) = LinhasFicheiro.Where(Function(x) x.Sigla_NaturezaRemun = "P").ToList
        ' The count of "P" lines sets both the early exit and the progress-bar range.
        TotalRecs = LstProf.Distinct.Count

        If TotalRecs = 0 Then
            ErroDescricao = "Não existem regitos com o tipo 'P'"
            Return ErroDescricao
        End If

        ' The bar runs from 1 to TotalRecs + 1 because i starts at 1 and is incremented before
        ' each report.
        If Not PBar Is Nothing Then PBar.SetMinMaxProgressBar(1, TotalRecs + 1)
        i = 1

        ' Calcula quantas faltas existem no mes e sub. refeicao existir nessas faltas, 
        Dim NumeroDiasUteisMes As Integer = New VencimentosService().DevDiasUteis(Ano, Mes)
        ' Both the working-day count and the list of absence types that reduce meal allowance come
        ' from other services. An empty type list stops the method before anything is written.
        Dim LstIDFaltasSub As List(Of Integer) = New FaltasService().DaListaIdsFaltasDescontaSubRef

        If LstIDFaltasSub.Count = 0 Then
            ErroDescricao = "Não existe configurações de faltas a descontar para Subsidio de Refeição"
            Return ErroDescricao
        End If


        Dim LstIDsFunc As List(Of Integer) = LstProf.Select(Function(x) x.FK_Pessoal).Distinct.ToList

        ' Lists one row per absence of the configured types that is linked through Remun1Falta to
        ' a pay record of the selected people, keeping the pay id so absences can be counted per
        ' pay record.
        Dim Qu As String = "select " & DALVENC.Vencimento.IdColumn.QualifiedName & ", " & DALVENC.FaltasFuncionario.Data_FaltaColumn.QualifiedName & " "
        Qu &= "from " & DALVENC.Tables.Vencimento & " inner join " & DALVENC.Tables.Remun1Falta & " on " & DALVENC.Remun1Falta.IDVencimentoColumn.QualifiedName & " = " & DALVENC.Vencimento.IdColumn.QualifiedName & " inner join "
        Qu &= DALVENC.Tables.FaltasFuncionario & " on " & DALVENC.Remun1Falta.Fk_FaltaFuncionarioColumn.QualifiedName & " = " & DALVENC.FaltasFuncionario.IdColumn.QualifiedName & " "
        Qu &= "where (" & DALVENC.Vencimento.IDFuncionarioColumn.QualifiedName & " in " & BuildIN(LstIDsFunc, "") & ") and (" & DALVENC.FaltasFuncionario.Id_FaltaColumn.QualifiedName & " in " & BuildIN(LstIDFaltasSub, "") & ") "

        Dim DtFunc As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)

        For Each LinhFicheiro As DALDTOs.DTOLinhaFicheiroSeguros In LstProf
            Dim IDFunc As Integer = LinhFicheiro.FK_Pessoal

            i += 1
            If Not PBar Is Nothing Then PBar.ReportProgress(i, "", "A verificar registo para " & LinhFicheiro.Nome_Beneficiario & " (" & i & " de " & TotalRecs & ")")

            ' People who already have an "R" line in the list passed in are skipped.
            If Not LinhasFicheiro.Exists(Function(x) x.FK_Pessoal = IDFunc AndAlso x.Sigla_NaturezaRemun = "R") Then


                ValorRemun = 0
                Dim NumeroFaltas As Integer = 0

                ' Counts the absence rows whose pay id matches this line's pay record.
                For Each DrF As DataRow In DtFunc.Select("ID = " & LinhFicheiro.FK_Vencimento & "")
                    NumeroFaltas += 1
                Next

                Dim DiasConsiderarFaltas As Integer = NumeroDiasUteisMes - NumeroFaltas

                ' With 22 working days and 2 absences, 20 × ValorDiario 4.50 gives 90.00. A count
                ' above the working days gives a negative figure and no line, and a zero value
                ' also writes nothing.
                If DiasConsiderarFaltas >= 0 Then

                    ValorRemun = Arredonda(DiasConsiderarFaltas * ValorDiario, 2, False)

                    If ValorRemun <> 0 Then
                        ' The new line is marked Registo_Manual, has 0 days and copies rates and
                        ' identity from the "P" line. It is saved with a log row but without a
                        ' NISS update.
                        Dim RemunR As New DALDTOs.DTOLinhaFicheiroSeguros(0, PkFicheiroSeguros, LinhFicheiro.FK_Vencimento, LinhFicheiro.FK_Pessoal, LinhFicheiro.Numero_Processo, LinhFicheiro.Nome_Beneficiario, LinhFicheiro.Data_Nascimento, LinhFicheiro.Numero_SS, LinhFicheiro.AnoMes_Referencia, "R", "Subsídio de refeição", "+", 0, ValorRemun, LinhFicheiro.Taxa_Funcionario, LinhFicheiro.Taxa_Entidade, True)
                        GravaLinhaFicheiroSeguro(PkFicheiroSeguros, RemunR, False, True, "", UtilizadorLOG)
                    End If
                End If
            End If
        Next

        ' Stores the daily value used on the header, unless the header does not exist.
        Dim DtoFicheiro As New DALVENC.FicheiroSeguro(PkFicheiroSeguros)
        If Not DtoFicheiro.IsNew Then
            DtoFicheiro.ValorDiarioSR = ValorDiario
            DtoFicheiro.Save(UtilizadorLOG)
        End If

        Return ErroDescricao

    End Function
    ''' <summary>
    ''' Reads ValorDiarioSR from the header of the month before, so GravaFicheiroSeguros can seed a
    ''' new file with it.
    ''' </summary>
    Public Function GetLastValorDiarioSubRef(ByVal Ano As Integer, ByVal Mes As Integer) As Double
        'se houver um ficheiro criado anteriormente vai obter o ultimo valor diario de subref utilizado 


        Dim AnoBusca As Integer = Ano
        Dim MesBusca As Integer = Mes - 1

        ' January looks back to December of the previous year.
        If Mes = 1 Then
            AnoBusca = Ano - 1
            MesBusca = 12
        End If

        Dim ValorDiarioSR As Double = Nothing

        Dim Qu As String = "SELECT " & DALVENC.FicheiroSeguro.ValorDiarioSRColumn.QualifiedName & " "
        Qu &= "FROM " & DALVENC.Tables.FicheiroSeguro & " "
        Qu &= "WHERE (" & DALVENC.FicheiroSeguro.AnoColumn.QualifiedName & " = " & AnoBusca & ") and (" & DALVENC.FicheiroSeguro.MesColumn.QualifiedName & " = " & MesBusca & ") "

        Dim DtoFicheiro As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.VencimentosP, Qu, SQL.EmptyParam)

        ' Returns 0 when no header exists for the previous month, or when it exists without a
        ' value.
        If DtoFicheiro.Rows.Count = 0 Then
            ValorDiarioSR = 0
        Else
            ValorDiarioSR = DataRows.Try(Of Double)(DtoFicheiro.Rows(0), "ValorDiarioSR", 0R)
        End If

        Return ValorDiarioSR
    End Function
#End Region

#End Region

End Class
End Namespace
