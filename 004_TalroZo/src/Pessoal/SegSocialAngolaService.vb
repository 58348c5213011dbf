' Builds social security file lines for one school and month from salary-record discounts of type
' 130 that carry a nonzero entity discount, split across funding sources 111, 123 and 242. The
' method queries the three sources and collects the distinct staff members. For each person it
' first merges their 123 and 242 amounts into lines driven by their 111 records, then emits
' standalone lines for any 123 and 242 records not yet merged. Two ID lists shared across the
' per-person loops keep each salary record from being counted twice, and every line is appended to
' the list the caller passes in.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_
Imports System.Web

Namespace Pessoal
''' <summary>
''' Holds no state, so each call works only on its arguments and the database.
''' </summary>
Public Class SegSocialAngolaService
    ''' <summary>
    ''' Appends to L without clearing it; DSPessoalDescontos must have a first table with
    ''' FK_Pessoal, NumBeneficiario and ValorPercentagem columns, which are read per person for the
    ''' beneficiary number and entity rate.
    ''' </summary>
    Sub CalculaValoresFicheiroSS_DescontosPT(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal L As List(Of DTOLinhaFicheiroSS), ByVal DSPessoalDescontos As DataSet)
        'Quando a fonte de financeiro é diferente de 311, fica a gerar os vencimentos, e tem subsidios e descontos
        Dim listMeses_Normal_Adicional As New List(Of Integer)
        ' Year followed by a two-digit month, used as the period on every line produced.
        Dim AnoMes_Adicional As String = ""
        'FF111 mes normal
        Dim DS_FF111 As DataSet


        'FF 123 mes normal
        Dim DS_FF123 As DataSet

        'FF 242 mes adicional        
        Dim DS_FF242 As DataSet


        ' Only assigned when Mes is above 12.
        Dim MesNormal As Integer

        ' Months above 12 denote additional months, but the period still uses the normal month
        ' they map to.
        If Mes > 12 Then
            'Calcula AnoMes adicional e IDFonteFinanciamento
            'Isto server para ir buscar os valores da fonte financiamento 111 e 123 
            ''Sempre a partir do exportar novo
            Dim ServU As New UtilVencimentosService
            MesNormal = ServU.GetMesNormalPeloMesAdicional(Mes)
            ' For example Ano 2023 and a normal month of 5 give "202305", while month 11 gives
            ' "202311" with no padding.
            AnoMes_Adicional = Ano & If(MesNormal < 10, "0", "") & MesNormal
        Else
            AnoMes_Adicional = Ano & If(Mes < 10, "0", "") & Mes
        End If

        ' These three values and the 30 days are the same on every line this method emits.
        Dim CodigoSituacao As String = "P"
        Dim Dias As Double = 30
        Dim TipoAberturas As String = "+"

        ' The queries cover the month itself plus the same month prefixed with 2, 3 and 4, so Mes
        ' 5 gives 5, 25, 35 and 45; the prefixed strings become integers when added.
        listMeses_Normal_Adicional.Add(Mes)
        listMeses_Normal_Adicional.Add("2" & Mes)
        listMeses_Normal_Adicional.Add("3" & Mes)
        listMeses_Normal_Adicional.Add("4" & Mes)

        ' Salary records on source 111 for the school, year and month list, joined to their
        ' discounts and staff member, keeping discount type 130 with a nonzero entity discount;
        ' IncidenciaVB_Pt is read as ValorAbono and Taxa_Pt as TaxaEntidadeSS, sorted by name.
        DS_FF111 = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                        DALPESSOAL.Pessoal.Columns.Data_Nas, VencimentosDesconto.Taxa_PtColumn.QualifiedName & " AS TaxaEntidadeSS ", VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS ValorAbono ",
                        VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName).From(Vencimento.Schema).InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                        .InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                        .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).In(listMeses_Normal_Adicional) _
                        .And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(GLOBAL_.FFService.GetFF_111(Ano, "")) _
                        .And(Desconto.Columns.TipoDesconto).IsEqualTo(130) _
                        .And(VencimentosDesconto.Columns.DescontoEntidadeVB_Pt).IsNotEqualTo(0) _
                        .OrderAsc(DALPESSOAL.Pessoal.NomeColumn.QualifiedName) _
                        .ExecuteDataSet

        ' Same query for source 123, whose code also depends on the month.
        DS_FF123 = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                        DALPESSOAL.Pessoal.Columns.Data_Nas, VencimentosDesconto.Taxa_PtColumn.QualifiedName & " AS TaxaEntidadeSS ", VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS ValorAbono ",
                        VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName).From(Vencimento.Schema).InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                        .InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                        .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).In(listMeses_Normal_Adicional) _
                        .And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(GLOBAL_.FFService.GetFF_123(Ano, Mes, "")) _
                        .And(Desconto.Columns.TipoDesconto).IsEqualTo(130) _
                        .And(VencimentosDesconto.Columns.DescontoEntidadeVB_Pt).IsNotEqualTo(0) _
                        .OrderAsc(DALPESSOAL.Pessoal.NomeColumn.QualifiedName) _
                        .ExecuteDataSet

        ' Same query for source 242, whose code depends only on the year.
        DS_FF242 = DB.Select(Vencimento.Columns.Pk_Vencimento, Vencimento.Columns.Fk_Pessoal, Vencimento.Columns.FonteFinanciamento, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.NomeColumn.QualifiedName,
                        DALPESSOAL.Pessoal.Columns.Data_Nas, VencimentosDesconto.Taxa_PtColumn.QualifiedName & " AS TaxaEntidadeSS ", VencimentosDesconto.IncidenciaVB_PtColumn.QualifiedName & " AS ValorAbono ",
                        VencimentosDesconto.DescontoEntidadeVB_PtColumn.QualifiedName).From(Vencimento.Schema).InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                        .InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                        .Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).In(listMeses_Normal_Adicional) _
                        .And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(UtilVencimentosService.GetFF242(Ano)) _
                        .And(Desconto.Columns.TipoDesconto).IsEqualTo(130) _
                        .And(VencimentosDesconto.Columns.DescontoEntidadeVB_Pt).IsNotEqualTo(0) _
                        .OrderAsc(DALPESSOAL.Pessoal.NomeColumn.QualifiedName) _
                        .ExecuteDataSet

        ' Distinct staff IDs in first-seen order: those from 111 by name, then new ones from 123,
        ' then new ones from 242.
        Dim L_Pessoal As New List(Of Integer)
        'Estas listas servem para não duplicar os vencimentos que estão na fonte 111 e 123 e 242
        Dim L_IDVencimento_FF242 As New List(Of Integer)
        ' Together with the 242 list above, records salary IDs already put into a line; the merged
        ' loop fills both and the standalone loops skip what they hold.
        Dim L_IDVencimento_FF123 As New List(Of Integer)

        For Each row As DataRow In DS_FF111.Tables(0).Rows
            If Not L_Pessoal.Contains(row("FK_Pessoal")) Then
                L_Pessoal.Add(row("FK_Pessoal"))
            End If
        Next
        For Each row As DataRow In DS_FF123.Tables(0).Rows
            If Not L_Pessoal.Contains(row("FK_Pessoal")) Then
                L_Pessoal.Add(row("FK_Pessoal"))
            End If
        Next
        For Each row As DataRow In DS_FF242.Tables(0).Rows
            If Not L_Pessoal.Contains(row("FK_Pessoal")) Then
                L_Pessoal.Add(row("FK_Pessoal"))
            End If
        Next

        'Percorre os funcionarios
        For i As Integer = 0 To L_Pessoal.Count - 1
            'Verificar se esta pessoa tem NICult's
            Dim NumBenef As String = ""
            Dim TaxaEntidade As Double = 0

            ' When several discount rows match, the last non-null NumBeneficiario and
            ' ValorPercentagem win; with no match the person gets an empty number and a rate of 0.
            For Each D_Row2 As DataRow In DSPessoalDescontos.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "")
                If Not D_Row2("NumBeneficiario") Is DBNull.Value Then
                    NumBenef = D_Row2("NumBeneficiario")
                End If
                If Not D_Row2("ValorPercentagem") Is DBNull.Value Then
                    TaxaEntidade = D_Row2("ValorPercentagem")
                End If
            Next

            'Percorrer os FF111 e FF 123
            For Each D_Row As DataRow In DS_FF111.Tables(0).Select("Fk_Pessoal = " & L_Pessoal(i) & "")


                ' One line per 111 record, whose incidence becomes the normal amount.
                Dim _Vencimento_Normal As Double = 0
                Dim _Vencimento_Adicional As Double = 0
                Dim _SubsidioCadaTrabalhador_Normal As Double = 0
                Dim _FFVencimentos As String = ""
                Dim _TaxaGlobalEntidade As Double = 0

                ' A missing incidence is read as 0.
                _Vencimento_Normal = Data.DataRows.Try(D_Row, "ValorAbono", 0.0)

                ' All of this person's 123 records not yet used go into the first 111 line; later
                ' 111 lines of the same person find them already listed and get 0 here, so a
                ' person with two 111 records and one 123 record of 40 gets 40 on the first line
                ' and 0 on the second.
                If DS_FF123.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "").Length <> 0 Then
                    For Each D_Row2 As DataRow In DS_FF123.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "")
                        If Not L_IDVencimento_FF123.Contains(D_Row2("Pk_Vencimento")) Then
                            _Vencimento_Adicional += Data.DataRows.Try(D_Row2, "ValorAbono", 0.0)
                            L_IDVencimento_FF123.Add(D_Row2("Pk_Vencimento"))
                        End If
                    Next
                End If

                ' Same for 242 records, summed into the subsidy amount of the first 111 line.
                If DS_FF242.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "").Length <> 0 Then
                    For Each D_Row2 As DataRow In DS_FF242.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "")
                        If Not L_IDVencimento_FF242.Contains(D_Row2("Pk_Vencimento")) Then
                            _SubsidioCadaTrabalhador_Normal += Data.DataRows.Try(D_Row2, "ValorAbono", 0.0)
                            L_IDVencimento_FF242.Add(D_Row2("Pk_Vencimento"))
                        End If
                    Next
                End If

                If Not D_Row("TaxaEntidadeSS") Is DBNull.Value Then
                    ' Multiplied by 100, so a stored 0.08 becomes 8; only the 111 record's rate is
                    ' used even when 123 or 242 amounts are merged in.
                    _TaxaGlobalEntidade = CDbl(D_Row("TaxaEntidadeSS")) * 100
                End If

                ' The label lists, joined by "/", each source whose amount is nonzero, in the
                ' order 111, 123, 242; a nonzero normal and subsidy amount with a zero additional
                ' one gives the 111 code, "/", then the 242 code.
                If Not _Vencimento_Normal = 0 Then
                    _FFVencimentos = GLOBAL_.FFService.GetFF_111(Ano, "")
                End If
                If Not _Vencimento_Adicional = 0 Then
                    If Trim(_FFVencimentos) = "" Then
                        _FFVencimentos = GLOBAL_.FFService.GetFF_123(Ano, Mes, "")
                    Else
                        _FFVencimentos &= "/" & GLOBAL_.FFService.GetFF_123(Ano, Mes, "")
                    End If
                End If
                If Not _SubsidioCadaTrabalhador_Normal = 0 Then
                    If Trim(_FFVencimentos) = "" Then

                        _FFVencimentos = UtilVencimentosService.GetFF242(Ano)

                    Else

                        _FFVencimentos = _FFVencimentos & "/" & UtilVencimentosService.GetFF242(Ano)
                    End If
                End If

                ' When all three amounts are 0 the label falls back to the 111 code.
                If Trim(_FFVencimentos) = "" Then
                    _FFVencimentos = GLOBAL_.FFService.GetFF_111(Ano, "")
                End If

                ' Left empty when the birth date is null, otherwise formatted day, month, year
                ' with zero padding; the line's total passes the sum of the three amounts and 2 to
                ' Arredonda.
                Dim DataNasc As String = ""
                If Not D_Row("Data_Nas") Is DBNull.Value Then
                    DataNasc = D_Row.Try("Data_Nas", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If
                'O vencimento_adicional é sempre do pagador para a segurança social e existe desconto, está no 123, por isso vai ao VB
                L.Add(New DTOLinhaFicheiroSS(0, 0, D_Row("PK_Vencimento"), D_Row("FK_Pessoal"), D_Row("NumProc"), D_Row("Nome"), DataNasc,
                                        NumBenef, AnoMes_Adicional, CodigoSituacao, "", TipoAberturas, Dias, _FFVencimentos, _Vencimento_Normal, _Vencimento_Adicional, _SubsidioCadaTrabalhador_Normal,
                                        GLOBAL_.UtilService.Arredonda(_Vencimento_Normal + _Vencimento_Adicional + _SubsidioCadaTrabalhador_Normal, 2),
                                        TaxaEntidade, _TaxaGlobalEntidade, False, False))


            Next
            'Percorrer os FF 123 que ainda não foram tratados

            For Each D_Row As DataRow In DS_FF123.Tables(0).Select("Fk_Pessoal = " & L_Pessoal(i) & "")


                ' Handles this person's 123 records that no 111 line absorbed, which happens only
                ' when the person has no 111 record.
                Dim _Vencimento_Adicional As Double = 0
                Dim _FFSubsidios As String = ""
                Dim _FFVencimentos As String = GLOBAL_.FFService.GetFF_123(Ano, Mes, "")
                Dim _TaxaGlobalEntidade As Double = 0
                Dim DataNasc As String = ""

                ' The inner loop covers every leftover 123 record of the person and marks each
                ' one, so one line is emitted per record and further passes of the outer loop find
                ' nothing left.
                For Each D_Row2 As DataRow In DS_FF123.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "")
                    If Not L_IDVencimento_FF123.Contains(D_Row2("PK_Vencimento")) Then
                        _Vencimento_Adicional = Data.DataRows.Try(D_Row2, "ValorAbono", 0.0)

                        ' DataNasc and _TaxaGlobalEntidade are declared outside the inner loop, so
                        ' a record with a null keeps the value of the person's previous record.
                        If Not D_Row2("TaxaEntidadeSS") Is DBNull.Value Then
                            _TaxaGlobalEntidade = CDbl(D_Row2("TaxaEntidadeSS")) * 100
                        End If

                        If Not D_Row2("Data_Nas") Is DBNull.Value Then
                            DataNasc = D_Row2.Try("Data_Nas", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                        End If

                        ' Each standalone line carries only the additional amount, which is also
                        ' its total, under the 123 code alone.
                        L.Add(New DTOLinhaFicheiroSS(0, 0, D_Row2("PK_Vencimento"), D_Row2("FK_Pessoal"), D_Row2("NumProc"), D_Row2("Nome"), DataNasc,
                                                           NumBenef, AnoMes_Adicional, CodigoSituacao, "", TipoAberturas, Dias, _FFVencimentos, 0, _Vencimento_Adicional, 0,
                                                           _Vencimento_Adicional, TaxaEntidade, _TaxaGlobalEntidade, False, False))
                        L_IDVencimento_FF123.Add(D_Row2("PK_Vencimento"))
                    End If
                Next
            Next
            'Verifica os vencimentos da fonte 242 que ainda não foram tratados
            For Each D_Row As DataRow In DS_FF242.Tables(0).Select("Fk_Pessoal = " & L_Pessoal(i) & "")


                ' Handles 242 records not absorbed by a 111 line, again only when the person has
                ' no 111 record; 123 lines never absorb 242 amounts, so a person with 123 and 242
                ' records but no 111 gets separate lines for each.
                Dim _SubsidioCadaTrabalhador_Normal As Double = 0
                Dim _FFSubsidios As String = ""
                Dim _FFVencimentos As String = UtilVencimentosService.GetFF242(Ano)
                Dim _TaxaGlobalEntidade As Double = 0
                Dim DataNasc As String = ""

                For Each D_Row2 As DataRow In DS_FF242.Tables(0).Select("FK_Pessoal = " & L_Pessoal(i) & "")
                    If Not L_IDVencimento_FF242.Contains(D_Row2("PK_Vencimento")) Then
                        _SubsidioCadaTrabalhador_Normal = Data.DataRows.Try(D_Row2, "ValorAbono", 0.0)

                        ' As in the 123 loop, a null rate or birth date leaves the previous
                        ' record's value in place.
                        If Not D_Row2("TaxaEntidadeSS") Is DBNull.Value Then
                            _TaxaGlobalEntidade = CDbl(D_Row2("TaxaEntidadeSS")) * 100
                        End If

                        If Not D_Row2("Data_Nas") Is DBNull.Value Then
                            DataNasc = D_Row2.Try("Data_Nas", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                        End If

                        ' The subsidy amount is both the only amount and the total, under the 242
                        ' code alone.
                        L.Add(New DTOLinhaFicheiroSS(0, 0, D_Row2("PK_Vencimento"), D_Row2("FK_Pessoal"), D_Row2("NumProc"), D_Row2("Nome"), DataNasc,
                                                            NumBenef, AnoMes_Adicional, CodigoSituacao, "", TipoAberturas, Dias, _FFVencimentos, 0, 0, _SubsidioCadaTrabalhador_Normal,
                                                            _SubsidioCadaTrabalhador_Normal, TaxaEntidade, _TaxaGlobalEntidade, False, False))
                        L_IDVencimento_FF242.Add(D_Row2("PK_Vencimento"))
                    End If
                Next
            Next


        Next
    End Sub

End Class
End Namespace
