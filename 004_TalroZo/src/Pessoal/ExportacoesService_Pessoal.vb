Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.UtilService
Imports i9.relatorios.consulta
Imports InovarDal.DALPESSOAL
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Web.Windows
Imports SubSonic
Imports System.Data
Imports InovarDal
Imports TalroZo.GLOBAL_

Namespace Pessoal
Partial Public Class ExportacoesService

    ''' <summary>
    ''' Returns one line per funding source and economic classification from the salary query. It
    ''' then adds CGA, ADSE and SS lines built only from the file lines whose PKPessoal matches.
    ''' Totals that round to zero produce no line.
    ''' </summary>
    Private Function DaListaRubricasVencimentoFuncionario(ByVal PKPessoal As Integer, ByVal Docente As Boolean, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LFichCGA As List(Of DTOLinhaFicheiroCGA), ByVal LFichADSE As List(Of DTOLinhaFicheiroADSE), ByVal LFichSS As List(Of DTOLinhaFicheiroSS)) As List(Of DTOExpPessoalMISIVencimento)
        ' Array de saída
        Dim Lista As New List(Of DTOExpPessoalMISIVencimento)

        ' Keyed by "FonteFinanciamento#ClassificacaoEconomica" so that both query branches merge
        ' into one amount per pair.
        Dim ListaDics As New Dictionary(Of String, Double)

        ' Para os abonos, as remunerações podem ser inseridas como retroactivos contabilisticos no ou nos meses seguinte.
        ' Assim têm de ser considerados meses (*), (*+1) e (*+2) independentemente de na remuneração estar no mes (*), (*+1) ou (*+2).
        Dim Meses As New List(Of Integer)({Mes})
        ' Each extra month is a string joined to Mes and then converted to Integer. For Mes = 5
        ' the list is 5, 25, 35, 45; for Mes = 12 it is 12, 212, 312, 412.
        Meses.Add("2" & Mes)
        Meses.Add("3" & Mes)
        Meses.Add("4" & Mes)

        ' Buscar as remunerações - campos
        Dim strSql As String = DB.Select(Vencimento.Columns.FonteFinanciamento, TabelaRubrica.Columns.ClassificacaoEconomica, VencimentosAbono.Columns.Valor).From(Vencimento.Schema).InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn).BuildSqlStatement()

        ' Buscar as remunerações - tabelas
        strSql += "WHERE (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " In " & BuildIN(Meses) & ") "

        ' Buscar as remunerações - condições
        strSql += " And (" & VencimentosAbono.Columns.Valor & " <> 0 )" ' Já não é necessário verificar o tipo de rubrica, visto que todos os Abonos inseridos contam para o cálculo das despesas de Pessoal 

        '''''''''''''''''''''''' Mantenho esta Query devido aos vencimentos ligados a projectos e que possuem abonos em vencimentos extra. ''''''''''''''''''''' 
        ' Apenas se justifica pelo motivo justificado anteriormente (retroactivos contabilísticos, ao longo do período), mas não é uma prática correcta.
        strSql = strSql & "UNION ALL " & _
                 "SELECT FolhasVencimentos.FonteFinanciamento, TabelaRubricas.ClassificacaoEconomica, sum(FolhaVencDescRubVencExtra.ValorExtra) AS Valor " & _
                 "FROM FolhaVencDescRubVencExtra INNER JOIN " & _
                 "Pessoal ON FolhaVencDescRubVencExtra.FK_Pessoal = Pessoal.PK_Pessoal INNER JOIN " & _
                 "FolhasVencimentosDescricaoRubricas ON " & _
                 "FolhaVencDescRubVencExtra.FK_FolhaVencDescrRubr = FolhasVencimentosDescricaoRubricas.PK_FolhasVencimentosDescricaoRubricas INNER JOIN " & _
                 "FolhasVencimentosDescricao ON " & _
                 "FolhasVencimentosDescricaoRubricas.FK_FolhaVencimentosDescricao = FolhasVencimentosDescricao.PK_FolhasVencimentosDescricao INNER JOIN " & _
                 "FolhasVencimentos ON FolhasVencimentosDescricao.FK_FolhaVencimentos = FolhasVencimentos.PK_FolhasVencimentos INNER JOIN " & _
                 "TabelaRubricas ON FolhasVencimentosDescricaoRubricas.FK_Rubrica = TabelaRubricas.Pk_TabelaRubrica "
        ' DeletedOn is tested only in the extra-salary branch. The first branch has no such
        ' filter.
        strSql = strSql & "WHERE (FolhasVencimentos.Ano = @Ano) AND (FolhasVencimentos.Mes IN " & BuildIN(Meses) & ") AND (FolhaVencDescRubVencExtra.DeletedOn IS NULL) AND (FolhaVencDescRubVencExtra.FK_Pessoal = @PKPessoal) "
        strSql = strSql & "group by TabelaRubricas.ClassificacaoEconomica, FolhasVencimentos.FonteFinanciamento "

        ' Ano and PKPessoal are passed as parameters, while the months are written into the SQL
        ' text by BuildIN. UNION ALL keeps rows that repeat in all three columns of the first branch.
        Dim Dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, strSql, SQL.Parameter(Of Integer)("Ano", Ano), New SqlClient.SqlParameter() {SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)})

        ' Se existir alguma remuneração
        ' Acumular as remunerações por fonte de financiamento + classificação económica e só depois criar cada um dos itens na tabela de saída.
        ' Iremos acumular temporariamente em ListaDics
        For Each DRow As DataRow In Dt.Rows
            Dim Valor = DRow.Try(Of Double)("Valor", 0)
            ' The key is split back at "#" further on, so Parts(1) is the classification only when
            ' the funding source holds no "#".
            Dim Key = DRow.Try(Of String)("FonteFinanciamento", "") & "#" & DRow.Try(Of String)("ClassificacaoEconomica", "")
            If ListaDics.ContainsKey(Key) Then
                Dim val = ListaDics(Key)
                ' Only sums are rounded here. A key met once keeps the value exactly as read.
                ListaDics(Key) = Arredonda(val + Valor, 2)
            Else
                ListaDics.Add(Key, Valor)
            End If
        Next

        ' Acumular nas despesas a processar do pessoal (Novo formato)
        For Each Key In ListaDics.Keys
            Dim Parts = Split(Key, "#")
            Dim ClassifEconomica = Parts(1)
            ' The classification is cut at positions 1-6, 8-9 and 10-11, and character 7 is
            ' skipped. The rubric strings below are cut at 1-6, 7-8 and 9-10 instead. Mid returns
            ' "" for any part past the end of a short classification.
            Dim Codigo1 = Mid(ClassifEconomica, 1, 6)
            Dim Codigo2 = Mid(ClassifEconomica, 8, 2)
            Dim Codigo3 = Mid(ClassifEconomica, 10, 2)
            ' Dictionary key order decides the output order of these lines.
            Lista.Add(New DTOExpPessoalMISIVencimento(0, Codigo1, Codigo2, Codigo3, ListaDics(Key), Parts(0)))
        Next

        ' Ciclo pelas quotizações dos subsidios
        Dim RubEmprego = ""
        Dim RubPatronal = ""
        Dim FFCNT111Emp As Double = 0
        Dim FFCNT242Emp As Double = 0
        Dim FFCNT123Emp As Double = 0
        Dim FFFNT111Emp As Double = 0
        Dim FFFNT123Emp As Double = 0
        Dim FFFNT242Emp As Double = 0

        ' Docente only chooses the rubric pair. The totals are computed the same way for both
        ' kinds of staff.
        If Docente Then

            '0103052A AS  - Cota CGA Sobre Vencimento Não Pago - Quota do Trabalhador       
            '0103052A A9  - Cota CGA Sobre Vencimento Não Pago - Quota do Empregador        
            '
            RubEmprego = "010305A0AA"
            RubPatronal = "010305A0A9"

        Else

            '0103012A B0 - CGA - Subsídio de Doença
            '0103012A B9 - Contribuição Entidade Empregadora CGA - Conta de Doença
            '
            RubEmprego = "010305A0AB"
            RubPatronal = "010305A0F9"

        End If

        ' Ciclo pelas quotizações dos subsidios
        For Each LF As DTOLinhaFicheiroCGA In LFichCGA.Where(Function(x) x.PKPessoal = PKPessoal)
            ' Lines whose effect date falls in an earlier year go to the FFF* totals, which are
            ' written under RubPatronal. Lines of the current year or later go to the FFC* totals,
            ' written under RubEmprego.
            If CDateMinha(LF.Data_Efeito).Year < Ano Then
                'retroactivos
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFFNT111Emp += LF.Contribuicao_111
                ' The 123 source depends on both Ano and Mes. The other two depend only on Ano.
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFFNT123Emp += LF._Contribuicao123
                If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFFNT242Emp += LF.Contribuicao_242

            Else

                If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFCNT111Emp += LF.Contribuicao_111
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFCNT123Emp += LF._Contribuicao123
                If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFCNT242Emp += LF.Contribuicao_242

            End If

        Next

        ' Acumular nas despesas a processar do pessoal (III) (3 linhas)
        ' Rubrica Empregador
        If Arredonda(FFCNT111Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT111Emp, 2), FFService.GetFF_111(Ano)))   ' Rubrica e valor
        If Arredonda(FFCNT123Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT123Emp, 2), FFService.GetFF_123(Ano, Mes)))   ' Rubrica e valor
        If Arredonda(FFCNT242Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT242Emp, 2), UtilVencimentosService.GetFF242(Ano)))   ' Rubrica e valor

        '' Acumular nas despesas a processar do pessoal (III) (3 linhas)
        '' Rubrica patronal
        If Arredonda(FFFNT111Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT111Emp, 2), FFService.GetFF_111(Ano)))     ' Rubrica e valor
        If Arredonda(FFFNT123Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT123Emp, 2), FFService.GetFF_123(Ano, Mes)))     ' Rubrica e valor
        If Arredonda(FFFNT242Emp, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT242Emp, 2), UtilVencimentosService.GetFF242(Ano)))     ' Rubrica e valor

        ' Ciclo pelos descontos de ADSE
        RubEmprego = ""
        RubPatronal = ""
        Dim FFCNT111 As Double = 0
        Dim FFCNT242 As Double = 0
        Dim FFCNT123 As Double = 0
        Dim FFFNT111 As Double = 0
        Dim FFFNT123 As Double = 0
        Dim FFFNT242 As Double = 0
        If Docente Then

            '010301AA A0 - ADSE MP - Pessoal Docente -Quota do Trabalhador
            '010301A0 A9 - ADSE MP - Pessoal Docente - Quota da Entidade
            '
            RubEmprego = "010301A0A0"
            RubPatronal = "010301A0A9"

        Else

            ' 0103012A B0 - ADSE Requisições - Pessoal Não Docente - Quota do Trabalhador
            ' 0103012A B9 - ADSE Requisições - Pessoal Não Docente - Quota de Entidade
            RubEmprego = "010301A0B0"
            RubPatronal = "010301A0B9"

        End If

        For Each LF As DTOLinhaFicheiroADSE In LFichADSE.Where(Function(x) x.PKPessoal = PKPessoal)
            ' The year is read from the first four characters of AnoMes_Reporte. An empty or
            ' non-numeric value makes CInt throw, because the SS loop's empty check is not
            ' repeated here.
            If CInt(Mid(LF.AnoMes_Reporte, 1, 4)) < Ano Then
                'retroactivos
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFFNT111 += LF.Contrib111_Valor
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFFNT123 += LF.Contrib123_Valor
                If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFFNT242 += LF.Contrib242_Valor

            Else

                If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFCNT111 += LF.Contrib111_Valor
                If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFCNT123 += LF.Contrib123_Valor
                If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFCNT242 += LF.Contrib242_Valor

            End If

        Next

        ' Se o trabalhador estiver em falta injustificada, nao inclui linhas a zeros ou com valores negativos.
        ' Se estiver de acordo com a Tx a 0%, nao inclui.
        '' Acumular nas despesas a processar do pessoal (III) (3 linhas)
        '' Rubrica Empregador
        If Arredonda(FFCNT111, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT111, 2), FFService.GetFF_111(Ano)))   ' Rubrica e valor
        If Arredonda(FFCNT123, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT123, 2), FFService.GetFF_123(Ano, Mes)))   ' Rubrica e valor
        If Arredonda(FFCNT242, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT242, 2), UtilVencimentosService.GetFF242(Ano)))   ' Rubrica e valor

        '' Acumular nas despesas a processar do pessoal (III) (3 linhas)
        '' Rubrica patronal
        If Arredonda(FFFNT111, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT111, 2), FFService.GetFF_111(Ano)))     ' Rubrica e valor
        If Arredonda(FFFNT123, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT123, 2), FFService.GetFF_123(Ano, Mes)))     ' Rubrica e valor
        If Arredonda(FFFNT242, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT242, 2), UtilVencimentosService.GetFF242(Ano)))     ' Rubrica e valor

        ' Ciclo pelos descontos de SS
        RubEmprego = ""
        RubPatronal = ""
        Dim FFCNT111Dsc As Double = 0
        Dim FFCNT123Dsc As Double = 0
        Dim FFFNT111Dsc As Double = 0
        Dim FFFNT123Dsc As Double = 0
        Dim FFFNT242Dsc As Double = 0
        Dim FFCNT242Dsc As Double = 0
        Dim TaxaEntidade As Double = 0
        ' TaxaEntidade starts at 0, so with no usable SS line every SS total stays 0 and no SS
        ' line is added.
        If Docente Then

            ' 0103052A BA - Remunerações base abonadas os Docentes por conta do Orçamento de Estado - Quota do Trabalhador
            ' 0103052A D9 - Remunerações base abonadas os Docentes por conta do Orçamento de Estado - Quota da Entidade
            RubEmprego = "010305A0BA"
            RubPatronal = "010305A0D9"

        Else

            ' 0103012A BB - Remuneração Mensal - Pessoal Não Docente
            ' 0103012A E9 - Remuneração Mensal - Pessoal Não Docente
            RubEmprego = "010305A0BB"
            RubPatronal = "010305A0E9"

        End If

        For Each LF As DTOLinhaFicheiroSS In LFichSS.Where(Function(x) x.PKPessoal = PKPessoal)
            ' SS lines without a reference period add nothing and leave TaxaEntidade unchanged.
            If LF.AnoMes_Referencia = "" Then
                ' Não existem remunerações. A linha poderá ser inválida.
            Else
                ' TaxaEntidade is overwritten by every SS line that has a reference period. Each
                ' line's amounts are multiplied by that line's own rate before being added to the
                ' totals below. Example: Taxa_Entidade 23.75 gives 0.2375.
                TaxaEntidade = LF.Taxa_Entidade / 100

                If CInt(Mid(LF.AnoMes_Referencia, 1, 4)) < Ano Then
                    ' Only "-" in Sinal_Remuneracao negates the amount. Any other value, including
                    ' empty, adds it.
                    If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFFNT111Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_111 * TaxaEntidade
                    If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFFNT123Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_123 * TaxaEntidade
                    If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFFNT242Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_242 * TaxaEntidade

                Else
                    If LF.Fonte_Financiamento.Contains(FFService.GetFF_111(Ano)) Then FFCNT111Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_111 * TaxaEntidade
                    If LF.Fonte_Financiamento.Contains(FFService.GetFF_123(Ano, Mes)) Then FFCNT123Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_123 * TaxaEntidade
                    If LF.Fonte_Financiamento.Contains(UtilVencimentosService.GetFF242(Ano)) Then FFCNT242Dsc += If(LF.Sinal_Remuneracao = "-", -1, 1) * LF.Remuneracao_242 * TaxaEntidade

                End If

            End If

        Next

        ' Se o trabalhador estiver em falta injustificada, nao inclui linhas a zeros ou com valores negativos.
        ' Se estiver de acordo com a Tx a 0%, nao inclui.
        If Arredonda(FFCNT111Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT111Dsc, 2), FFService.GetFF_111(Ano)))  ' Rubrica e valor
        If Arredonda(FFCNT123Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT123Dsc, 2), FFService.GetFF_123(Ano, Mes)))  ' Rubrica e valor
        If Arredonda(FFCNT242Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubEmprego, 1, 6), Mid(RubEmprego, 7, 2), Mid(RubEmprego, 9, 2), Arredonda(FFCNT242Dsc, 2), UtilVencimentosService.GetFF242(Ano)))  ' Rubrica e valor

        ' Se o trabalhador estiver em falta injustificada, nao inclui linhas a zeros ou com valores negativos.
        If Arredonda(FFFNT111Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT111Dsc, 2), FFService.GetFF_111(Ano)))    ' Rubrica e valor
        If Arredonda(FFFNT123Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT123Dsc, 2), FFService.GetFF_123(Ano, Mes)))    ' Rubrica e valor
        If Arredonda(FFFNT242Dsc, 2) <> 0 Then Lista.Add(New DTOExpPessoalMISIVencimento(0, Mid(RubPatronal, 1, 6), Mid(RubPatronal, 7, 2), Mid(RubPatronal, 9, 2), Arredonda(FFFNT242Dsc, 2), UtilVencimentosService.GetFF242(Ano)))    ' Rubrica e valor

        Return Lista
    End Function

    ' Listas com os tipos de vinculos para os docentes e pessoal nao docente
    Public Function DaListaCodVinculosME(ByVal Docente As Boolean, ByVal NovoFormatoAPartirFevereiro2014 As Boolean, ByVal Ano As Integer) As List(Of Integer)
        Dim Lista As New List(Of Integer) ' Conforme informação da DGESTE (código do relatório SIGIPSS 002-Lista de Cargos.pdf)

        Lista.Add(1) ' 1 - Contratado sem termo certo (sem a menção "Escolaridade Obrigatória")
        Lista.Add(2) ' 2 - Contratado a termo certo (sem a menção "Escolaridade Obrigatória")
        Lista.Add(3) ' 3 - Convidado (sem a menção "Escolaridade Obrigatória")
        Lista.Add(4) ' 4 - Requisitado (sem a menção "Escolaridade Obrigatória")
        Lista.Add(9) ' 9 - Sem termo outras Situações (sem a menção "Escolaridade Obrigatória")
        If Ano >= 2020 Then
            Lista.Add(999) ' 999- Tarefeiro
        End If

        ' For teaching staff NovoFormatoAPartirFevereiro2014 has no effect.
        If Not Docente AndAlso NovoFormatoAPartirFevereiro2014 Then
            Lista.Add(0) ' 0 - Não definido
            Lista.Add(9999)
            Lista.Add(5) ' 5 - Convidado
        End If

        ' Retorna a lista
        Return Lista

    End Function

    ' Listas com os codigos das categorias do docente
    Public Function DaListaCodCategoriasME_Docentes() As List(Of Integer) ' Conforme informação da DGESTE (código do relatório SIGIPSS 002-Lista de Cargos.pdf)
        Dim Lista As New List(Of Integer)

        Lista.Add(1) ' 1 - Assistente Estagiário
        Lista.Add(2) ' 2 - Professor assistente estagiário
        Lista.Add(3) ' 3 - Assistente
        Lista.Add(4) ' 4 - Professor Auxiliar
        Lista.Add(6) ' 6 - Professor Universitário
        Lista.Add(7) ' 7 - Professor Credenciado
        Lista.Add(8) ' 8 - Leitor Z
        Lista.Add(9) ' 9 - Leitor-Professor Agregado
        Lista.Add(10) ' 10 - Monitor
        Lista.Add(12) ' 12 - Prof. Quadro E.Tecnica, E.M.
        Lista.Add(13) ' 13 - Prof. Quadro E.Tecnica, 3Ciclo
        Lista.Add(14) ' 14 - Professor Orientador Animador Estagiário
        Lista.Add(15) ' 15 - Professor Auxiliar Medicina
        Lista.Add(16) ' 16 - Assistente Medicina
        Lista.Add(18) ' 18 - Professor Cientifico
        Lista.Add(19) ' 19 - Professor Efectivo e Professor Coordenador
        Lista.Add(20) ' 20 - Professor Agregado
        Lista.Add(21) ' 21 - Professor catedrático
        Lista.Add(22) ' 22 - Mestre Arte/Desporto
        Lista.Add(24) ' 24 - Assistente Convidado
        Lista.Add(31) ' 31 - Professor Auxiliar Convidado
        Lista.Add(32) ' 32 - Professor Associado Convidado
        Lista.Add(33) ' 33 - Professor Catedrático Convidado
        Lista.Add(34) ' 34 - Leitor
        Lista.Add(35) ' 35 - Leitor - Professor
        Lista.Add(36) ' 36 - Professor Associado
        Lista.Add(37) ' 37 - Instrutor de Investigação
        Lista.Add(38) ' 38 - Assistente Investigação
        ' 99 is added before 39 and 40, so the list is not in ascending order.
        Lista.Add(99) ' 99 - Outras Categorias
        Lista.Add(39) ' 39 - Assistente Pós-Graduado
        Lista.Add(40) ' 40 - Professor Consultante
        Lista.Add(41) ' 41 - Assistentes de I&D (Despacho RT 119/2008)

        Return Lista

    End Function

    ' Listas com os codigos das categorias do NAO docente
    Public Function DaListaCodCategoriasME_NDocentes() As List(Of Integer) ' Conforme informação da DGESTE (código do relatório SIGIPSS 002-Lista de Cargos.pdf)
        Dim Lista As New List(Of Integer)

        Lista.Add(1) ' 1 - Dirigente
        Lista.Add(2) ' 2 - Tecnico Superior
        Lista.Add(3) ' 3 - Coordenador Tecnico
        Lista.Add(4) ' 4 - Especialista de Informatica
        Lista.Add(5) ' 5 - Encarregado Operacional
        Lista.Add(8) ' 8 - Assistente Tecnico
        Lista.Add(9) ' 9 - Assistente Operacional
        Lista.Add(10) ' 10 - Encarregado Geral Operacional
        Lista.Add(200) ' 200 - Intermediario
        ' 99 is present only when this check returns True. It is evaluated on every call, so two
        ' calls can return different lists.
        If VencimentoMultiMoedaService.checkEscolaMultiMoeda() Then _
            Lista.Add(99) ' Outros

        Return Lista

    End Function


End Class
End Namespace
