' Builds the monthly school-canteen figures for an export, producing one DTOCantinaEscola per
' school grouping that has a Refeicao record for the requested civil year and month.
' GetMISI_Refeitorio loads every grouping and reads each one's meal days and the meal tickets
' (RefeicaoSenha) of those days. It averages staff meals and cost, then sums marked and served
' meals into nine rows, index 0 to 8, each split into categories 0, 1 and 2 by filters on
' education level, registration type and escalao name. Pupil counts, the light-meal list, an
' export code and food supplements come from other MISIService and RefeitorioService methods.
' anoLectivo selects which filters apply from 2014 on, while anoEconomico selects the month record
' and, from 2018, an extra name rule.
Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports MilaLia.Core.Extensions.Collections

Namespace SASE

Partial Public Class MISIService


    ''' <summary>
    ''' Groupings without a Refeicao for anoEconomico and mes are left out, so the result can be
    ''' shorter than the grouping list or even empty. IDEscola is used only for the supplement
    ''' query; the grouping list itself is not filtered by it. anoLectivo drives the pupil counts,
    ''' supplements, light meals and the 2014 filter rules.
    ''' </summary>
    Public Function GetMISI_Refeitorio(IDEscola As Integer, mes As Integer, anoEconomico As Integer, anoLectivo As Integer, ByVal EscolaUsaGalmelioAlunos As Boolean, ByVal EscolaUsaGalmelioProfissional As Boolean) As List(Of DTOCantinaEscola)

        Dim listaCantina As New List(Of DTOCantinaEscola)
        Dim refetorioService As New RefeitorioService


        ' Loads every EscolasAgrupamento row without a filter; each one is processed independently
        ' and yields at most one entry in the result.
        Dim ListAgrupamentos = (New DALIDENT.EscolasAgrupamentoCollection()).Load()

        ' Fetched once before the loop, so every grouping's output receives the same supplement
        ' list built from it further down.
        Dim Dados = refetorioService.GetSuplementosAlimentares(IDEscola, anoLectivo, mes)

        For Each ag In ListAgrupamentos
            Dim listaLigeira = New List(Of DTORefeicaoDiasFunctionamentoPreco)
            Dim ListaSuplementosAlim = New List(Of DTOSuplementosAlimentares)

            ' Pupil counts per cycle and escalao are passed unchanged into DTORefeicoesEscola at
            ' the end of the iteration.
            Dim listNumeroAlunos = GetListaAlunosPorCicloEscalao(anoLectivo, EscolaUsaGalmelioAlunos, EscolaUsaGalmelioProfissional, ag.Pk_EscolaAgrupamento)
            Dim numeroMultas As Integer = 0
            Dim totalFucionarios As Integer = 0
            Dim custoMedio As Double = 0
            ' numerosMarcados and numerosServidos are filled in lockstep: every Add to one is
            ' matched by an Add with the same index and category to the other, so both lists keep
            ' the same order and length.
            Dim numerosMarcados As New List(Of DTORefeicao)
            Dim numerosServidos As New List(Of DTORefeicao)
            Dim RefeicaoDias As New List(Of Date)

            ' a query para ir buscar as refeições aqui
            'verificar se existe refeição agendada para este agrupamento
            Dim refeicaoMes As Refeicao = DB.Select().From(Refeicao.Schema).Where(Refeicao.Columns.AnoCivil).IsEqualTo(anoEconomico).And(Refeicao.Columns.Mes).IsEqualTo(mes).And(Refeicao.Columns.Fk_EscolaAgrupamento).IsEqualTo(ag.Pk_EscolaAgrupamento).ExecuteSingle(Of Refeicao)()

            ' ExecuteSingle yields Nothing when no month record exists; the grouping is then
            ' skipped entirely and gets no entry in listaCantina.
            If refeicaoMes Is Nothing Then
                Continue For
            End If


            'numeros das refeições totais
            Dim listaRefeicaoDias = (New RefeicaoDiumCollection()).Where(RefeicaoDium.Columns.Fk_Refeicao, refeicaoMes.Pk_Refeicao).Load().GetList()
            ' Despite its name, this holds the distinct RefeicaoDia primary keys, used to fetch
            ' every ticket row belonging to the month's days in one IN query.
            Dim NumeroCantinas = Lists.Distinct(Of RefeicaoDium, Integer)(listaRefeicaoDias, RefeicaoDium.Columns.Pk_RefeicaoDia)
            ' RefeicaoSenhas holds all tickets of the month for this grouping; every tally in the
            ' index loop below is a filtered sum over this one list.
            Dim RefeicaoSenhas = DB.Select().From(RefeicaoSenha.Schema).Where(RefeicaoSenha.Columns.Fk_RefeicaoDia).In(NumeroCantinas).ExecuteAsCollection(Of RefeicaoSenhaCollection)().GetList()
            Dim listaSenhasNivelEnsino = Lists.Distinct(Of RefeicaoSenha, Integer)(RefeicaoSenhas, RefeicaoSenha.Columns.Fk_NivelEnsino)

            ' The day count reported later is the number of distinct DiaRefeicao dates, which can
            ' be smaller than listaRefeicaoDias.Count when several rows share a date, while the
            ' averages below divide by the row count.
            RefeicaoDias = Lists.Distinct(Of RefeicaoDium, Date)(listaRefeicaoDias, RefeicaoDium.Columns.DiaRefeicao).ToList()
            'numeros das refeições totais
            Dim refeicoesServidas As Integer = 0
            Dim refeicoesSCusto As Double = 0

            ' Accumulates per-row staff meals, per-row average cost and both fine counters; the
            ' fines are reported as a plain monthly total.
            For Each dia In listaRefeicaoDias
                refeicoesServidas += dia.TotalFuncionarios
                refeicoesSCusto += dia.CustoMedio
                numeroMultas += dia.NumeroMultasOutros + dia.NumeroMultasAlunos
            Next
            ' Average staff meals per day row, rounded with Math.Round's default to-even midpoint
            ' rule: 41 over 2 rows gives 20.5, which becomes 20, while 43 over 2 gives 21.5, which
            ' becomes 22. The guards yield 0 for a month with no rows.
            totalFucionarios = If(refeicoesServidas <> 0 AndAlso listaRefeicaoDias.Count <> 0, Math.Round(refeicoesServidas / listaRefeicaoDias.Count), 0)
            ' Mean of the per-row average costs rounded to two decimals: costs 1.50, 1.55 and 1.62
            ' sum to 4.67, divided by 3 gives 1.5566, reported as 1.56.
            custoMedio = If(refeicoesSCusto <> 0 AndAlso listaRefeicaoDias.Count <> 0, Math.Round(refeicoesSCusto / listaRefeicaoDias.Count, 2), 0)
            ' Each index is one output row. Indices 0 to 4 select education levels 1 to 5, index 7
            ' selects levels 14 to 17 and index 8 selects 23, 24, 25 and 27, while 5 and 6 have
            ' their own branches. In the general branch, category 1 is the A/NEE tally, 2 the B
            ' tally and 0 the S or "--" tally.
            For index = 0 To 8

                Dim codAnos = New List(Of Integer)()
                ' lista de escalões por tipo de refeição
                '0-Pré ES CAF 
                '1-Pré ES JI 
                '2-Pré ES AE 
                '3-Pré ES AB 
                '4-1.º ci ES CAF 
                '5-1.º ci ES JI 
                '6-1.º ci ES AE 
                '7-1.º ci ES AB 
                '8-1.º ci ES CAF 
                Select Case index
                    Case 0
                        codAnos.Add(1)
                    Case 1
                        codAnos.Add(2)
                    Case 2
                        codAnos.Add(3)
                    Case 3
                        codAnos.Add(4)
                    Case 4
                        codAnos.Add(5)
                    Case 5
                        ' Indices 5 and 6 both get level 0 only as a marker; their tallies below
                        ' filter by TipoRegisto and by levels 28 to 35, never by codAnos.
                        codAnos.Add(0)
                    Case 6
                        codAnos.Add(0)
                    Case 7
                        codAnos = New List(Of Integer) From {14, 15, 16, 17}
                    Case 8
                        codAnos = New List(Of Integer) From {23, 24, 25, 27}
                End Select

                'Códigos do Sub-Ciclo (no caso do pré-escolar) e do Ciclo (no caso do 1.º Ciclo).
                'Pré-Esc. - Cafetaria																							variação entre 1 e 5 - É igual a 0 devido à Cafetaria considerar as refeições da Creche e Pré-Escolar
                'Pré-Esc. - Jardim de Infância																					1
                'Pré-Esc. - Atividades Educativas																				2
                'Pré-Esc. - Atividades A'Brigo																					3
                '1.º Ciclo - Cafetaria																							variação entre 21 e 4
                '1.º Ciclo - 1.º Ano																							21
                '1.º Ciclo - 2.º Ano																							22
                '1.º Ciclo - 3.º Ano																							23
                '1.º Ciclo - 4.º Ano																							24

                If codAnos.Contains(0) And index = 5 Then
                    Dim NumeroSANCafetaria1 As Integer = 0
                    Dim NumeroSANCantina As Integer = 0
                    ' Index 5 ignores level and escalao: it sums every ticket whose TipoRegisto is
                    ' P or F and writes a single category 0 entry, with no category 1 or 2
                    ' entries.
                    Dim ListaSenhasFilterCafetaria = RefeicaoSenhas.FindAll(Function(x) (x.TipoRegisto = "P" Or x.TipoRegisto = "F"))
                    For Each Senhacafe In ListaSenhasFilterCafetaria
                        NumeroSANCafetaria1 += Senhacafe.RefeicoesMarcadas
                        NumeroSANCantina += Senhacafe.RefeicoesServidas
                    Next
                    'para marcadas
                    numerosMarcados.Add(New DTORefeicao(index, 0, NumeroSANCafetaria1))
                    'para servidas
                    numerosServidos.Add(New DTORefeicao(index, 0, NumeroSANCantina))
                Else
                    If codAnos.Contains(0) And index = 6 Then

                        ' Index 6 category 0 combines tickets of type OUT or OAL with level 28 to
                        ' 35 tickets whose escalao name contains S or "--"; the two sums are added
                        ' together when the entries are written.
                        Dim ListaSenhasNewFilterCafetaria = RefeicaoSenhas.FindAll(Function(x) (x.TipoRegisto = "OUT" Or x.TipoRegisto = "OAL"))
                        Dim NumeroSANCafetaria12 As Integer = 0
                        Dim NumeroSANCantina5 As Integer = 0
                        For Each Senhacafe In ListaSenhasNewFilterCafetaria
                            NumeroSANCafetaria12 += Senhacafe.RefeicoesMarcadas
                            NumeroSANCantina5 += Senhacafe.RefeicoesServidas
                        Next
                        ' Because Contains("NEE") already matches NEEA and NEEB, this filter
                        ' reduces to names containing A or NEE, so a NEEB ticket lands in category
                        ' 1; the B filters exclude the exact name NEEB, so it is not counted again
                        ' in category 2.
                        Dim ListaSenhasNewFilter = RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 28 Or x.Fk_NivelEnsino = 29 Or x.Fk_NivelEnsino = 30 Or x.Fk_NivelEnsino = 31 Or x.Fk_NivelEnsino = 32 Or x.Fk_NivelEnsino = 33 Or x.Fk_NivelEnsino = 34 Or x.Fk_NivelEnsino = 35) And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB")))
                        Dim NumeroSANCafetaria13 As Integer = 0
                        Dim NumeroSANCantina6 As Integer = 0
                        For Each Senhacafe In ListaSenhasNewFilter
                            NumeroSANCafetaria13 += Senhacafe.RefeicoesMarcadas
                            NumeroSANCantina6 += Senhacafe.RefeicoesServidas
                        Next


                        Dim ListaSenhasNewFilterEscola = RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 28 Or x.Fk_NivelEnsino = 29 Or x.Fk_NivelEnsino = 30 Or x.Fk_NivelEnsino = 31 Or x.Fk_NivelEnsino = 32 Or x.Fk_NivelEnsino = 33 Or x.Fk_NivelEnsino = 34 Or x.Fk_NivelEnsino = 35) And (x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB"))
                        Dim NumeroSANCafetaria14 As Integer = 0
                        Dim NumeroSANCantina7 As Integer = 0
                        For Each Senhacafe In ListaSenhasNewFilterEscola
                            NumeroSANCafetaria14 += Senhacafe.RefeicoesMarcadas
                            NumeroSANCantina7 += Senhacafe.RefeicoesServidas
                        Next

                        Dim ListaSenhasNewFilterEscolaComSuplemento = RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 28 Or x.Fk_NivelEnsino = 29 Or x.Fk_NivelEnsino = 30 Or x.Fk_NivelEnsino = 31 Or x.Fk_NivelEnsino = 32 Or x.Fk_NivelEnsino = 33 Or x.Fk_NivelEnsino = 34 Or x.Fk_NivelEnsino = 35) And (x.NomeEscalao.Contains("S") Or x.NomeEscalao.Contains("--")))
                        Dim NumeroSANCafetaria15 As Integer = 0
                        Dim NumeroSANCantina8 As Integer = 0
                        For Each Senhacafe In ListaSenhasNewFilterEscolaComSuplemento
                            NumeroSANCafetaria15 += Senhacafe.RefeicoesMarcadas
                            NumeroSANCantina8 += Senhacafe.RefeicoesServidas
                        Next

                        'para marcadas
                        numerosMarcados.Add(New DTORefeicao(index, 0, NumeroSANCafetaria12 + NumeroSANCafetaria15))
                        'para servidas
                        numerosServidos.Add(New DTORefeicao(index, 0, NumeroSANCantina5 + NumeroSANCantina8))
                        ' Categories 1 and 2 for index 6 are added only when their marked or
                        ' served total is non-zero, so index 6 contributes one, two or three
                        ' entries, while the general branch always adds three.
                        If NumeroSANCafetaria13 <> 0 Or NumeroSANCantina6 <> 0 Then
                            'para servidos
                            numerosMarcados.Add(New DTORefeicao(index, 1, NumeroSANCafetaria13))

                            numerosServidos.Add(New DTORefeicao(index, 1, NumeroSANCantina6))
                        End If
                        If NumeroSANCafetaria14 <> 0 Or NumeroSANCantina7 <> 0 Then
                            'para servidos
                            numerosMarcados.Add(New DTORefeicao(index, 2, NumeroSANCafetaria14))

                            numerosServidos.Add(New DTORefeicao(index, 2, NumeroSANCantina7))
                        End If

                    Else
                        Dim numerosSenhas = New List(Of RefeicaoSenha)
                        ' General branch for indices 0 to 4, 7 and 8: category 1 first takes
                        ' tickets whose level is in codAnos and whose escalao name contains A or
                        ' NEE.
                        numerosSenhas = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB")))
                        '2014/2015 - Alterações        
                        '2015/2016-- Alteração de nomes devido à criação de dois novos nomes de escalão de refeições na exportação para MISI 
                        If anoLectivo >= 2014 Then
                            ' From school year 2014 on, index 3 (codAnos {4}) also takes tickets
                            ' of levels 14 to 17, and index 4 (codAnos {5}) those of levels 23,
                            ' 24, 25 and 27, excluding POPH names; the same tickets also appear
                            ' under indices 7 and 8. With anoLectivo 2015, a level-15 ticket named
                            ' A adds to rows 3 and 7. Indices 0 to 2 are unaffected.
                            If codAnos.Contains(4) Then ' cafetaria

                                numerosSenhas.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 14 Or x.Fk_NivelEnsino = 15 Or x.Fk_NivelEnsino = 16 Or x.Fk_NivelEnsino = 17) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB")))))

                            ElseIf codAnos.Contains(5) Then 'Cantina
                                numerosSenhas.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 23 Or x.Fk_NivelEnsino = 24 Or x.Fk_NivelEnsino = 25 Or x.Fk_NivelEnsino = 27) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB")))))
                            ElseIf codAnos.Contains(14) Then
                                ' For indices 7 and 8 the list is replaced rather than extended,
                                ' so from 2014 the only change is that names containing POPH are
                                ' dropped; before 2014 they are kept.
                                numerosSenhas = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB"))))
                            ElseIf codAnos.Contains(23) Then
                                numerosSenhas = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("A") Or x.NomeEscalao.Contains("NEE") Or x.NomeEscalao.Contains("NEEA") Or x.NomeEscalao.Contains("NEEB"))))
                            End If
                        End If
                        'Calculo para a tabela das Refeições Marcadas e Servidas
                        'para marcadas
                        Dim NumeroSANCafetaria As Integer = 0
                        Dim NumeroSANCantina As Integer = 0
                        For Each Senhas In numerosSenhas
                            NumeroSANCafetaria += Senhas.RefeicoesMarcadas
                            NumeroSANCantina += Senhas.RefeicoesServidas
                        Next

                        ' Suplemento
                        numerosMarcados.Add(New DTORefeicao(index, 1, NumeroSANCafetaria))
                        'para servidas
                        numerosServidos.Add(New DTORefeicao(index, 1, NumeroSANCantina))

                        ' Category 2 mirrors category 1 with names containing B other than exactly
                        ' NEEB, using the same 2014 extensions and POPH exclusions.
                        Dim numerosSenhasLigeira = New List(Of RefeicaoSenha)
                        'Calculo para a tabela das Refeições Ligeiras 
                        numerosSenhasLigeira = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB"))
                        '2014/2015 - Alterações
                        '2015/2016 - Alteração de nome devido à criação de dois novos nomes de escalão de refeições na exportação para MISI 
                        If anoLectivo >= 2014 Then
                            If codAnos.Contains(4) Then ' cafetaria
                                numerosSenhasLigeira.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 14 Or x.Fk_NivelEnsino = 15 Or x.Fk_NivelEnsino = 16 Or x.Fk_NivelEnsino = 17) And (Not x.NomeEscalao.Contains("POPH") And x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB")))
                            ElseIf codAnos.Contains(5) Then 'Cantina
                                numerosSenhasLigeira.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 23 Or x.Fk_NivelEnsino = 24 Or x.Fk_NivelEnsino = 25 Or x.Fk_NivelEnsino = 27) And (Not x.NomeEscalao.Contains("POPH") And x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB")))
                            ElseIf codAnos.Contains(14) Then
                                numerosSenhasLigeira = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB"))
                            ElseIf codAnos.Contains(23) Then
                                numerosSenhasLigeira = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And x.NomeEscalao.Contains("B") And x.NomeEscalao <> "NEEB"))
                            End If
                        End If

                        ' The counters are reused across categories, so they must be reset here;
                        ' otherwise the category 2 totals would include the category 1 sums.
                        NumeroSANCafetaria = 0
                        NumeroSANCantina = 0
                        For Each SenhasLigeira In numerosSenhasLigeira
                            'para marcadas ligeira
                            NumeroSANCafetaria += SenhasLigeira.RefeicoesMarcadas
                            'para servidas ligeira
                            NumeroSANCantina += SenhasLigeira.RefeicoesServidas
                        Next

                        ' Ligeira
                        numerosMarcados.Add(New DTORefeicao(index, 2, NumeroSANCafetaria))
                        'Para servidas
                        numerosServidos.Add(New DTORefeicao(index, 2, NumeroSANCantina))

                        'Calculo para a tabela das Refeições Completas 
                        Dim numerosSenhasCompleta = New List(Of RefeicaoSenha)()
                        ' Category 0 takes names containing S or "--"; the 2014 extensions for
                        ' indices 3 and 4 also accept names ending in C.
                        numerosSenhasCompleta = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (x.NomeEscalao.Contains("S") Or x.NomeEscalao.Contains("--")))
                        '2014/2015 - Alterações       
                        '2015/2016-- Alteração de nomes devido à criação de dois novos nomes de escalão de refeições na exportação para MISI 
                        '2016/2017 -  As duas colunas(ex: Cafetaria: Preco refeição com Suplemento e Preco da refeição normal) tem que ter o mesmo preco(o preço com suplemento)


                        If anoLectivo >= 2014 Then
                            If codAnos.Contains(4) Then 'Cafetaria
                                numerosSenhasCompleta.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 14 Or x.Fk_NivelEnsino = 15 Or x.Fk_NivelEnsino = 16 Or x.Fk_NivelEnsino = 17) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--") OrElse x.NomeEscalao.EndsWith("C")))))
                            ElseIf codAnos.Contains(5) Then 'cantina
                                numerosSenhasCompleta.AddRange(RefeicaoSenhas.FindAll(Function(x) (x.Fk_NivelEnsino = 23 Or x.Fk_NivelEnsino = 24 Or x.Fk_NivelEnsino = 25 Or x.Fk_NivelEnsino = 27) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--") OrElse x.NomeEscalao.EndsWith("C")))))
                            ElseIf codAnos.Contains(14) OrElse codAnos.Contains(15) OrElse codAnos.Contains(16) OrElse codAnos.Contains(17) Then
                                ' For index 7, and likewise index 8 below, the ending-in-C rule is
                                ' keyed on anoEconomico rather than anoLectivo: a civil year of
                                ' 2018 or later accepts such names, earlier years do not, and POPH
                                ' names are dropped either way.
                                If anoEconomico >= 2018 Then
                                    numerosSenhasCompleta = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--") OrElse x.NomeEscalao.EndsWith("C"))))
                                Else
                                    numerosSenhasCompleta = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--"))))
                                End If
                            ElseIf codAnos.Contains(23) OrElse codAnos.Contains(24) OrElse codAnos.Contains(25) OrElse codAnos.Contains(27) Then
                                If anoEconomico >= 2018 Then
                                    numerosSenhasCompleta = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--") OrElse x.NomeEscalao.EndsWith("C"))))
                                Else
                                    numerosSenhasCompleta = RefeicaoSenhas.FindAll(Function(x) codAnos.Contains(x.Fk_NivelEnsino) And (Not x.NomeEscalao.Contains("POPH") And (x.NomeEscalao.Contains("S") OrElse x.NomeEscalao.Contains("--"))))
                                End If
                            End If
                        End If
                        ' Reset again before the category 0 sum, so every general-branch index
                        ' writes its entries in the order 1, 2, 0.
                        NumeroSANCafetaria = 0
                        NumeroSANCantina = 0
                        For Each Senhas In numerosSenhasCompleta
                            NumeroSANCafetaria += Senhas.RefeicoesMarcadas
                            NumeroSANCantina += Senhas.RefeicoesServidas
                        Next
                        'Completo
                        numerosMarcados.Add(New DTORefeicao(index, 0, NumeroSANCafetaria))
                        'para servidas
                        numerosServidos.Add(New DTORefeicao(index, 0, NumeroSANCantina))
                    End If
                End If

            Next

            ' lista de preços tabela PRECOS da Refeição Ligeira

            listaLigeira = GetRefeicoesLigeiras(ag.Pk_EscolaAgrupamento, anoLectivo, mes)

            'preco para o suplemento
            Dim codigo = GetCodigoEscolasMISIExportacao(ag.CodigoEscolaMISI, 20, ag.Pk_EscolaAgrupamento, anoEconomico, mes)


            ' Flattens every list in Dados and keeps supplements with a non-zero pupil total; the
            ' query is deferred and re-evaluated for each grouping over the same data.
            Dim filtro = Dados.Values.SelectMany(Function(x) x).Where(Function(c) c.Tortal_Alunos <> 0)

            For Each supl As DTOSuplementosAlimentares In filtro

                ' Repeats the test already applied by the Where, so every item reaching this point
                ' is added.
                If supl.Tortal_Alunos <> 0 Then
                    ListaSuplementosAlim.Add(supl)
                End If

            Next


            ' Bundles the paired marked and served lists, pupil counts, the monthly fine total,
            ' the light-meal list and the supplements for this grouping.
            Dim refeicoesDtoEscola As New DTORefeicoesEscola(numerosMarcados, listNumeroAlunos, numerosServidos, numeroMultas, listaLigeira, ListaSuplementosAlim)
            ' refeicaoMes is never Nothing here because of the Continue For above, so the canteen
            ' type always comes from its Fk_TipoCantina.
            Dim i As Integer = If(refeicaoMes IsNot Nothing, refeicaoMes.Fk_TipoCantina, 1)
            Dim tipo = New TipoCantina(i)

            ' The days reported are the distinct dates counted earlier; totalFucionarios and
            ' custoMedio are the rounded per-row averages.
            listaCantina.Add(New DTOCantinaEscola(codigo, tipo.Tipo, RefeicaoDias.Count, totalFucionarios, custoMedio, refeicoesDtoEscola))

        Next

        ' Holds one entry per grouping that had a month record, in the order the groupings were
        ' loaded; it is empty when none had one.
        Return listaCantina

    End Function

End Class
End Namespace
