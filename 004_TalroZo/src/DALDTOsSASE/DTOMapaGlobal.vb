' Builds a global map from a dictionary of DtoAnaliseFinanceiraGlobal keyed by integer. Each entry
' is wrapped in a DTOAnaliseFinanceiraGlobalMisi and placed by key into the auxílios group, the
' alimentação group, or a single field. Keys 1 to 11 are read directly, so a missing one stops
' construction with a KeyNotFoundException. Keys 11 to 14 create no field of their own. They are
' added onto existing wrappers: key 11 onto SeguroEscolar, and keys 12 to 14 onto CB23_Sec when
' present.
Namespace DALDTOsSASE
Public Class DTOMapaGlobal

	Public Property Auxilios As DTOMapaGlobalAuxilios

	Public Property Alimentacao As DTOMapaGlobalAlimentacao

	Public Property Papelaria As DTOAnaliseFinanceiraGlobalMisi

	Public Property Transportes As DTOAnaliseFinanceiraGlobalMisi

	Public Property SeguroEscolar As DTOAnaliseFinanceiraGlobalMisi

	Public Sub New(ByVal auxilios As Generic.Dictionary(Of Integer, DtoAnaliseFinanceiraGlobal))
		' Keys 1 to 4 become CB23_Sec, Deficientes, B_Merito and CB1_Autarquias in that order.
		' Keys 5 to 7 become Refeitorio, Bufete and Leite.
		_Auxilios = New DTOMapaGlobalAuxilios(New DTOAnaliseFinanceiraGlobalMisi(auxilios(1)), New DTOAnaliseFinanceiraGlobalMisi(auxilios(2)), New DTOAnaliseFinanceiraGlobalMisi(auxilios(3)), New DTOAnaliseFinanceiraGlobalMisi(auxilios(4)))
		_Alimentacao = New DTOMapaGlobalAlimentacao(New DTOAnaliseFinanceiraGlobalMisi(auxilios(5)), New DTOAnaliseFinanceiraGlobalMisi(auxilios(6)), New DTOAnaliseFinanceiraGlobalMisi(auxilios(7)))
		_Papelaria = New DTOAnaliseFinanceiraGlobalMisi(auxilios(8))
        _Transportes = New DTOAnaliseFinanceiraGlobalMisi(auxilios(9))

        _SeguroEscolar = New DTOAnaliseFinanceiraGlobalMisi(auxilios(10))
        ' Key 11 has no field of its own and is folded into the wrapper built from key 10, one
        ' figure at a time. For example, a wrapper SaldoInicial of 100 plus key 11's 40 gives 140.
        _SeguroEscolar.SaldoInicial += auxilios(11).SaldoInicial
        _SeguroEscolar.ReceitasProprias += auxilios(11).ReceitaPropriaNumerario
        _SeguroEscolar.VerbaEnviada += auxilios(11).VerbaEnviadaPelaDRE
        _SeguroEscolar.SaldoFinal += auxilios(11).SaldoFinal
        _SeguroEscolar.ReceitasNaoCobradas += auxilios(11).ReceitaNaoCobradasAcumuladas
        _SeguroEscolar.PosicaoEconomica += auxilios(11).PosicaoEconomica
        _SeguroEscolar.DespesasPagas += auxilios(11).DespesasPagas
        _SeguroEscolar.EncargosAssumidos += auxilios(11).EncargosAssumidosENaoSatisfeitosAcumulados

        ' Keys 12 to 14 are optional here. For a dictionary holding keys 1 to 12, only key 12 is
        ' added and the other two calls do nothing.
        AcrescentaValoreSetoresAuxilios(_Auxilios, auxilios, 12)
        AcrescentaValoreSetoresAuxilios(_Auxilios, auxilios, 13)
		AcrescentaValoreSetoresAuxilios(_Auxilios, auxilios, 14)

	End Sub

	''' <summary>
	''' Adds the eight figures of one entry onto CB23_Sec, mapping names such as VerbaEnviadaPelaDRE
	''' to VerbaEnviada. An absent key is skipped silently.
	''' </summary>
	Private Sub AcrescentaValoreSetoresAuxilios(ByRef MapaAuxilios As DTOMapaGlobalAuxilios, ByVal Auxilios As Generic.Dictionary(Of Integer, DtoAnaliseFinanceiraGlobal), ByVal Key As Integer)
		If Auxilios.ContainsKey(Key) Then
			MapaAuxilios.CB23_Sec.SaldoInicial += Auxilios(Key).SaldoInicial
			MapaAuxilios.CB23_Sec.ReceitasProprias += Auxilios(Key).ReceitaPropriaNumerario
			MapaAuxilios.CB23_Sec.VerbaEnviada += Auxilios(Key).VerbaEnviadaPelaDRE
			MapaAuxilios.CB23_Sec.SaldoFinal += Auxilios(Key).SaldoFinal
			MapaAuxilios.CB23_Sec.ReceitasNaoCobradas += Auxilios(Key).ReceitaNaoCobradasAcumuladas
			MapaAuxilios.CB23_Sec.PosicaoEconomica += Auxilios(Key).PosicaoEconomica
			MapaAuxilios.CB23_Sec.DespesasPagas += Auxilios(Key).DespesasPagas
			MapaAuxilios.CB23_Sec.EncargosAssumidos += Auxilios(Key).EncargosAssumidosENaoSatisfeitosAcumulados
		End If
	End Sub

End Class
End Namespace
