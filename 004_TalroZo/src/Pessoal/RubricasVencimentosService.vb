' Reads and updates payroll items ("rubricas") and their per-school deduction flags, using
' SubSonic queries against TabelaRubrica and RubricasDescontaDesconto. The read methods run one
' query each, walk the first table of the returned DataSet, and map each row into
' DTORubricasDescontos or into a list of ids, passing a default to Try for every column.
' ActualizaDadosRubricasDescontaDesconto loads one deduction record by key, copies the DTO's flags
' onto it and saves it. It writes an audit entry only when a logged flag changed, then updates
' descriptive fields of the linked TabelaRubrica row. The other two methods map a type code to a
' print abbreviation and set the reduction flag across the whole table with raw SQL.
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports SubSonic.Where
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper.ConnString
Imports SubSonic

Namespace Pessoal
Public Class RubricasVencimentosService


#Region "GET"

    ''' <summary>
    ''' Returns one DTO for each TabelaRubrica row whose TipoAbono is in LTipos and whose
    ''' Retroactivo is 0, sorted by ClassificacaoEconomica. No per-school record is read, so the
    ''' DTO's first key is 0, every deduction flag is False and both thresholds are 0.0.
    ''' </summary>
    Public Function GetListaRubricas(LTipos As List(Of Integer)) As List(Of DALDTOs.DTORubricasDescontos)

        Dim ItensRubricas As New List(Of DTORubricasDescontos)

        Dim DTRubricas As DataSet = DB.Select().From(TabelaRubrica.Schema) _
            .Where(TabelaRubrica.Columns.TipoAbono).In(LTipos).And(TabelaRubrica.Columns.Retroactivo).IsEqualTo(0).OrderAsc(TabelaRubrica.Columns.ClassificacaoEconomica).ExecuteDataSet


        For Each itemRubricas As DataRow In DTRubricas.Tables(0).Rows

            Dim Codigo As String = itemRubricas.Try("CodigoInterno", "")

            ItensRubricas.Add(New DTORubricasDescontos(0, itemRubricas.Try("Pk_TabelaRubrica", 0), itemRubricas.Try("Docente", False), itemRubricas.Try("ClassificacaoEconomica", ""), itemRubricas.Try("Designacao", ""), Codigo, itemRubricas.Try("TipoAbono", 0), False, False, False, False, False, itemRubricas.Try("Classificacao_POC", ""), itemRubricas.Try("ClassifEconomicaAlternativa", ""), itemRubricas.Try("DesignacaoAlternativa", ""), itemRubricas.Try("ClassifEconomica_OrgaosSociais", ""), itemRubricas.Try("Classificacao_Poc_OrgaosSociais", ""), False, 0.0, False, 0.0))

        Next
        Return ItensRubricas

    End Function

    ''' <summary>
    ''' Builds a list of CodigoInterno values to leave out, then returns the school's joined
    ''' deduction rows that are not on that list. Ano, EscolaMultiM and Angola only affect which
    ''' codes are excluded, not the query itself.
    ''' </summary>
    Public Function DaListaRubricasDescontaDescontos(IDEscola As Integer, Ano As Integer, EscolaMultiM As Boolean, Angola As Boolean) As List(Of DTORubricasDescontos)


        Dim ItensRubricas As New List(Of DTORubricasDescontos)

        ' These four codes are excluded in every call, whatever the year or flags.
        Dim ListaNaoProcessar As List(Of String) = New List(Of String) From {"D580", "D590", "ND680", "ND690"}

        ' The year boundary picks one of two extra sets. For example, Ano = 2017 with EscolaMultiM
        ' and Angola both True excludes only these four plus ND420 and ND430, six codes in all.
        If Ano <= 2016 Then
            ListaNaoProcessar.AddRange(New List(Of String) From {"D710", "D720", "ND780", "ND790"})
        Else
            ListaNaoProcessar.AddRange(New List(Of String) From {"ND420", "ND430"})

        End If

        ' Schools that are not multi-M lose twenty more codes, so such a school in 2017 excludes
        ' 26 codes before the Angola check.
        If EscolaMultiM = False Then
            ListaNaoProcessar.AddRange(New List(Of String) From {"D740", "D750", "ND810", "ND820", "D760", "D770", "ND830", "ND840", "D780", "D790", "ND850", "ND860", "D800", "D810", "ND870", "ND880", "D820", "D830", "ND890", "ND900"})
        End If

        ' Unless Angola is True, these four codes are also excluded.
        If Angola = False Then
            ListaNaoProcessar.AddRange(New List(Of String) From {"D1147", "D1148", "ND1229", "ND1230"})
        End If


        ' Each RubricasDescontaDesconto row for IDEscola is joined to its TabelaRubrica row. The
        ' ordering by Docente first keeps rows with the same Docente value together, each group
        ' sorted by ClassificacaoEconomica.
        Dim DTgestao As DataSet = DB.Select(RubricasDescontaDesconto.Columns.Pk_RubricaDescontaDesconto, RubricasDescontaDesconto.Columns.Fk_Rubrica,
                                            RubricasDescontaDesconto.Columns.Irs, RubricasDescontaDesconto.Columns.Cga, RubricasDescontaDesconto.Columns.SegSocial,
                                            RubricasDescontaDesconto.Columns.Adse,
                                            TabelaRubrica.Columns.Docente, TabelaRubrica.Columns.ClassificacaoEconomica,
                                            TabelaRubrica.Columns.Designacao, TabelaRubrica.Columns.Abreviatura, TabelaRubrica.Columns.TipoAbono, TabelaRubrica.Columns.CodigoInterno,
                                            RubricasDescontaDesconto.Columns.AplicaTaxaReducao, TabelaRubrica.Columns.Classificacao_Poc, TabelaRubrica.Columns.ClassifEconomicaAlternativa,
                                            TabelaRubrica.Columns.DesignacaoAlternativa, TabelaRubrica.Columns.ClassifEconomica_OrgaosSociais, TabelaRubrica.Columns.Classificacao_Poc_OrgaosSociais,
                                            RubricasDescontaDesconto.INSSColumn.QualifiedName, RubricasDescontaDesconto.INSSValorAcimaDeColumn.QualifiedName, RubricasDescontaDesconto.IRTColumn.QualifiedName, RubricasDescontaDesconto.IRTValorAcimaDeColumn.QualifiedName) _
             .From(TabelaRubrica.Schema) _
            .InnerJoin(RubricasDescontaDesconto.Fk_RubricaColumn, TabelaRubrica.Pk_TabelaRubricaColumn) _
             .Where(RubricasDescontaDesconto.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .OrderAsc(TabelaRubrica.Columns.Docente, TabelaRubrica.Columns.ClassificacaoEconomica).ExecuteDataSet


        For Each itemgestao As DataRow In DTgestao.Tables(0).Rows

            Dim abreviatura As String = itemgestao.Try("Abreviatura", "")

            Dim Codigo As String = itemgestao.Try("CodigoInterno", "")

            ' The exclusion test uses CodigoInterno, not Abreviatura, and List.Contains compares
            ' strings exactly, so letter case and spacing must match.
            If ListaNaoProcessar.Contains(Codigo) Then
                'SKIP
            Else

                ' Unlike GetListaRubricas, Abreviatura fills the code slot here, and the stored
                ' deduction flags, INSS/IRT flags and thresholds come from the per-school row.
                ItensRubricas.Add(New DTORubricasDescontos(itemgestao.Try("Pk_RubricaDescontaDesconto", 0), itemgestao.Try("FK_Rubrica", 0),
                                                           itemgestao.Try("Docente", False),
                                                           itemgestao.Try("ClassificacaoEconomica", ""),
                                                           itemgestao.Try("Designacao", ""), abreviatura, itemgestao.Try("TipoAbono", 0), itemgestao.Try("IRS", False), itemgestao.Try("CGA", False), itemgestao.Try("SegSocial", False), itemgestao.Try("ADSE", False), itemgestao.Try("AplicaTaxaReducao", False), itemgestao.Try("Classificacao_POC", ""), itemgestao.Try("ClassifEconomicaAlternativa", ""), itemgestao.Try("DesignacaoAlternativa", ""), itemgestao.Try("ClassifEconomica_OrgaosSociais", ""), itemgestao.Try("Classificacao_Poc_OrgaosSociais", ""), itemgestao.Try("INSS", False), itemgestao.Try("INSSValorAcimaDe", 0.0), itemgestao.Try("IRT", False), itemgestao.Try("IRTValorAcimaDe", 0.0)))

            End If


        Next


        Return ItensRubricas

    End Function

    ''' <summary>
    ''' Returns the Fk_Rubrica ids of the school's rows whose AplicaTaxaReducao is non-zero. Ids are
    ''' not deduplicated, and an empty list means no row has the flag set.
    ''' </summary>
    Public Function GetListaRubricasAplicarTaxaReducao(IDEscola As Integer) As List(Of Integer)

        Dim lista As List(Of Integer) = New List(Of Integer)

        Dim dt As DataSet = DB.Select(RubricasDescontaDesconto.Columns.Fk_Rubrica) _
            .From(RubricasDescontaDesconto.Schema) _
                        .Where(RubricasDescontaDesconto.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(RubricasDescontaDesconto.Columns.AplicaTaxaReducao).IsNotEqualTo(0) _
            .ExecuteDataSet()

        For Each r As DataRow In dt.Tables(0).Rows

            lista.Add(r.Try("FK_Rubrica", 0))

        Next


        Return lista
    End Function


#End Region

#Region "CREATE / UPDATE"
    ''' <summary>
    ''' Loads the record whose key is L.PK_RubricaDescontaDesconto, overwrites its deduction flags
    ''' and thresholds from L, and saves it with LogUtilizadorIP.
    ''' </summary>
    Public Sub ActualizaDadosRubricasDescontaDesconto(L As DTORubricasDescontos, LogUtilizadorIP As String)

        Dim _Rubrica As New RubricasDescontaDesconto(L.PK_RubricaDescontaDesconto)

        Dim TextoLOG As New List(Of String)


        ' Each flag is compared before it is assigned, so the log line holds the old value
        ' followed by the new one. The assignment itself always happens, changed or not.
        If _Rubrica.Irs <> L.Desconta_IRS Then
            TextoLOG.Add("Irs: " & _Rubrica.Irs & " para " & L.Desconta_IRS & "")
        End If
        _Rubrica.Irs = L.Desconta_IRS
        If _Rubrica.Cga <> L.Desconta_CGA Then
            TextoLOG.Add("Cga: " & _Rubrica.Cga & " para " & L.Desconta_CGA & "")
        End If
        _Rubrica.Cga = L.Desconta_CGA
        If _Rubrica.SegSocial <> L.Desconta_SS Then
            TextoLOG.Add("SegSocial: " & _Rubrica.SegSocial & " para " & L.Desconta_SS & "")
        End If
        _Rubrica.SegSocial = L.Desconta_SS
        If _Rubrica.Adse <> L.Desconta_ADSE Then
            TextoLOG.Add("Adse: " & _Rubrica.Adse & " para " & L.Desconta_ADSE & "")
        End If

        _Rubrica.Adse = L.Desconta_ADSE

        If _Rubrica.AplicaTaxaReducao <> L.Aplica_TaxaReducaoSalarial Then
        TextoLOG.Add("AplicaTaxaReducao: " & _Rubrica.AplicaTaxaReducao & " para " & L.Aplica_TaxaReducaoSalarial & "")
        End If
        _Rubrica.AplicaTaxaReducao = L.Aplica_TaxaReducaoSalarial

        ' INSS is compared only when the stored value is not null. A first-time set from null is
        ' saved but never logged.
        If _Rubrica.InssHasValue Then


            If _Rubrica.Inss <> L._DescontaINSS Then
                TextoLOG.Add("INSS: " & _Rubrica.Inss & " para " & L._DescontaINSS & "")
            End If

        End If

        _Rubrica.Inss = L._DescontaINSS

        ' The threshold values are saved without any comparison, so changing them alone writes no
        ' log entry.
        _Rubrica.INSSValorAcimaDe = L._DescontaINSSAcimaDe

        If _Rubrica.IrtHasValue Then

            If _Rubrica.Irt <> L._DescontaIRT Then
                TextoLOG.Add("IRT: " & _Rubrica.Irt & " para " & L._DescontaIRT & "")
            End If

        End If

        _Rubrica.Irt = L._DescontaIRT

        _Rubrica.IRTValorAcimaDe = L._DescontaIRTAcimaDe

        ' The record is saved before the log is built, so the log entry is written only after Save
        ' returns.
        _Rubrica.Save(LogUtilizadorIP)

        If TextoLOG.Count > 0 Then
            Dim serv As New TabelasGeraisService
            ' With PK 12, FK_Rubrica 5, and Irs and Adse changed, the text reads "Alterou PK:12;
            ' FK_Rubrica:5; Irs: False para True##Adse: True para False", because Booleans
            ' concatenate as True/False.
            Dim _LOG As String = "Alterou PK:" & _Rubrica.Pk_RubricaDescontaDesconto & "; FK_Rubrica:" & _Rubrica.Fk_Rubrica & "; " & String.Join("##", TextoLOG.ToArray)
            ' The entry is filed under the current calendar year, not a year taken from the
            ' record.
            serv.SaveRegistoLOG(Date.Now.Year, "ALTEROU RUBRICAS DESCONTA DESCONTO", _LOG, Nothing, LogUtilizadorIP)
        End If

        ' A zero FK_Rubrica stops here, after the deduction record has already been saved.
        If L.FK_Rubrica = 0 Then Exit Sub


        Dim _TabRubrica As New TabelaRubrica(L.FK_Rubrica)


        ' IsNew being True means no TabelaRubrica row was loaded for that key, so nothing is saved
        ' for it.
        If Not _TabRubrica.IsNew Then

            ' TabelaRubrica rows carry no school column in these queries, so these descriptive
            ' fields are shared by every school's record that joins to this rubrica.
            _TabRubrica.Abreviatura = L.Rubrica_Abreviatura


            _TabRubrica.Classificacao_Poc = L._ClassificacaoPOC

            _TabRubrica.ClassifEconomicaAlternativa = L._ClassificacaoEconAlternativa

            _TabRubrica.DesignacaoAlternativa = L._NomeRubricaAlternativa


            _TabRubrica.ClassifEconomica_OrgaosSociais = L._ClassificacaoOrgaosGestao


            _TabRubrica.Classificacao_Poc_OrgaosSociais = L._ClassificacaoPOCOrgaosGestao

            _TabRubrica.Save(LogUtilizadorIP)



        End If


    End Sub
#End Region

    ''' <summary>
    ''' Maps a TipoAbono code to a fixed abbreviation. Negative codes -3 and -33 have abbreviations
    ''' separate from 3 and 33. Any code not listed, for example 14, returns SiglaDefault unchanged.
    ''' </summary>
    Public Function GetSiglaAbonoParaImpressaoFolhas(TipoAbono As Integer, SiglaDefault As String) As String

        Select Case TipoAbono

            Case 1
                Return "VENC."
            Case 2
                Return "S.R."
            Case 3
                Return "Sub.Natal"
            Case -3
                Return "A.O.P.R.SN"
            Case 4
                Return "DOEN."
            Case 5
                Return "H.E."
            Case 6
                Return "AB.FALH."
            Case 7
                Return "S.T.NOT."
            Case 8
                Return "IND.C.FUN."
            Case 9
                Return "PREM.DES."
            Case 10
                Return "OUT.ABO."
            Case 11
                Return "S.FAM."
            Case 12
                Return "B.ESTUDO"
            Case 13
                Return "O.P.F."
            Case 16
                Return "O.PENSOES"
            Case 17
                Return "SEGURO"
            Case 34
                Return "Acid. Serv."
            Case 36
                Return "AJ. Cust."
            Case 18
                Return "PARENT"
            Case 19
                Return "GRATIF."
            Case 20
                Return "SUPLEM."
            Case 21
                Return "A.O.P.R."
            Case 22
                Return "A.F.P.R."
            Case 23
                Return "R.P.N.P"
            Case -33
                Return "A.O.P.R.SF"
            Case 33
                Return "Sub.Férias"
            Case Else
                Return SiglaDefault
        End Select

    End Function


    ''' <summary>
    ''' The log entry is saved first, under AnoCivil, which is used only for the log. The update
    ''' then touches every row of the table, with no school or year filter.
    ''' </summary>
    Public Sub UpdateTaxaReducaoRubricas(AnoCivil As Integer, Aplicar As Boolean, LogUtilizadorIP As String)

        'Guarda Log
        Dim serv As New TabelasGeraisService
        serv.SaveRegistoLOG(AnoCivil, "ALTEROU TAXA REDUCAO NAS RUBRICAS DE FORMA GLOBAL", "Alterou para '" & Aplicar & "'", Nothing, LogUtilizadorIP)

        Dim Query As String = ""
        Dim UtilServ As New GLOBAL_.UtilService

        If Aplicar Then
            ' The text of AplicaTaxaReducao_Default is concatenated into the SQL as the new value,
            ' so the column is set to whatever expression that constant holds.
            Query = "UPDATE " & Tables.RubricasDescontaDesconto & " SET " & RubricasDescontaDesconto.Columns.AplicaTaxaReducao & " = " & RubricasDescontaDesconto.Columns.AplicaTaxaReducao_Default & " "
            SQL.X(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
        Else
            ' Zero is the value that GetListaRubricasAplicarTaxaReducao treats as not applying the
            ' reduction.
            Query = "UPDATE " & Tables.RubricasDescontaDesconto & " SET " & RubricasDescontaDesconto.Columns.AplicaTaxaReducao & " = 0"
            SQL.X(SubsonicProviderHelpers.Pessoal, Query, SQL.EmptyParam)
        End If


    End Sub

End Class
End Namespace
