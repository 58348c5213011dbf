' Data carriers for a cash sheet. There are movement rows, each with separate debit and credit
' columns for receitas/despesas and for bank movements. There are payable charges, per-sector
' balances with the same four columns, and an opening balance. Each constructor writes its
' arguments straight to the backing fields, with no checks or derived values except the Descricao
' text.
Namespace DALDTOsSASE

	''' <summary>
	''' One row of the sheet, linked to a main sheet through FK_FolhaCofrePrincipal and to a sector
	''' by both id and abbreviation.
	''' </summary>
	Public Class DTOFolhaCofreMovimento

		Public Property PK_FolhaCofreMovimento As Integer
		Public Property FK_FolhaCofreMovimento As Integer
		Public Property FK_FolhaCofrePrincipal As Integer
		Public Property DescricaoMovimento As String
		Public Property NumDoc As Integer

		Public Property FK_Sector As Integer
		Public Property AbreviaturaSector As String


		''' <summary>
		''' Debit and credit are held in separate columns rather than as one signed amount, so a row
		''' can carry values in both.
		''' </summary>
		Public Property ReceitasDespesasDebito As Double
		Public Property ReceitasDespesasCredito As Double
		Public Property MovimentoBancarioDebito As Double
		Public Property MovimentoBancarioCredito As Double
		Public Property Data As DateTime

		Public Property Sector As String
		Public Property Observacoes_Registo As String
        Public Property FK_TipoMovimento As Integer

        Public Sub New(ByVal pkFolhaCofreMovimento As Integer, ByVal fkFolhaCofreMovimento As Integer, ByVal fkFolhaCofrePrincipal As Integer, ByVal descricaoMovimento As String, ByVal numDoc As Integer, ByVal fkSector As Integer, ByVal abreviaturaSector As String, ByVal receitasDespesasDebito As Double, ByVal receitasDespesasCredito As Double, ByVal movimentoBancarioDebito As Double, ByVal movimentoBancarioCredito As Double, ByVal data As DateTime, ByVal sector As String, ByVal ObservacoesRegisto As String, ByVal FKTipoMovimento As Integer)
			_PK_FolhaCofreMovimento = pkFolhaCofreMovimento
			_FK_FolhaCofreMovimento = fkFolhaCofreMovimento
			_FK_FolhaCofrePrincipal = fkFolhaCofrePrincipal
			_DescricaoMovimento = descricaoMovimento
			_NumDoc = numDoc
			_FK_Sector = fkSector
			_AbreviaturaSector = abreviaturaSector
			_ReceitasDespesasDebito = receitasDespesasDebito
			_ReceitasDespesasCredito = receitasDespesasCredito
			_MovimentoBancarioDebito = movimentoBancarioDebito
			_MovimentoBancarioCredito = movimentoBancarioCredito
			_Data = data
			_Sector = sector
			_Observacoes_Registo = ObservacoesRegisto
            _FK_TipoMovimento = FKTipoMovimento
        End Sub

    End Class

	''' <summary>
	''' One charge awaiting payment, identified by supplier text and document number, with a value
	''' and sector.
	''' </summary>
	Public Class DTOFolhaCofrePagamentoEncargo

		Public Property PK_Encargo As Integer

		Public Property N_Doc As Integer

		Public Property N_Fornecedor As String

		Public Property Valor As Double

		Public Property FK_Sector As Integer

		''' <summary>
		''' Built on each read from the current fields. For example, supplier "F1" and document 42
		''' give "F1 - Doc. 42". The &amp; operator turns the integer into text and treats a Nothing
		''' supplier as empty text.
		''' </summary>
		Public ReadOnly Property Descricao As String
			Get
				Return _N_Fornecedor & " - Doc. " & _N_Doc
			End Get
		End Property

		Public Sub New(ByVal pkEncargo As Integer, ByVal fkSector As Integer, ByVal valor As Double, ByVal ndoc As Integer, ByVal fornecedor As String)
			_PK_Encargo = pkEncargo
			_FK_Sector = fkSector
			_Valor = valor
			_N_Doc = ndoc
			_N_Fornecedor = fornecedor
		End Sub

	End Class

	''' <summary>
	''' Per-sector totals using the same four debit/credit columns as a movement row, keyed by
	''' sector name instead of id.
	''' </summary>
	Public Class DTOFolhaCofreSaldo

		Public Property ReceitasDespesasDebito As Double
		Public Property ReceitasDespesasCredito As Double
		Public Property MovimentoBancarioDebito As Double
		Public Property MovimentoBancarioCredito As Double
		Public Property Sector As String

		Public Sub New(ByVal receitasDespesasDebito As Double, ByVal receitasDespesasCredito As Double, ByVal movimentoBancarioDebito As Double, ByVal movimentoBancarioCredito As Double, ByVal sector As String)
			_ReceitasDespesasDebito = receitasDespesasDebito
			_ReceitasDespesasCredito = receitasDespesasCredito
			_MovimentoBancarioDebito = movimentoBancarioDebito
			_MovimentoBancarioCredito = movimentoBancarioCredito
			_Sector = sector
		End Sub

	End Class

	''' <summary>
	''' Opening balance as a single debit and credit pair.
	''' </summary>
	Public Class DTOFolhaCofreSaldoInicial

		Public Property Debito As Double
		Public Property Credito As Double
		''' <summary>
		''' The constructor never sets this, so it stays Nothing until a caller assigns a
		''' dictionary. Readers must check for Nothing first.
		''' </summary>
		Public Property CreditoDetalhes As Generic.Dictionary(Of String, Double)

		Public Sub New(ByVal debito As Double, ByVal credito As Double)
			_Debito = debito
			_Credito = credito
		End Sub

	End Class
End Namespace
