' Builds two export lists for one school from stored monthly records: fund requests split by
' activity code, and a per-rubric balance of how funds were applied. Both methods run a SubSonic
' query that joins the header table to its rubric lines and to the rubric table. They collect the
' distinct rubric keys, cut year, month and entity fields out of fixed positions of each key's
' kept Descricao, then sum the numeric columns over every row of that key and round the totals to
' two decimals. The field cutting depends on the two abono checks of UtilVencimentosService and on
' whether Ano is at least 2017.
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class ExportacoesService

    ''' <summary>
    ''' For each distinct rubric, adds one DTO per activity, including activities whose total is
    ''' zero. Before 2025 that is eight DTOs (190, 191, 192, 197, 198, 199, 957, 519). From 2025 it
    ''' is seven, because 191 and 192 are merged into one.
    ''' </summary>
    Public Function DaRequisicaoFundosExportacaoMISI(IDEscola As Integer, Ano As Integer, Mes As Integer, FF As Integer, NIFEscola As String) As List(Of DTOExpPessoalMISIReqFundos)
        Dim rLista As New List(Of DTOExpPessoalMISIReqFundos)
        Dim ListaMeses As New List(Of Integer)
        Dim ListaRubricas As New Dictionary(Of Integer, String)

        Dim UtilVenciService As New UtilVencimentosService

        ' Only the requested month is filtered, but it goes through In so the query matches the
        ' multi-month form used below.
        ListaMeses.Add(Mes)

        ' The left outer join keeps rubric lines that have no TabelaRubrica match; their
        ' Designacao comes back as DBNull. Ordering by Descricao decides which row supplies each
        ' key's description in the loop below.
        Dim rDs = DB.Select(RequisicaoFundosRubrica.Columns.Fk_Rubrica, RequisicaoFundosRubrica.Columns.Descricao, TabelaRubrica.Columns.Designacao, RequisicaoFundosRubrica.Columns.Activ190Valor, RequisicaoFundosRubrica.Columns.Activ191Valor, RequisicaoFundosRubrica.Columns.Activ192Valor, RequisicaoFundosRubrica.Columns.Activ197Valor, RequisicaoFundosRubrica.Columns.Activ198Valor,
                             RequisicaoFundosRubrica.Columns.Activ199Valor, RequisicaoFundosRubrica.Columns.Activ957Valor, RequisicaoFundosRubrica.Columns.Activ519Valor) _
            .From(RequisicaoFundo.Schema) _
            .InnerJoin(RequisicaoFundosRubrica.Fk_RequisicaoFundosColumn, RequisicaoFundo.Pk_RequisicaoFundosColumn) _
            .LeftOuterJoin(TabelaRubrica.Pk_TabelaRubricaColumn, RequisicaoFundosRubrica.Fk_RubricaColumn) _
            .Where(RequisicaoFundo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(RequisicaoFundo.Columns.Ano).IsEqualTo(Ano) _
            .And(RequisicaoFundo.Columns.Mes).In(ListaMeses) _
            .And(RequisicaoFundo.Columns.FonteFinanciamento).IsEqualTo(FF) _
            .OrderAsc(RequisicaoFundosRubrica.Columns.Descricao) _
            .ExecuteDataSet

        For Each Rub As DataRow In rDs.Tables(0).Rows
            ' Only the first Descricao seen for a key is kept; later rows with the same Fk_Rubrica
            ' are skipped, so parsing uses one description per key.
            If Not ListaRubricas.ContainsKey(Rub("Fk_Rubrica")) Then ListaRubricas.Add(Rub("Fk_Rubrica"), Rub("Descricao"))
        Next

        For Each Key As Integer In ListaRubricas.Keys
            Dim AnoRub = ""
            Dim MesRub = ""
            Dim EntidadeRub = ""
            Dim DescrRub = ""
            Dim Ativ190Valor As Double = 0.0
            Dim Ativ191Valor As Double = 0.0
            Dim Ativ192Valor As Double = 0.0
            Dim Ativ197Valor As Double = 0.0
            Dim Ativ198Valor As Double = 0.0
            Dim Ativ199Valor As Double = 0.0
            Dim Ativ957Valor As Double = 0.0
            Dim Ativ519Valor As Double = 0.0

            ' A blank description leaves the year, month and entity fields empty. Mid is 1-based,
            ' so the fields are characters 1–6, 8–9 and 10–11, and character 7 is skipped. For
            ' "ABCDEF-GHIJ" that gives "ABCDEF", "GH" and "IJ". A shorter string yields shorter or
            ' empty parts without error.
            If Not Trim(ListaRubricas(Key)) = "" Then
                ' Select Case True takes the first check that returns True, so a description
                ' matching both abono checks is handled by the first branch.
                Select Case True
                    Case UtilVenciService.CheckAbono_OutrasPensoes(ListaRubricas(Key))
                        If Ano >= 2017 Then
                            AnoRub = Mid(ListaRubricas(Key), 1, 6)
                            MesRub = Mid(ListaRubricas(Key), 8, 2)
                            EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
                        Else
                            AnoRub = Mid(ListaRubricas(Key), 1, 6)
                            MesRub = "00"
                            EntidadeRub = "00"
                        End If
                    Case UtilVenciService.CheckAbono_R_OutrasPensoes(ListaRubricas(Key))
                        If Ano >= 2017 Then
                            AnoRub = Mid(ListaRubricas(Key), 1, 6)
                            MesRub = Mid(ListaRubricas(Key), 8, 2)
                            EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
                        Else
                            AnoRub = Mid(ListaRubricas(Key), 1, 6)
                            MesRub = "C0"
                            EntidadeRub = "09"
                        End If
                    Case Else
                        AnoRub = Mid(ListaRubricas(Key), 1, 6)
                        MesRub = Mid(ListaRubricas(Key), 8, 2)
                        EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
                End Select
            End If

            ' DataTable.Select re-scans the whole result for this key, so totals cover every
            ' matching line. When several rows carry a Designacao, the last non-null one wins.
            For Each row In rDs.Tables(0).Select("FK_Rubrica = " & Key & "")
                If Not row("Designacao") Is DBNull.Value Then
                    DescrRub = row("Designacao")
                End If

                ' Each activity column is read through the Try extension with 0 as fallback and
                ' accumulated as Double. The totals are rounded only once, when the DTOs are
                ' built.
                Ativ190Valor = Ativ190Valor + row.Try(Of Double)("Activ190Valor", 0)
                Ativ191Valor = Ativ191Valor + row.Try(Of Double)("Activ191Valor", 0)
                Ativ192Valor = Ativ192Valor + row.Try(Of Double)("Activ192Valor", 0)
                Ativ197Valor = Ativ197Valor + row.Try(Of Double)("Activ197Valor", 0)
                Ativ198Valor = Ativ198Valor + row.Try(Of Double)("Activ198Valor", 0)
                Ativ199Valor = Ativ199Valor + row.Try(Of Double)("Activ199Valor", 0)
                Ativ957Valor = Ativ957Valor + row.Try(Of Double)("Activ957Valor", 0)
                Ativ519Valor = Ativ519Valor + row.Try(Of Double)("Activ519Valor", 0)
            Next

            ' The activity code for 190 is resolved per year by ActivService rather than written
            ' as a literal.
            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_190(Ano), FF, GLOBAL_.UtilService.Arredonda(Ativ190Valor, 2)))

            ' From 2025 the 191 and 192 totals go into a single DTO whose code depends on the year
            ' and the school's NIF. For example, 120.40 and 30.10 become one line of 150.50.
            If Ano >= 2025 Then
                rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_191_192(Ano, NIFEscola), FF, GLOBAL_.UtilService.Arredonda(Ativ191Valor + Ativ192Valor, 2)))
            Else
                rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, 191, FF, GLOBAL_.UtilService.Arredonda(Ativ191Valor, 2)))
                rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, 192, FF, GLOBAL_.UtilService.Arredonda(Ativ192Valor, 2)))
            End If

            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_197(Ano), FF, GLOBAL_.UtilService.Arredonda(Ativ197Valor, 2)))
            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_198(Ano), FF, GLOBAL_.UtilService.Arredonda(Ativ198Valor, 2)))
            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_199(Ano), FF, GLOBAL_.UtilService.Arredonda(Ativ199Valor, 2)))
            ' Activity 957 uses a literal code whatever the year, unlike its neighbours.
            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, 957, FF, GLOBAL_.UtilService.Arredonda(Ativ957Valor, 2)))
            rLista.Add(New DTOExpPessoalMISIReqFundos(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.ActivService.GetAtiv_519(Ano), FF, GLOBAL_.UtilService.Arredonda(Ativ519Valor, 2)))
        Next

        Return rLista
    End Function

    ''' <summary>
    ''' Returns one balance DTO per distinct rubric, matching any of the given funding sources and
    ''' any of four month values derived from Mes.
    ''' </summary>
    Public Function DaAplicacaoVerbasExportacaoMISI(IDEscola As Integer, Ano As Integer, Mes As Integer, ListaFF As List(Of Integer)) As List(Of DTOExpPessoalMISIBalancete)
        Dim rLista As New List(Of DTOExpPessoalMISIBalancete)
        Dim ListaMeses As New List(Of Integer)
        Dim ListaRubricas As New Dictionary(Of Integer, String)

        Dim UtilVenciService As New UtilVencimentosService

        ListaMeses.Add(Mes)
        ' The string concatenation is converted to Integer on Add, so Mes = 5 gives 5, 25, 35, 45
        ' and Mes = 12 gives 12, 212, 312, 412.
        ListaMeses.Add("2" & Mes)
        ListaMeses.Add("3" & Mes)
        ListaMeses.Add("4" & Mes)

        ' Same join shape as the fund request query, but funding source is matched with In, so
        ' rows from several sources add up into one rubric total.
        Dim rDs = DB.Select(PlanoAplicacaoVerbasRubrica.Columns.Fk_Rubrica, PlanoAplicacaoVerbasRubrica.Columns.Descricao, TabelaRubrica.Columns.Designacao, PlanoAplicacaoVerbasRubrica.Columns.RequisitadoAcumulado, PlanoAplicacaoVerbasRubrica.Columns.DispendidoAcumulado,
                             PlanoAplicacaoVerbasRubrica.Columns.EncargosMes) _
            .From(PlanoAplicacaoVerba.Schema) _
            .InnerJoin(PlanoAplicacaoVerbasRubrica.Fk_PlanoAplicacaoVerbasColumn, PlanoAplicacaoVerba.Pk_PlanoAplicacaoVerbasColumn) _
            .LeftOuterJoin(TabelaRubrica.Pk_TabelaRubricaColumn, PlanoAplicacaoVerbasRubrica.Fk_RubricaColumn) _
            .Where(PlanoAplicacaoVerba.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(PlanoAplicacaoVerba.Columns.Ano).IsEqualTo(Ano) _
            .And(PlanoAplicacaoVerba.Columns.Mes).In(ListaMeses) _
            .And(PlanoAplicacaoVerba.Columns.FonteFinanciamento).In(ListaFF) _
            .OrderAsc(PlanoAplicacaoVerbasRubrica.Columns.Descricao) _
            .ExecuteDataSet


        For Each Rub As DataRow In rDs.Tables(0).Rows
            ' The first Descricao per key is kept, as in the fund request method.
            If Not ListaRubricas.ContainsKey(Rub("Fk_Rubrica")) Then ListaRubricas.Add(Rub("Fk_Rubrica"), Rub("Descricao"))
        Next

        For Each Key As Integer In ListaRubricas.Keys
            Dim AnoRub = ""
            Dim MesRub = ""
            Dim EntidadeRub = ""
            Dim DescrRub = ""
            Dim RequisitadoAcumulado As Double = 0.0
            Dim DispendidoAcumulado As Double = 0.0
            Dim EncargosMes As Double = 0.0

            ' Unlike the fund request method, there is no blank-description guard here, so the
            ' abono checks always receive the stored description.
            Select Case True
                Case UtilVenciService.CheckAbono_OutrasPensoes(ListaRubricas(Key))
                    If Ano >= 2017 Then
                        AnoRub = Mid(ListaRubricas(Key), 1, 6)
                        MesRub = Mid(ListaRubricas(Key), 8, 2)
                        EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
                    Else
                        AnoRub = Mid(ListaRubricas(Key), 1, 6)
                        MesRub = "00"
                        EntidadeRub = "00"
                    End If
                Case UtilVenciService.CheckAbono_R_OutrasPensoes(ListaRubricas(Key))
                    If Ano >= 2017 Then
                        AnoRub = Mid(ListaRubricas(Key), 1, 6)
                        MesRub = Mid(ListaRubricas(Key), 8, 2)
                        EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
                    Else
                        AnoRub = Mid(ListaRubricas(Key), 1, 6)
                        MesRub = "C0"
                        EntidadeRub = "09"
                    End If
                Case Else
                    AnoRub = Mid(ListaRubricas(Key), 1, 6)
                    MesRub = Mid(ListaRubricas(Key), 8, 2)
                    EntidadeRub = Mid(ListaRubricas(Key), 10, 2)
            End Select

            For Each row In rDs.Tables(0).Select("FK_Rubrica = " & Key & "")
                If Not row("Designacao") Is DBNull.Value Then
                    DescrRub = row("Designacao")
                End If

                ' Each accumulated column is added only when it is not DBNull; the late-bound
                ' addition converts the column value to Double.
                If Not row("RequisitadoAcumulado") Is DBNull.Value Then
                    RequisitadoAcumulado = RequisitadoAcumulado + row("RequisitadoAcumulado")
                End If

                If Not row("DispendidoAcumulado") Is DBNull.Value Then
                    DispendidoAcumulado = DispendidoAcumulado + row("DispendidoAcumulado")
                End If

                If Not row("EncargosMes") Is DBNull.Value Then
                    EncargosMes = EncargosMes + row("EncargosMes")
                End If
            Next

            ' All three totals are rounded to two decimals after summing, and one DTO is produced
            ' per rubric key.
            rLista.Add(New DTOExpPessoalMISIBalancete(Key, AnoRub, MesRub, EntidadeRub, DescrRub, GLOBAL_.UtilService.Arredonda(RequisitadoAcumulado, 2), GLOBAL_.UtilService.Arredonda(DispendidoAcumulado, 2), GLOBAL_.UtilService.Arredonda(EncargosMes, 2)))

        Next

        Return rLista
    End Function

End Class
End Namespace
