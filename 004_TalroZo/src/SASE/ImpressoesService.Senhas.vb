' Builds the tables and per-category figures for the canteen ticket ("senha") reports.
' PreencheTabelaSAS03 lists daily cost and meals served. PreencheTabelaSAS08 works on a deep copy
' of one day's senhas and splits them into students and other user types. Student rows go through
' InsereSenhasAlunosDT, one row per education level and escalão in a fixed order. The private
' helpers reduce a filtered set of senhas to a highest price and meal total, or group counts by
' price, for callers that supply the filters and target collections.
Imports TalroZo.GLOBAL_.UtilService
Imports InovarDal
Imports InovarDal.DALMISI
Imports MilaLia.Avaliacoes
Imports TalroZo.SASE
Imports TalroZo.DALDTOsSASE
Imports InovarReporting
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_

Namespace SASE
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Filters the senhas by Nome_Escalao, then stores the highest Preco_Senha and the summed
    ''' Refeicoes_Marcadas under tipoutente. Dictionary.Add throws if tipoutente is already a key,
    ''' so each tipoutente may be written only once per dictionary.
    ''' </summary>
    Private Sub Retira_PrecoSenha_E_NRefeicoes_LSenhas(escaloes As List(Of String), Lsenhas As List(Of DTORefeitorioSenha), ByRef dEscaloesValores As Dictionary(Of String, List(Of Double)), tipoutente As String)
        'Obter lista de senhas por escalão
        'Ir buscar Maior preço e nº de refeições
        'Adicionar resultados a dEscaloesValores

        'Obter lista de senhas por escalão
        Dim lSenhasxEscalao As List(Of DTORefeitorioSenha) = Lsenhas.FindAll(Function(x) escaloes.Any(Function(y) y = x.Nome_Escalao)).ToList()

        ' With no matching senhas nothing is added, so callers must not assume tipoutente is
        ' present afterwards.
        If lSenhasxEscalao.Count = 0 Then
            Exit Sub
        End If

        'Ir buscar Maior preço e nº de refeições
        Dim PrecoSenha As Double = lSenhasxEscalao.Select(Function(x) x.Preco_Senha).Max()
        ' The Integer total is widened to Double when stored next to the price in the List(Of
        ' Double).
        Dim n_refeicoes As Integer = lSenhasxEscalao.Select(Function(x) x.Refeicoes_Marcadas).Sum()
        'Adicionar resultados a dEscaloesValores
        dEscaloesValores.Add(tipoutente, {PrecoSenha, n_refeicoes}.ToList())

    End Sub

    ''' <summary>
    ''' Keys of DictEscalaoPreco are "escalão#price" and values are counts. Counts of the listed
    ''' escalões are summed per distinct price, and one row (NomeEscalao, count, price) is added for
    ''' each price. Example: "A#2"→3 and "B#2"→2 with ListaEscaloes {A, B} give one row
    ''' (NomeEscalao, 5, 2).
    ''' </summary>
    Private Sub Preenche_Escalao_Preco_Senhas(DTEscaloes As DataTable, NomeEscalao As String, ListaEscaloes As List(Of String), DictEscalaoPreco As Dictionary(Of String, Integer))
        Dim PrecoMaiorSenhaXEscalao As New Dictionary(Of Double, Integer)

        'Obter o maior preço de senhas por escalão [somando para o mesmo preço número de senhas compradas]
        For Each item In DictEscalaoPreco.Keys

            ' Index 0 is the escalão name and index 1 the price text, so every key must contain a
            ' "#".
            Dim nomedoescalao As String() = Split(item, "#")

            If Not ListaEscaloes.Contains(nomedoescalao(0)) Then
                Continue For
            End If

            ' The price is only parsed after the escalão check, so keys of unlisted escalões are
            ' never converted.
            Dim preco As Double = CDbl(nomedoescalao(1))

            'Ignorar valores nulos...
            If DictEscalaoPreco(item) = 0 Then
                Continue For
            End If

            ' Grouping is by price alone, so different escalões with the same price merge into one
            ' row.
            If Not PrecoMaiorSenhaXEscalao.ContainsKey(preco) Then
                PrecoMaiorSenhaXEscalao.Add(preco, DictEscalaoPreco(item))
            Else
                PrecoMaiorSenhaXEscalao(preco) += DictEscalaoPreco(item)
            End If
        Next
        'trabalhar para 2 linhas [4 para POPH] [N.Senhas] [PrecoSenhas]
        For Each senhaxprecoitem In PrecoMaiorSenhaXEscalao.Keys
            ' Rows come out in the dictionary's key order, which follows the order in which prices
            ' were first seen.
            DTEscaloes.Rows.Add(NomeEscalao, PrecoMaiorSenhaXEscalao(senhaxprecoitem), senhaxprecoitem)
        Next

    End Sub

    ''' <summary>
    ''' Same reduction as Retira_PrecoSenha_E_NRefeicoes_LSenhas, but it filters on Tipo_Registo
    ''' instead of the escalão name. The same single-write rule for tipoutente applies.
    ''' </summary>
    Private Sub Retira_PrecoSenha_E_NRefeicoes_LSenhas_OutrosUtentes(tiposregisto As List(Of String), Lsenhas As List(Of DTORefeitorioSenha), ByRef dEscaloesValores As Dictionary(Of String, List(Of Double)), tipoutente As String)
        'Obter lista de senhas por escalão
        'Ir buscar Maior preço e nº de refeições
        'Adicionar resultados a dEscaloesValores

        'Obter lista de senhas por escalão
        Dim lSenhasxEscalao As List(Of DTORefeitorioSenha) = Lsenhas.FindAll(Function(x) tiposregisto.Any(Function(y) y = x.Tipo_Registo)).ToList()

        If lSenhasxEscalao.Count = 0 Then
            Exit Sub
        End If

        'Ir buscar Maior preço e nº de refeições
        Dim PrecoSenha As Double = lSenhasxEscalao.Select(Function(x) x.Preco_Senha).Max()
        Dim n_refeicoes As Integer = lSenhasxEscalao.Select(Function(x) x.Refeicoes_Marcadas).Sum()
        'Adicionar resultados a dEscaloesValores
        dEscaloesValores.Add(tipoutente, {PrecoSenha, n_refeicoes}.ToList())

    End Sub

    ''' <summary>
    ''' Adds one row per entry of Refeitorio_Dias, in that order, with no aggregation.
    ''' </summary>
    Public Function PreencheTabelaSAS03(dtoref As DTORefeitorio) As DataTable
        Dim util As New GLOBAL_.UtilService
        Dim table As New DataTable
        table.Columns.Add("NomeDia", GetType(String))
        table.Columns.Add("Dia", GetType(String))
        table.Columns.Add("CustoTotal", GetType(Double))
        table.Columns.Add("Servidas", GetType(Integer))
        table.Columns.Add("CustoMedio", GetType(Double))
        table.AcceptChanges()
        For Each dia In dtoref.Refeitorio_Dias
            ' Data_Refeicao is a string, so it is turned into a date to find the weekday name.
            Dim NomeDia As String = util.DaDiaSemana(GLOBAL_.UtilService.CDateMinha(dia.Data_Refeicao).Date, True)
            ' The Dia column joins the first two characters of Data_Refeicao with the weekday
            ' name, e.g. "05 - " followed by the name.
            table.Rows.Add(NomeDia, Mid(dia.Data_Refeicao, 1, 2) + " - " + NomeDia, dia.Custo_Total, dia.Numero_Refeicoes, dia.Custo_Medio)
        Next
        Return table
    End Function

    Public Function PreencheTabelaSAS08(refeitoriodia As DTORefeitorioDia, AnoLetivo As Integer) As DataTable
        Dim util As New GLOBAL_.UtilService
        Dim dtsaidasenhas As New DataTable
        dtsaidasenhas.Columns.Add("Tipo", GetType(String))
        dtsaidasenhas.Columns.Add("Escalao", GetType(String))
        dtsaidasenhas.Columns.Add("Ciclo", GetType(String))
        dtsaidasenhas.Columns.Add("NumRefeicoes", GetType(Integer))
        dtsaidasenhas.Columns.Add("PrecoUnitario", GetType(Double))
        dtsaidasenhas.Columns.Add("Total", GetType(Double))
        dtsaidasenhas.AcceptChanges()

        ' Deep-cloning lets the escalão renames below change only this local copy, not the
        ' caller's Refeitorio_Senhas.
        Dim lsenhas As List(Of DTORefeitorioSenha) = refeitoriodia.Refeitorio_Senhas.DeepClone()

        'Inovar+ 32621 Aplicar nomde de Escalões S/D e POPHS 
        If AnoLetivo >= 2017 Then
            ' Only "C" and "POPHC" are renamed. Both checks run on each senha, but a renamed value
            ' can no longer match the second one.
            For Each senha In lsenhas.Where((Function(x) {"C", "POPHC"}.Contains(x.Nome_Escalao)))
                If senha.Nome_Escalao = "C" Then
                    senha.Nome_Escalao = "S/D"
                End If
                If senha.Nome_Escalao = "POPHC" Then
                    senha.Nome_Escalao = "POPHS"
                End If
            Next
        End If

        'Tratar Alunos..
        Dim lsenhasAlunos As List(Of DTORefeitorioSenha) = lsenhas.FindAll(Function(x) x.Tipo_Registo = "A")

        ' Level 0 is skipped in the loop below because those students are reported under "Outros
        ' Alunos" instead.
        Dim niveisdeensino As List(Of Integer) = lsenhasAlunos.Select(Function(x) x.FK_NivelEnsino).Distinct().ToList()

        'Para cada nivel de ensino
        'Para ordem escaloes ...

        Dim NiveisdeEnsinoSubSonic As NivelEnsinoCollection = New NivelEnsinoCollection().Load()

        For Each niveldeensino In niveisdeensino
            If niveldeensino = 0 Then
                Continue For
            End If

            ' First throws if the level id is missing from the loaded NivelEnsino collection, so
            ' every non-zero FK_NivelEnsino must exist there.
            Dim niveldeensinodt As DALMISI.NivelEnsino = NiveisdeEnsinoSubSonic.Where(Function(x) x.NivelEnsino_Id = niveldeensino).First()
            InsereSenhasAlunosDT(lsenhasAlunos, niveldeensino, niveldeensinodt.Designacao, dtsaidasenhas, AnoLetivo)
        Next

        'Tratar outr
        Dim lsenhasoutrainfo As List(Of DTORefeitorioSenha) = lsenhas.FindAll(Function(x) x.Tipo_Registo = "OAL" Or (x.Tipo_Registo = "A" And x.FK_NivelEnsino = 0))
        ' A zero placeholder row keeps the "Outros Alunos" line present even when no such senhas
        ' exist. When they do exist, each senha gets its own row rather than a summed one.
        If Not lsenhasoutrainfo Is Nothing AndAlso lsenhasoutrainfo.Count > 0 Then
            For Each senha In lsenhasoutrainfo
                dtsaidasenhas.Rows.Add("Outros Alunos", "", "", senha.Refeicoes_Marcadas, senha.Preco_Senha, senha.Refeicoes_Marcadas * senha.Preco_Senha)
            Next
        Else
            dtsaidasenhas.Rows.Add("Outros Alunos", "", "", 0, 0, 0)
        End If

        'Tratar Professores
        Dim lsenhasprofessoresinfo As DTORefeitorioSenha = lsenhas.Find(Function(x) x.Tipo_Registo = "P")
        ' Find returns only the first "P" senha, so any further "P" entries are ignored. The zero
        ' row keeps the category in the table.
        If Not lsenhasprofessoresinfo Is Nothing Then
            dtsaidasenhas.Rows.Add("Professores", "", "", lsenhasprofessoresinfo.Refeicoes_Marcadas, lsenhasprofessoresinfo.Preco_Senha, lsenhasprofessoresinfo.Refeicoes_Marcadas * lsenhasprofessoresinfo.Preco_Senha)
        Else
            dtsaidasenhas.Rows.Add("Professores", "", "", 0, 0, 0)
        End If

        'Tratar Funcionários
        Dim lsenhasfuncionariosinfo As DTORefeitorioSenha = lsenhas.Find(Function(x) x.Tipo_Registo = "F")
        ' As with teachers, only the first "F" senha is reported.
        If Not lsenhasfuncionariosinfo Is Nothing Then
            dtsaidasenhas.Rows.Add("Funcionários", "", "", lsenhasfuncionariosinfo.Refeicoes_Marcadas, lsenhasfuncionariosinfo.Preco_Senha, lsenhasfuncionariosinfo.Refeicoes_Marcadas * lsenhasfuncionariosinfo.Preco_Senha)
        Else
            dtsaidasenhas.Rows.Add("Funcionários", "", "", 0, 0, 0)
        End If

        'Tratar Outros
        Dim lsenhasoutrasinfo As DTORefeitorioSenha = lsenhas.Find(Function(x) x.Tipo_Registo = "OUT")
        ' Only the first "OUT" senha is reported. The final row order is students, "Outros
        ' Alunos", "Professores", "Funcionários", "Outros".
        If Not lsenhasoutrasinfo Is Nothing Then
            dtsaidasenhas.Rows.Add("Outros", "", "", lsenhasoutrasinfo.Refeicoes_Marcadas, lsenhasoutrasinfo.Preco_Senha, lsenhasoutrasinfo.Refeicoes_Marcadas * lsenhasoutrasinfo.Preco_Senha)
        Else
            dtsaidasenhas.Rows.Add("Outros", "", "", 0, 0, 0)
        End If

        Return dtsaidasenhas

    End Function

    ''' <summary>
    ''' Adds the rows for one education level, labelled with descricao in the Ciclo column.
    ''' </summary>
    Private Sub InsereSenhasAlunosDT(lsenhas As List(Of DTORefeitorioSenha), nivelensino As Integer, descricao As String, ByRef dt As DataTable, AnoLetivo As Integer)
        Dim lsenhasdonivelensino As List(Of DTORefeitorioSenha) = lsenhas.FindAll(Function(x) x.FK_NivelEnsino = nivelensino)
        ' This fixed list sets the row order. Senhas whose escalão is not in it are left out of
        ' the student rows.
        For Each escalao In {"S/D", "A", "B", "POPHA", "POPHB", "POPHS", "NEEA", "NEEB"}.ToList()
            Dim Lsenhasdoescalao As List(Of DTORefeitorioSenha) = lsenhasdonivelensino.Where(Function(x) x.Nome_Escalao = escalao).ToList()

            If Lsenhasdoescalao Is Nothing OrElse Lsenhasdoescalao.Count = 0 Then
                Continue For
            End If
            Dim n_refeicoes As Integer = Lsenhasdoescalao.Select(Function(x) x.Refeicoes_Marcadas).Sum()
            ' The total uses the summed meals times the highest price, not per-senha prices.
            ' Example: 3 meals at 1.5 plus 2 at 2 give 5 meals, price 2 and total 10.
            Dim PrecoSenha As Double = Lsenhasdoescalao.Select(Function(x) x.Preco_Senha).Max()
            If escalao.Contains("POPH") Then
                ' POPH escalões are shown under the name returned by EscaloesService for the
                ' school year. The others keep their own name.
                Dim escalaoconvertido As String = (New EscaloesService()).GetConversionTipoEscalaoPOPH(AnoLetivo, escalao)
                dt.Rows.Add("ALUNOS", escalaoconvertido, descricao, n_refeicoes, PrecoSenha, Arredonda(n_refeicoes * PrecoSenha, 2))
            Else
                dt.Rows.Add("ALUNOS", escalao, descricao, n_refeicoes, PrecoSenha, Arredonda(n_refeicoes * PrecoSenha, 2))
            End If
        Next
    End Sub

End Class

End Namespace
