' Seeds a new calendar year's general payroll reference tables by copying the previous year's
' rows, then, for some years, applying fixed corrections. Each Actualiza method follows the same
' path. A query that fetches only the key checks whether the target year already has rows. Only if
' none exist does it read every column of year Ano - 1, build one new entity per row with the year
' replaced, and save it with the caller's log string. The general-data and disability tables are
' scoped by school, while the family allowance table is not. DaUltimoAnoCivil supplies the newest
' year recorded in the salary-years table.
Imports i9.Services
Imports SubSonic
Imports Microsoft.VisualBasic
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class AnoLectivoService

        ''' <summary>
        ''' Example: with Ano = 2017 and IDEscola = 5, suppose school 5 has no 2017 rows but three
        ''' 2016 rows. The call then saves three rows for 2017, and a second call finds those rows
        ''' and does nothing. A single existing row for the target year blocks the whole copy, so a
        ''' partly filled year is never topped up.
        ''' </summary>
        Public Sub ActualizaTabelasGerais(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal LogUtilizadorIP As String)

            Dim US As New UtilService

            ' Tem alguma coisa no ano que está a entrar? Se não tiver copia tudo do ano passado!

            Dim DSDadosPrevios = GalmelioDal.DALPESSOAL.DB.Select(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Columns.Pk_TabelaDadosGeraisVencimento).From(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Schema).Where(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Columns.AnoCivil).IsEqualTo(Ano).And(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

            ' Only the row count matters for this test, which is why the query above fetches just
            ' the key column.
            If DSDadosPrevios.Tables(0).Rows.Count = 0 Then


                ' Every column of the previous year's rows for the same school is fetched. When
                ' that year is empty too, the loop runs zero times and nothing is saved.
                Dim DSDadosAnoAnterior = GalmelioDal.DALPESSOAL.DB.Select().From(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Schema).Where(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Columns.AnoCivil).IsEqualTo(Ano - 1).And(GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

                With DSDadosAnoAnterior.Tables(0)

                    For Each oDRAnterior As DataRow In .Rows


                        ' A fresh entity is built for each source row, and only the fields
                        ' assigned below are taken from that row, so the source key column is not
                        ' carried over.
                        Dim oOrigem As New GalmelioDal.DALPESSOAL.TabelaDadosGeraisVencimento(0)

                        ' School and year come from the arguments, not from the row; the year is
                        ' the only value that differs from the source.
                        oOrigem.Fk_Escola = IDEscola
                        oOrigem.AnoCivil = Ano
                        ' Each value goes through TryGetValue with a Double zero as its default
                        ' argument, which also fixes the result type to Double.
                        oOrigem.SubsidioRefeicao = US.TryGetValue(oDRAnterior.Item("SubsidioRefeicao"), CDbl(0))
                        oOrigem.Indice100Docentes = US.TryGetValue(oDRAnterior.Item("Indice100Docentes"), CDbl(0))
                        oOrigem.Indice100NDocentes = US.TryGetValue(oDRAnterior.Item("Indice100NDocentes"), CDbl(0))
                        oOrigem.Indice100HorasExtras = US.TryGetValue(oDRAnterior.Item("Indice100HorasExtras"), CDbl(0))
                        oOrigem.ValorAbonoFalhas = US.TryGetValue(oDRAnterior.Item("ValorAbonoFalhas"), CDbl(0))
                        oOrigem.Coef_D_1Diurno = US.TryGetValue(oDRAnterior.Item("Coef_D_1Diurno"), CDbl(0))
                        oOrigem.Coef_D_2Diurno = US.TryGetValue(oDRAnterior.Item("Coef_D_2Diurno"), CDbl(0))
                        oOrigem.Coef_D_1Noct = US.TryGetValue(oDRAnterior.Item("Coef_D_1Noct"), CDbl(0))
                        oOrigem.Coef_D_2Noct = US.TryGetValue(oDRAnterior.Item("Coef_D_2Noct"), CDbl(0))
                        ' DataRow column lookup by name ignores case, so the upper-case ND
                        ' spelling still finds the columns that feed the Nd properties.
                        oOrigem.Coef_Nd_1Diurno = US.TryGetValue(oDRAnterior.Item("Coef_ND_1Diurno"), CDbl(0))
                        oOrigem.Coef_Nd_2Diurno = US.TryGetValue(oDRAnterior.Item("Coef_ND_2Diurno"), CDbl(0))
                        oOrigem.Coef_Nd_1Noct = US.TryGetValue(oDRAnterior.Item("Coef_ND_1Noct"), CDbl(0))
                        oOrigem.Coef_Nd_2Noct = US.TryGetValue(oDRAnterior.Item("Coef_ND_2Noct"), CDbl(0))
                        oOrigem.HorarioDocente = US.TryGetValue(oDRAnterior.Item("HorarioDocente"), CDbl(0))
                        oOrigem.FamiliasMonoparentais = US.TryGetValue(oDRAnterior.Item("FamiliasMonoparentais"), CDbl(0))
                        oOrigem.ValorAbonoFalhasIsencaoIRS = US.TryGetValue(oDRAnterior.Item("ValorAbonoFalhasIsencaoIRS"), CDbl(0))

                        ' One Save per copied row, each tagged with the same LogUtilizadorIP.
                        oOrigem.Save(LogUtilizadorIP)

                    Next

                End With

            End If

        End Sub
        ''' <summary>
        ''' Same copy-forward as ActualizaTabelasGerais, but both queries filter on AnoCivil alone,
        ''' so the table is shared by all schools. Any row already stored for Ano prevents the copy.
        ''' </summary>
        Public Sub ActualizaTabelaSubsidioFamiliar(ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim US As New UtilService

            Dim DSDadosPrevios = GalmelioDal.DALPESSOAL.DB.Select(GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar.Columns.Pk_TabelaSubsidioFamiliar).From(GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar.Schema).Where(GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar.Columns.AnoCivil).IsEqualTo(Ano).ExecuteDataSet

            If DSDadosPrevios.Tables(0).Rows.Count = 0 Then

                ' For Ano = 2017 this reads every family allowance row stored for 2016, whatever
                ' school triggered the call.
                Dim DSDadosAnoAnterior = GalmelioDal.DALPESSOAL.DB.Select().From(GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar.Schema).Where(GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar.Columns.AnoCivil).IsEqualTo(Ano - 1).ExecuteDataSet

                With DSDadosAnoAnterior.Tables(0)

                    For Each oDRAnterior As DataRow In .Rows

                        Dim oOrigem As New GalmelioDal.DALPESSOAL.TabelaSubsidioFamiliar(0)

                        oOrigem.AnoCivil = Ano
                        ' NomeEscalao is text, so its default argument is an empty string instead
                        ' of zero.
                        oOrigem.NomeEscalao = US.TryGetValue(oDRAnterior.Item("NomeEscalao"), "")
                        oOrigem.LimiteInferior = US.TryGetValue(oDRAnterior.Item("LimiteInferior"), CDbl(0))
                        oOrigem.LimiteSuperior = US.TryGetValue(oDRAnterior.Item("LimiteSuperior"), CDbl(0))
                        oOrigem.Ate12Meses = US.TryGetValue(oDRAnterior.Item("Ate12Meses"), CDbl(0))
                        ' This column is read through the Try extension on DataRow, which takes
                        ' the column name and a Double zero default, instead of through
                        ' UtilService.
                        oOrigem.Entre12e36Meses = oDRAnterior.Try("Entre12e36Meses", CDbl(0))
                        oOrigem.Maior12Meses = US.TryGetValue(oDRAnterior.Item("Maior12Meses"), CDbl(0))

                        oOrigem.Save(LogUtilizadorIP)

                    Next
                End With
            End If

            ' The year-specific calls below run after the copy step on every call for that year,
            ' whether or not rows were just copied. Any other year gets no correction.
            If Ano = 2016 Then

                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", Ano, 2934.55, 5869.08, 120.26, 30.07, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", Ano, 5869.09, 8803.62, 94.61, 27.21, "NOVO ANO " & Ano)

            ElseIf Ano = 2017 Then

                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("1", Ano, 1, 2949.24, 146.42, 54.9, 36.6, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("2", Ano, 2949.25, 5898.48, 120.86, 45.33, 30.22, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("3", Ano, 5898.49, 8847.72, 95.08, 38.64, 27.35, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("4", Ano, 8847.73, 14746.2, 9.46, 9.46, 0, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaSubsidioFamiliar("5", Ano, 14746.21, 999999.99, 0, 0, 0, "NOVO ANO " & Ano)

                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CriaValorTabelaSubsidioFamiliar("5", Ano, 14746.21, 999999.99, 0, 0, "NOVO ANO " & Ano)

            End If

        End Sub
        ''' <summary>
        ''' Copy-forward for the disability bonus table, scoped by school like
        ''' ActualizaTabelasGerais. Descricao is copied as text with an empty-string default, and
        ''' the other three fields as Doubles.
        ''' </summary>
        Public Sub ActualizaTabelaBonificacoesDeficiencia(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal LogUtilizadorIP As String)
            Dim US As New UtilService

            Dim DSDadosPrevios = GalmelioDal.DALPESSOAL.DB.Select(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Columns.Pk_TabelaBonificacaoDeficiencia).From(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Schema).Where(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Columns.AnoCivil).IsEqualTo(Ano).And(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

            If DSDadosPrevios.Tables(0).Rows.Count = 0 Then

                Dim DSDadosAnoAnterior = GalmelioDal.DALPESSOAL.DB.Select().From(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Schema).Where(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Columns.AnoCivil).IsEqualTo(Ano - 1).And(GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

                With DSDadosAnoAnterior.Tables(0)

                    For Each oDRAnterior As DataRow In .Rows

                        Dim oOrigem As New GalmelioDal.DALPESSOAL.TabelaBonificacoesDeficiencium(0)

                        oOrigem.Fk_Escola = IDEscola
                        oOrigem.AnoCivil = Ano
                        oOrigem.LimiteInferior = US.TryGetValue(oDRAnterior.Item("LimiteInferior"), CDbl(0))
                        oOrigem.LimiteSuperior = US.TryGetValue(oDRAnterior.Item("LimiteSuperior"), CDbl(0))
                        oOrigem.Descricao = US.TryGetValue(oDRAnterior.Item("Descricao"), "")
                        oOrigem.Valor = US.TryGetValue(oDRAnterior.Item("Valor"), CDbl(0))

                        oOrigem.Save(LogUtilizadorIP)

                    Next
                End With

            End If

            ' Unlike the copy, these correction calls take no school argument. Each receives the
            ' year, the same pair of bounds twice, a label, a value and a log text built from the
            ' year; 2016 passes three bands.
            If Ano = 2016 Then

                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 0, 13, 0, 13, "Até aos 14 anos", 61.26, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 14, 17, 14, 17, "Dos 14 aos 18 anos", 89.22, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 18, 23, 18, 23, "Dos 18 aos 24 anos", 119.44, "NOVO ANO " & Ano)

            End If

            ' This block is a separate If rather than an ElseIf, but since Ano cannot equal both
            ' years, at most one block runs. It repeats the three bands with new values and adds a
            ' fourth band.
            If Ano = 2017 Then

                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 0, 13, 0, 13, "Até aos 14 anos", 61.57, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 14, 17, 14, 17, "Dos 14 aos 18 anos", 89.67, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 18, 23, 18, 23, "Dos 18 aos 24 anos", 120.04, "NOVO ANO " & Ano)
                GalmelioDal.DALPESSOAL.ActualizacoesFuncoes.CorrigeValorTabelaTabelaBonificacoesDeficiencia(Ano, 24, 150, 24, 150, "Mais do que 24 anos", 177.64, "NOVO ANO " & Ano)

            End If

        End Sub

        ''' <summary>
        ''' Returns the newest Ano in the salary-years table. Rows come back in descending order, so
        ''' the first row holds the maximum.
        ''' </summary>
        Public Function DaUltimoAnoCivil() As Integer

            Dim DSDadosPrevios = GalmelioDal.DALPESSOAL.DB.Select(GalmelioDal.DALPESSOAL.VencimentosAnosCivi.Columns.Ano).From(GalmelioDal.DALPESSOAL.VencimentosAnosCivi.Schema).OrderDesc(GalmelioDal.DALPESSOAL.VencimentosAnosCivi.Columns.Ano).ExecuteDataSet

            ' An empty table yields the fixed fallback year 2008 instead of reading a missing row.
            If DSDadosPrevios.Tables(0).Rows.Count = 0 Then
                Return 2008
            End If

            ' The first column of the first row is converted implicitly to Integer on return.
            Return DSDadosPrevios.Tables(0).Rows(0).Item(0)

        End Function

    End Class
End Namespace
