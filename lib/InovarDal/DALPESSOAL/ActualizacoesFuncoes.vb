Namespace DALPESSOAL

    ''' <summary>
    ''' Corrections that the yearly updates apply to the payroll tables: family allowance brackets,
    ''' disability bonus bands, general payroll values, holidays, and the staff IBAN/SWIFT codes.
    ''' Each call changes (or creates) the rows it names and saves them as Utilizador.
    ''' </summary>
    Public Class ActualizacoesFuncoes

#Region "TabelaSubsidioFamiliar"

        ''' <summary>The bracket row of the year; a new unsaved row when there is none.</summary>
        Private Shared Function EscalaoSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer) As TabelaSubsidioFamiliar
            Dim Lista As TabelaSubsidioFamiliarCollection = New TabelaSubsidioFamiliarCollection() _
                .Where(TabelaSubsidioFamiliar.Columns.AnoCivil, AnoCivil) _
                .Where(TabelaSubsidioFamiliar.Columns.NomeEscalao, Escalao).Load()
            If Lista.Count > 0 Then Return Lista(0)
            Dim Novo As New TabelaSubsidioFamiliar()
            Novo.AnoCivil = AnoCivil
            Novo.NomeEscalao = Escalao
            Return Novo
        End Function

        ''' <summary>Sets one column (LimiteInferior, LimiteSuperior, Ate12Meses, ...) of the bracket.</summary>
        Public Shared Sub CorrigeValorTabelaSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer, ByVal Campo As String, ByVal Valor As Double, ByVal Utilizador As String)
            Dim Reg As TabelaSubsidioFamiliar = EscalaoSubsidioFamiliar(Escalao, AnoCivil)
            Reg.SetColumnValue(Campo, Valor)
            Reg.Save(Utilizador)
        End Sub

        ''' <summary>Sets the income limits of the bracket.</summary>
        Public Shared Sub CorrigeValorTabelaSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer, ByVal LimiteInferior As Double, ByVal LimiteSuperior As Double, ByVal Utilizador As String)
            Dim Reg As TabelaSubsidioFamiliar = EscalaoSubsidioFamiliar(Escalao, AnoCivil)
            Reg.LimiteInferior = LimiteInferior
            Reg.LimiteSuperior = LimiteSuperior
            Reg.Save(Utilizador)
        End Sub

        ''' <summary>Sets the limits and the amounts up to 12 months and over 12 months.</summary>
        Public Shared Sub CorrigeValorTabelaSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer, ByVal LimiteInferior As Double, ByVal LimiteSuperior As Double, ByVal Ate12Meses As Double, ByVal Maior12Meses As Double, ByVal Utilizador As String)
            Dim Reg As TabelaSubsidioFamiliar = EscalaoSubsidioFamiliar(Escalao, AnoCivil)
            Reg.LimiteInferior = LimiteInferior
            Reg.LimiteSuperior = LimiteSuperior
            Reg.Ate12Meses = Ate12Meses
            Reg.Maior12Meses = Maior12Meses
            Reg.Save(Utilizador)
        End Sub

        ''' <summary>Sets the limits and the amounts up to 12 months, from 12 to 36 months and over 36 months.</summary>
        Public Shared Sub CorrigeValorTabelaSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer, ByVal LimiteInferior As Double, ByVal LimiteSuperior As Double, ByVal Ate12Meses As Double, ByVal Entre12e36Meses As Double, ByVal Maior12Meses As Double, ByVal Utilizador As String)
            Dim Reg As TabelaSubsidioFamiliar = EscalaoSubsidioFamiliar(Escalao, AnoCivil)
            Reg.LimiteInferior = LimiteInferior
            Reg.LimiteSuperior = LimiteSuperior
            Reg.Ate12Meses = Ate12Meses
            Reg.Entre12e36Meses = Entre12e36Meses
            Reg.Maior12Meses = Maior12Meses
            Reg.Save(Utilizador)
        End Sub

        ''' <summary>Creates the bracket only when the year does not have it yet.</summary>
        Public Shared Sub CriaValorTabelaSubsidioFamiliar(ByVal Escalao As String, ByVal AnoCivil As Integer, ByVal LimiteInferior As Double, ByVal LimiteSuperior As Double, ByVal Ate12Meses As Double, ByVal Maior12Meses As Double, ByVal Utilizador As String)
            Dim Reg As TabelaSubsidioFamiliar = EscalaoSubsidioFamiliar(Escalao, AnoCivil)
            If Not Reg.IsNew Then Exit Sub
            Reg.LimiteInferior = LimiteInferior
            Reg.LimiteSuperior = LimiteSuperior
            Reg.Ate12Meses = Ate12Meses
            Reg.Maior12Meses = Maior12Meses
            Reg.Save(Utilizador)
        End Sub

#End Region

#Region "TabelaBonificacoesDeficiencia"

        ''' <summary>
        ''' The table is kept per school: in every school that has bands for the year, the band with
        ''' the old limits gets the new limits, description and amount (it is added when missing).
        ''' </summary>
        Public Shared Sub CorrigeValorTabelaTabelaBonificacoesDeficiencia(ByVal AnoCivil As Integer, ByVal LimiteInferiorAnterior As Double, ByVal LimiteSuperiorAnterior As Double,
                                                                          ByVal LimiteInferior As Double, ByVal LimiteSuperior As Double, ByVal Descricao As String, ByVal Valor As Double, ByVal Utilizador As String)
            Dim Lista As TabelaBonificacoesDeficienciumCollection = New TabelaBonificacoesDeficienciumCollection() _
                .Where(TabelaBonificacoesDeficiencium.Columns.AnoCivil, AnoCivil).Load()
            Dim Escolas As New List(Of Integer)
            For Each Reg As TabelaBonificacoesDeficiencium In Lista
                If Not Escolas.Contains(Reg.Fk_Escola) Then Escolas.Add(Reg.Fk_Escola)
            Next
            For Each IDEscola As Integer In Escolas
                Dim Banda As TabelaBonificacoesDeficiencium = Nothing
                For Each Reg As TabelaBonificacoesDeficiencium In Lista
                    If Reg.Fk_Escola = IDEscola AndAlso Reg.LimiteInferior = LimiteInferiorAnterior AndAlso Reg.LimiteSuperior = LimiteSuperiorAnterior Then
                        Banda = Reg
                        Exit For
                    End If
                Next
                If Banda Is Nothing Then
                    Banda = New TabelaBonificacoesDeficiencium()
                    Banda.AnoCivil = AnoCivil
                    Banda.Fk_Escola = IDEscola
                End If
                Banda.LimiteInferior = LimiteInferior
                Banda.LimiteSuperior = LimiteSuperior
                Banda.Descricao = Descricao
                Banda.Valor = Valor
                Banda.Save(Utilizador)
            Next
        End Sub

#End Region

#Region "TabelaDadosGeraisVencimentos"

        ''' <summary>Sets one column of the year's general payroll values, in every school.</summary>
        Public Shared Sub RectificaValoresTabelaDadosGeraisVencimentos(ByVal AnoCivil As Integer, ByVal Campo As String, ByVal Valor As Double, ByVal Utilizador As String)
            Dim Lista As TabelaDadosGeraisVencimentoCollection = New TabelaDadosGeraisVencimentoCollection() _
                .Where(TabelaDadosGeraisVencimento.Columns.AnoCivil, AnoCivil).Load()
            For Each Reg As TabelaDadosGeraisVencimento In Lista
                Reg.SetColumnValue(Campo, Valor)
                Reg.Save(Utilizador)
            Next
        End Sub

        ''' <summary>Sets one overtime coefficient (Coef_D_1Diurno, Coef_ND_2Noct, ...) of the year.</summary>
        Public Shared Sub RectificaCoeficienteHorasExtrasTabelasGeraisVencimentos(ByVal AnoCivil As Integer, ByVal Campo As String, ByVal Coeficiente As Double, Optional ByVal Utilizador As String = "")
            RectificaValoresTabelaDadosGeraisVencimentos(AnoCivil, Campo, Coeficiente, Utilizador)
        End Sub

        ''' <summary>Sets the single-parent family increase of the year.</summary>
        Public Shared Sub RectificaFamiliaMonoparentalTabelasGeraisVencimentos(ByVal AnoCivil As Integer, ByVal FamiliasMonoparentais As Double)
            RectificaValoresTabelaDadosGeraisVencimentos(AnoCivil, TabelaDadosGeraisVencimento.Columns.FamiliasMonoparentais, FamiliasMonoparentais, "")
        End Sub

