' Turns payroll data into the text rows of a remuneration report, using one small helper per
' section of that report. Most helpers gather rows in their own Linhas list, which the Add methods
' fill one call at a time. The reason helper decides why pay fell below what was due: each absence
' letter adds a reason, and GarantirMotivo adds a fallback "Outro" only when no reason was added
' yet. The supplements helper sorts each item by its economic classification code. The base pay
' helper stores dated pay lines and picks the current one by index or by position, using a fixed
' fallback table when needed.
Imports InovarDal
Imports MilaLia.Core
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.GLOBAL_
Imports i9.relatorios.consulta
Imports TalroZo.SIOEService.EstadoCivil
Imports System.ServiceModel
Imports TalroZo.SIOEService.ManterAlunoHelper
Imports TalroZo.SIOEService.FaltasHelper
Imports System.Web

Partial Public Class SIOEService


    Partial Public Class MotivoRemuneracaPagaInferiorDevidaHelper

        ''' <summary>
        ''' A blank letter adds nothing. The sets are checked in order: accident, then illness, then
        ''' parenthood. A letter found in more than one set takes the first match. Any other
        ''' non-blank letter is still recorded, as "Outro".
        ''' </summary>
        Public Sub AddMotivoRemuneracaoPagaInferiorDevida(nif As String, siglaNacionalidade As String, letraFalta As String)
            If String.IsNullOrWhiteSpace(letraFalta) Then
                Return
            End If

            Dim motivo As String = "Outro"

            If Letras_AcidentesTrabalho.Contains(letraFalta) Then
                motivo = "Acidente de trabalho"
            ElseIf Letras_Doenca.Contains(letraFalta) Then
                motivo = "Doença"
            ElseIf Letras_Parentalidade.Contains(letraFalta) Then
                motivo = "Parentalidade"
            End If

            AddMotivo(nif, siglaNacionalidade, motivo)
        End Sub

        ''' <summary>
        ''' Call this after the per-letter reasons have been added, because it gives up as soon as
        ''' Linhas holds any row. A missing amount counts as 0, so two null amounts compare equal
        ''' and add nothing. Both values go through UtilService.Arredonda with 2 before the
        ''' comparison, and only a paid amount below the due amount adds the "Outro" row.
        ''' </summary>
        Public Sub GarantirMotivo(nif As String, siglaNacionalidade As String, remuneracaoBaseEfetivamentePaga As Double?, remuneracaoBaseDevida As Double?)
            If Linhas.Any() Then
                Return
            End If

            If UtilService.Arredonda(remuneracaoBaseEfetivamentePaga.GetValueOrDefault(0), 2) >= UtilService.Arredonda(remuneracaoBaseDevida.GetValueOrDefault(0), 2) Then
                Return
            End If

            AddMotivo(nif, siglaNacionalidade, "Outro")
        End Sub

        ''' <summary>
        ''' Every reason row ends up here, so each row is tied to the worker's NIF and nationality
        ''' code.
        ''' </summary>
        Private Sub AddMotivo(nif As String, siglaNacionalidade As String, motivo As String)
            Linhas.Add(New RemuneracoesHorasModel.MotivoRemuneracaPagaInferiorDevidaModel() With {
                        .NIF = nif,
                        .SiglaNacionalidade = siglaNacionalidade,
                        .Motivo = motivo
                    })
        End Sub

    End Class

    Public Class TrabalhoSuplementarHelper

        Public Property RemuneracoesHorasExtraordinarias As Double?
        Public Property NumeroHorasExtraordinarias As Double?

        ''' <summary>
        ''' Zero becomes Nothing, which leaves the column empty. A negative value is clamped to 0
        ''' and is still shown. For example, -5 gives 0, 0 gives Nothing, and 12.5 stays 12.5.
        ''' </summary>
        Public Shared Function ValorColuna(valor As Double) As Double?
            If valor = 0 Then
                Return Nothing
            Else
                Return Math.Max(valor, 0)
            End If
        End Function

        ''' <summary>
        ''' A missing amount yields an empty string. Otherwise the "N2" format writes two decimals
        ''' with group separators, following the current culture.
        ''' </summary>
        Public Function GetRemuneracoesHorasExtraordinarias() As String
            If Not RemuneracoesHorasExtraordinarias.HasValue Then
                Return ""
            End If

            Return RemuneracoesHorasExtraordinarias.Value.ToString("N2")
        End Function

        ''' <summary>
        ''' Same pattern as the amount getter, but the "N1" format gives a single decimal for the
        ''' hours.
        ''' </summary>
        Public Function GetNumeroHorasExtraordinarias() As String
            If Not NumeroHorasExtraordinarias.HasValue Then
                Return ""
            End If

            Return NumeroHorasExtraordinarias.Value.ToString("N1")
        End Function


        ''' <summary>
        ''' This list is shared, so changes made through it affect every caller.
        ''' </summary>
        Public Shared Property ClassificacoesEconomicasHorasExtraordinarias As List(Of String) = New List(Of String) From {"010202 A000", "010202 B000"}

    End Class

    Public Class SuplementosOutrosAbonosHelper
        Public Shared SubsidioRefeicao As String = "010113 A0A0"
        ''' <summary>
        ''' Codes checked in AddSuplementoOutrosAbonos; a match gives a meal-allowance row that is
        ''' marked as regular.
        ''' </summary>
        Private Shared CE_SubsidioRefeicao As List(Of String) = New List(Of String) From {"010113 A0A0", "010113 A0B0", "010113 A0B9", "010113 D0B0", "010113 A0A0", "010113 A0A9", "010113 D0A0", "010113 D0A9", "010113 D0B0", "010113 D0B9"}
        Private Shared CE_SuplementosEPremios As List(Of String) = New List(Of String) From {"010112 A0A0"}
        Private Shared CE_AjudasCusto As List(Of String) = New List(Of String) From {"010204 A0A1"}
        Private Shared CE_ApoioExtraordinarioDeslocacao As List(Of String) = New List(Of String) From {"010112 A0AD"}
        Private Shared CE_SubsidioTrabalhoNoturno As List(Of String) = New List(Of String) From {"010210 B000", "010210 B000", "010210 B009"}
        Private Shared CE_IndeminizacoesCessaoFuncoes As List(Of String) = New List(Of String) From {"010212 A0A0"}
        Private Shared CE_BolsasEstagiarios As List(Of String) = New List(Of String) From {"040802 A0F0"}
        Private Shared CE_AcrescimoRemuneratorioOrientadoresCooperantes As List(Of String) = New List(Of String) From {"010112 A0OC"}

        ''' <summary>
        ''' Every code that is valid but not handled by an earlier branch ends up here, as a
        ''' non-regular "Outros" row.
        ''' </summary>
        Private Shared CE_OutrosAbonosNumerarioOuEspecie As List(Of String) = New List(Of String) From {
        "010214 A0A1", "010214 A0A2", "010214 A009", "010214 B000", "010214 B009",
        "010112 A0R0", "010112 A0R9",
        "010212 A0B0", "010212 A0B9",
        "010213 PDB0", "010213 PDB9",
        "010214 B000", "010214 B009",
        "010212 A0A0", "010212 A0A9",
        "010213 PD00", "010213 PD09",
        "010214 A0A1", "010214 A009", "010214 A0A2",
        "010212 B0A0", "010212 B0A9",
        "010212 B0B0", "010212 B0B9",
        "010212 A0CA", "010212 A0CB",
        "010211 A0A0", "010211 A0A9",
        "010211 A0B0", "010211 A0B9",
        "010214 A0A0", "010214 A0A9",
        "010214 A0B0", "010214 A0B9",
        "010212 A0D9",
        "010212 A0E9",
        "010202 A009", "010202 B009",
        "010303 A0B0", "010303 A0B9",
        "010303 B000", "010303 B009",
        "010304 B000", "010304 B009",
        "010303 A000", "010303 A009",
        "010303 A0A0", "010303 A0A9",
        "010304 A000", "010304 A009",
                "010114 D0B0", "010114 SNAB", "010114 SNB0", "010114 SNB9", "010114 SNBB", "010114 SNDB", "010114 SNH9", "010114 SNA0", "010114 SNA9", "010114 SNAA", "010114 SNBA", "010114 SNDA", "010114 SNG9",
                "010114 D0B0", "010114 SFAB", "010114 SFB0", "010114 SFB9", "010114 SFBB", "010114 SFDB", "010114 SFH9", "010114 SFA0", "010114 SFA9", "010114 SFAA", "010114 SFBA", "010114 SFDA", "010114 SFG9",
                "010310 D0B9", "010310 DOB9", "010310 D0A9", "010310 DOA9", "010310 P0B9", "010310 P0A9"
        }

        'Outros abonos em numerario ou especie: Meses retroativos (código específico para indicar que se refere a meses retroativos) 
        Private Shared CE_OutrosAbonosNumerarioOuEspecie_MesesRetroativos As List(Of String) = New List(Of String) From {
        "010103 B0B0", "010103 B0B9", "010103 C0B0", "010103 B0A0", "010103 B0A9", "010103 B0AP", "010103 B0AR", "010103 B0P9", "010103 B0R9",
        "010104 B0B0", "010104 B0B9", "010104 C0B0", "010104 B0A0", "010104 B0A9", "010104 B0AP", "010104 B0AR", "010104 B0P9", "010104 B0R9",
        "010105 B0B0", "010105 B0B9", "010105 B0A0", "010105 B0A9", "010105 B0AP", "010105 B0P9",
        "010106 B0B0", "010106 B0B9", "010106 B0A0", "010106 B0A9", "010106 B0AP", "010106 B0P9"}

        ''' <summary>
        ''' Holds one row for each accepted call to AddSuplementoOutrosAbonos, kept in the order the
        ''' calls were made.
        ''' </summary>
        Public Property Linhas As New List(Of RemuneracoesHorasModel.SuplementosOutrosAbonosModel)

        ''' <summary>
        ''' Builds a new list on each call by joining every group. Callers may change the result
        ''' without touching the shared lists.
        ''' </summary>
        Public Shared Function GetClassificacoesEconomicasValidas() As List(Of String)
            Dim result As New List(Of String)
            result.AddRange(CE_SubsidioRefeicao)
            result.AddRange(CE_SuplementosEPremios)
            result.AddRange(CE_AjudasCusto)
            result.AddRange(CE_ApoioExtraordinarioDeslocacao)
            result.AddRange(CE_SubsidioTrabalhoNoturno)
            result.AddRange(CE_IndeminizacoesCessaoFuncoes)
            result.AddRange(CE_BolsasEstagiarios)
            result.AddRange(CE_AcrescimoRemuneratorioOrientadoresCooperantes)
            result.AddRange(CE_OutrosAbonosNumerarioOuEspecie)
            result.AddRange(CE_OutrosAbonosNumerarioOuEspecie_MesesRetroativos)
            Return result
        End Function

        ''' <summary>
        ''' RemoveAll drops every occurrence of each retroactive code. This works on the fresh copy
        ''' from GetClassificacoesEconomicasValidas, so the shared lists stay unchanged.
        ''' </summary>
        Public Shared Function GetClassificacoesEconomicasValidasSemRetroativos() As List(Of String)
            Dim result As List(Of String) = GetClassificacoesEconomicasValidas()
            result.RemoveAll(Function(x) CE_OutrosAbonosNumerarioOuEspecie_MesesRetroativos.Contains(x))
            Return result
        End Function

        ''' <summary>
        ''' A code outside the valid set, including Nothing, is ignored. The ElseIf chain sets both
        ''' the type and whether the item is regular. Only the supplements-and-prizes group and the
        ''' meal-allowance group keep "Sim". For example, "010204 A0A1" gives "Ajudas de custo" with
        ''' "Não".
        ''' </summary>
        Public Sub AddSuplementoOutrosAbonos(codCargo As Integer, nif As String, siglaNacionalidade As String, classificacaoEconomica As String, valor As Double?)
            If Not GetClassificacoesEconomicasValidas().Contains(classificacaoEconomica) Then
                Return
            End If

            Dim caraterRegular As String = "Sim"
            Dim tipoSuplementoAbono As String = ""

            ' Here the type depends on the post code, not on the classification code. The three
            ' post lists share no values, so at most one assignment applies. A post in none of
            ' them leaves the type blank, and then no row is added. For example, "010112 A0A0"
            ' with post 500 is dropped.
            If CE_SuplementosEPremios.Contains(classificacaoEconomica) Then
                Dim codCargos_Diretor = New List(Of Integer) From {101, 108, 110, 202, 210, 211, 213, 304, 305}
                Dim codCargos_Coordenador = New List(Of Integer) From {107, 109, 201, 203, 205, 209, 212, 215, 302, 402, 502, 504, 603}
                Dim codCargos_Subdiretor = New List(Of Integer) From {102, 103, 104}

                If codCargos_Diretor.Contains(codCargo) Then
                    tipoSuplementoAbono = "Suplemento do cargo de Diretor (Escolas)"
                End If
                If codCargos_Coordenador.Contains(codCargo) Then
                    tipoSuplementoAbono = "Suplemento do cargo de Coordenador (Escolas)"
                End If
                If codCargos_Subdiretor.Contains(codCargo) Then
                    tipoSuplementoAbono = "Suplemento do cargo/função de Subdiretor/Adjunto (Escolas)"
                End If

            ElseIf CE_SubsidioRefeicao.Contains(classificacaoEconomica) Then
                tipoSuplementoAbono = "Subsídio de refeição"
            ElseIf CE_AjudasCusto.Contains(classificacaoEconomica) Then
                tipoSuplementoAbono = "Ajudas de custo"
                caraterRegular = "Não"
            ElseIf CE_ApoioExtraordinarioDeslocacao.Contains(classificacaoEconomica) Then
                tipoSuplementoAbono = "Subsídio de quilometragem"
                caraterRegular = "Não"
            ElseIf CE_SubsidioTrabalhoNoturno.Contains(classificacaoEconomica) Then
                tipoSuplementoAbono = "Trabalho noturno"
                caraterRegular = "Não"
            ElseIf CE_OutrosAbonosNumerarioOuEspecie.Contains(classificacaoEconomica) OrElse CE_OutrosAbonosNumerarioOuEspecie_MesesRetroativos.Contains(classificacaoEconomica) OrElse CE_BolsasEstagiarios.Contains(classificacaoEconomica) OrElse CE_AcrescimoRemuneratorioOrientadoresCooperantes.Contains(classificacaoEconomica) Then
                tipoSuplementoAbono = "Outros"
                caraterRegular = "Não"
            End If

            ' This catches the supplements case where the post code did not match any list.
            If String.IsNullOrWhiteSpace(tipoSuplementoAbono) Then
                Return
            End If

            ' The amount is written with a plain ToString(), with no fixed decimals, unlike the
            ' overtime getters. A null amount gives an empty string.
            Linhas.Add(New RemuneracoesHorasModel.SuplementosOutrosAbonosModel() With {
                       .NIF = nif,
                       .SiglaNacionalidade = siglaNacionalidade,
                       .CaraterRegular = caraterRegular,
                       .ValorSuplementoAbono = If(valor.HasValue, valor.Value.ToString(), ""),
                       .TipoSuplementoAbono = tipoSuplementoAbono
                   })
        End Sub
    End Class

    Partial Public Class RemuneracaoBaseHelper
        ''' <summary>
        ''' Each instance is one base-pay line. The Get methods split its fields into the report
        ''' columns for teachers (docente) and for other staff.
        ''' </summary>
        Public Class RemuneracaoBase
            Public Property PosicaoRemuneratoria As String
            Public Property Escalao As String
            Public Property Indice As Integer
            Public Property Vencimento As Nullable(Of Double)
            Public Property DataAlteracao As Nullable(Of Date)

            Public Sub New()

            End Sub

            Public Sub New(posicaoRemuneratoria As String, escalao As String, indice As Integer, vencimento As Double?, dataAlteracao As Date?)
                Me.PosicaoRemuneratoria = posicaoRemuneratoria
                Me.Escalao = escalao
                Me.Indice = indice
                Me.Vencimento = vencimento
                Me.DataAlteracao = dataAlteracao
            End Sub

            ''' <summary>
            ''' For staff who are not teachers, the pay level column reuses Escalao. For teachers it
            ''' is blank, because for them Escalao fills the GetEscalao column instead.
            ''' </summary>
            Public Function GetNivelRemuneratorio(isDocente As Boolean) As String
                If isDocente Then
                    Return ""
                End If

                Return Escalao
            End Function

            Public Function GetPosicaoRemuneratoria(isDocente As Boolean) As String
                If isDocente Then
                    Return ""
                End If

                Return PosicaoRemuneratoria
            End Function

            Public Function GetEscalao(isDocente As Boolean, idVinculo As Integer) As String
                If Not isDocente Then
                    Return ""
                End If

                Return Escalao
            End Function

            ''' <summary>
            ''' Only teachers get an index, written as its integer text. Everyone else gets an empty
            ''' column.
            ''' </summary>
            Public Function GetIndice(isDocente As Boolean) As String
                If isDocente Then
                    Return Indice.ToString()
                End If

                Return ""
            End Function
        End Class

        Public Property Linhas As List(Of RemuneracaoBase)
        ''' <summary>
        ''' A fixed fallback table, searched by Indice, used when no real line matches. It is never
        ''' exposed and never changed after the constructor.
        ''' </summary>
        Private Property LinhasExtra As List(Of RemuneracaoBase)

        Public Sub New()
            Linhas = New List(Of RemuneracaoBase)

            LinhasExtra = New List(Of RemuneracaoBase)
            ' The integer arguments become strings for the position and escalão, so this entry has
            ' PosicaoRemuneratoria "1", Escalao "16", Indice 350 and Vencimento 1385.99, with no
            ' date.
            LinhasExtra.Add(New RemuneracaoBase(1, 16, 350, 1385.99, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(3, 20, 410, 1596.52, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(4, 24, 470, 1807.04, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(5, 28, 530, 2023.89, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(6, 32, 590, 2240.74, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(7, 36, 650, 2457.57, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(8, 40, 710, 2674.43, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(9, 43, 755, 2838.52, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(10, 46, 800, 3004.4, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(11, 49, 845, 3170.28, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(12, 52, 890, 3336.16, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(13, 55, 935, 3502.05, Nothing))
            LinhasExtra.Add(New RemuneracaoBase(14, 58, 980, 3667.94, Nothing))
        End Sub

        ''' <summary>
        ''' Lines without a date sort last when ordered by descending date. If no line has a date at
        ''' all, an empty RemuneracaoBase is returned instead.
        ''' </summary>
        Private Function GetLinhaUltimaRemuneracao() As RemuneracaoBase
            If Not Linhas.Any(Function(x) x.DataAlteracao.HasValue) Then
                Return New RemuneracaoBase
            End If

            Return Linhas.OrderByDescending(Function(x) x.DataAlteracao).FirstOrDefault
        End Function

        ''' <summary>
        ''' Connects a fallback entry to a real line by Escalao. For example, index 410 gives
        ''' escalão "20". A stored line with Escalao "20" wins; if there is none, the fallback entry
        ''' itself, with 1596.52, is returned.
        ''' </summary>
        Private Function GetLinhaDaLinhaExtra(linha As RemuneracaoBase) As RemuneracaoBase
            Dim linhaEscalao As RemuneracaoBase = Linhas.FirstOrDefault(Function(x) x.Escalao = linha.Escalao)
            If linhaEscalao Is Nothing Then
                Return linha
            End If

            Return linhaEscalao
        End Function

        ''' <summary>
        ''' An empty Linhas returns an empty line right away, so the fallback table is used only
        ''' when some real line exists. Teachers are matched by Indice and other staff by position
        ''' text. Both then try the fallback table by Indice, and finally the most recently dated
        ''' line.
        ''' </summary>
        Public Function GetRemuneracaoBaseAtual(isDocente As Boolean, indice As Integer) As RemuneracaoBase
            If Linhas Is Nothing OrElse Not Linhas.Any() Then
                Return New RemuneracaoBase
            End If

            Dim linha As RemuneracaoBase

            If isDocente Then
                'para docentes, vai-se buscar a linha pelo indice
                linha = Linhas.FirstOrDefault(Function(x) x.Indice = indice)

                If linha Is Nothing Then
                    linha = LinhasExtra.FirstOrDefault(Function(x) x.Indice = indice)
                    If linha IsNot Nothing Then
                        linha = GetLinhaDaLinhaExtra(linha)
                    End If
                End If
            Else
                'para nao-docentes, vai-se buscar a linha pela posicao remuneratoria
                linha = Linhas.FirstOrDefault(Function(x) x.PosicaoRemuneratoria = indice.ToString())

                If linha Is Nothing Then
                    linha = LinhasExtra.FirstOrDefault(Function(x) x.Indice = indice)
                    If linha IsNot Nothing Then
                        linha = GetLinhaDaLinhaExtra(linha)
                    End If
                End If
            End If

            'se nao conseguiu encontrar a linha, vai buscar a ultima remuneracao que tenha data de alteracao
            If linha Is Nothing Then
                ' This is reached, for example, with Empty(False, 5): no position equals "5" and
                ' no fallback entry has index 5, so the single dated line is returned, with
                ' Escalao "5".
                linha = GetLinhaUltimaRemuneracao()
            End If

            Return linha

        End Function

        Public Sub AddRemuneracaoBase(posicaoRemuneratoria As String, escalao As String, indice As Integer, vencimento As Double?, dataAlteracao As Date?)
            Linhas.Add(New RemuneracaoBase(posicaoRemuneratoria, escalao, indice, vencimento, dataAlteracao))
        End Sub

        ''' <summary>
        ''' Works only on a new helper and ignores the current instance's lines. The single line is
        ''' dated DateTime.Now, so GetRemuneracaoBaseAtual always finds it through the last-date
        ''' fallback.
        ''' </summary>
        Public Function Empty(isDocente As Boolean, indice As Integer) As RemuneracaoBaseHelper
            Dim ret As New RemuneracaoBaseHelper

            If isDocente Then
                ret.AddRemuneracaoBase("", "", indice, Nothing, DateTime.Now)
            Else
                ' For staff who are not teachers, the number goes into Escalao, and the position
                ' and index are left blank and 0.
                ret.AddRemuneracaoBase("", indice.ToString(), 0, Nothing, DateTime.Now)
            End If

            Return ret
        End Function

    End Class


End Class