#End Region

#Region "TabFeriados"

        ''' <summary>Creates the holiday unless the year already has one on that date.</summary>
        Public Shared Sub CriaFeriado(ByVal AnoCivil As Integer, ByVal DataFeriado As Date, ByVal Descricao As String, ByVal FeriadoNacional As Integer, ByVal AnulaSab As Integer,
                                      ByVal AnulaDom As Integer, ByVal FeriadoMunicipal As Integer, ByVal FeriadoFixo As Integer, ByVal Utilizador As String)
            Dim Existentes As TabFeriadoCollection = New TabFeriadoCollection() _
                .Where(TabFeriado.Columns.AnoCivil, AnoCivil) _
                .Where(TabFeriado.Columns.DataFeriado, DataFeriado.Date).Load()
            If Existentes.Count > 0 Then Exit Sub
            Dim Feriado As New TabFeriado()
            Feriado.AnoCivil = AnoCivil
            Feriado.DataFeriado = DataFeriado.Date
            Feriado.Descricao = Descricao
            Feriado.FeriadoNacional = FeriadoNacional <> 0
            Feriado.AnulaSab = AnulaSab <> 0
            Feriado.AnulaDom = AnulaDom <> 0
            Feriado.FeriadoMunicipal = FeriadoMunicipal <> 0
            Feriado.FeriadoFixo = FeriadoFixo <> 0
            Feriado.Save(Utilizador)
        End Sub

#End Region

#Region "IBAN / SWIFT"

        ''' <summary>Staff with a Portuguese NIB (21 digits) and no IBAN get the IBAN PT50 + NIB.</summary>
        Public Shared Sub ColocaIBAN()
            For Each P As Pessoal In New PessoalCollection().Load()
                Dim Nib As String = Trim(P.Nib & "").Replace(" ", "")
                If Trim(P.Iban & "") = "" AndAlso Nib.Length = 21 AndAlso IsNumeric(Nib) Then
                    P.Iban = "PT50" & Nib
                    P.Save("")
                End If
            Next
        End Sub

        ''' <summary>
        ''' Staff with no SWIFT/BIC get the one most used by the other staff of the same bank (the
        ''' bank code is characters 5 to 8 of the IBAN, or the first 4 of the NIB).
        ''' </summary>
        Public Shared Sub ColocaSWIFT()
            Dim Lista As PessoalCollection = New PessoalCollection().Load()
            Dim PorBanco As New Dictionary(Of String, Dictionary(Of String, Integer))
            For Each P As Pessoal In Lista
                Dim Banco As String = CodigoBanco(P)
                Dim Swift As String = Trim(P.Swift_Bic & "")
                If Banco = "" OrElse Swift = "" Then Continue For
                If Not PorBanco.ContainsKey(Banco) Then PorBanco.Add(Banco, New Dictionary(Of String, Integer))
                If PorBanco(Banco).ContainsKey(Swift) Then PorBanco(Banco)(Swift) += 1 Else PorBanco(Banco).Add(Swift, 1)
            Next
            For Each P As Pessoal In Lista
                Dim Banco As String = CodigoBanco(P)
                If Trim(P.Swift_Bic & "") <> "" OrElse Not PorBanco.ContainsKey(Banco) Then Continue For
                P.Swift_Bic = PorBanco(Banco).OrderByDescending(Function(kv) kv.Value).First().Key
                P.Save("")
            Next
        End Sub

        Private Shared Function CodigoBanco(ByVal P As Pessoal) As String
            Dim Iban As String = Trim(P.Iban & "").Replace(" ", "")
            Dim Nib As String = Trim(P.Nib & "").Replace(" ", "")
            If Iban.StartsWith("PT") AndAlso Iban.Length >= 8 Then Return Iban.Substring(4, 4)
            If Nib.Length >= 4 Then Return Nib.Substring(0, 4)
            Return ""
        End Function

#End Region

    End Class

End Namespace
