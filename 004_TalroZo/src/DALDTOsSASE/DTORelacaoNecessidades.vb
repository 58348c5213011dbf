Namespace DALDTOsSASE
    ''' <summary>
    ''' A needs list (S_RelacaoNecessidades) as it is sent to the accounting program: its keys, number, the four
    ''' stage dates (dd-MM-yyyy text, as DTOEncargo keeps its dates), notes, classification and cabimento number.
    ''' </summary>
    Public Class DTORelacaoNecessidades
        ''' <summary>
        ''' The keys are Integers stored as passed. This type does not check that they point to
        ''' existing rows.
        ''' </summary>
        Public Property PK_RelacaoNecessidades As Integer
        Public Property FK_Requisitante As Integer
        Public Property FK_Sector As Integer
        Public Property FK_Escola As Integer
        Public Property Nome_Requisitante As String
        Public Property Numero As Integer
        Public Property Nome_Sector As String
        ''' <summary>
        ''' The four stage dates are texts, so ordering or comparing stages needs parsing first. As
        ''' strings, "02-01-2020" sorts before "15-12-2019".
        ''' </summary>
        Public Property Data_Relacao As String
        Public Property Data_Economato As String
        Public Property Data_Cabimentacao As String
        Public Property Data_Autorizacao As String
        ''' <summary>
        ''' The total and the committed value are independent Doubles. Nothing here requires
        ''' Valor_Cabimentado to be at most Valor_Total.
        ''' </summary>
        Public Property Valor_Total As Double
        Public Property Valor_Cabimentado As Double
        Public Property Observacoes_Relacao As String
        Public Property Observacoes_Economato As String
        Public Property Observacoes_Cabimentacao As String
        Public Property Observacoes_Autorizacao As String
        ''' <summary>
        ''' The economic year is an Integer, while several other date fields of this type are text.
        ''' </summary>
        Public Property AnoEconomico As Integer
        Public Property Atividade As String
        Public Property Ff As String
        Public Property FK_ClEconomica As Integer
        Public Property ClEconomica As String
        ''' <summary>
        ''' Encerrada is stored as passed, with no link to whether the four stage dates are filled.
        ''' </summary>
        Public Property Encerrada As Boolean
        Public Property Numero_Compromisso As Integer
        Public Property FK_Folio As Integer
        Public Property Numero_Cabimento As Integer

        ''' <summary>
        ''' The constructor takes twenty-six values by position. The four date texts and the four
        ''' observation texts come in blocks of the same type, so a swap inside a block compiles and
        ''' misfiles the values.
        ''' </summary>
        Public Sub New(ByVal pkRelacaoNecessidades As Integer, ByVal fkRequisitante As Integer, ByVal fkSector As Integer, ByVal fkEscola As Integer,
                       ByVal nomeRequisitante As String, ByVal numero As Integer, ByVal nomeSector As String,
                       ByVal dataRelacao As String, ByVal dataEconomato As String, ByVal dataCabimentacao As String, ByVal dataAutorizacao As String,
                       ByVal valorTotal As Double, ByVal valorCabimentado As Double,
                       ByVal observacoesRelacao As String, ByVal observacoesEconomato As String, ByVal observacoesCabimentacao As String, ByVal observacoesAutorizacao As String,
                       ByVal anoEconomico As Integer, ByVal atividade As String, ByVal ff As String, ByVal fkClEconomica As Integer, ByVal clEconomica As String,
                       ByVal encerrada As Boolean, ByVal numeroCompromisso As Integer, ByVal fkFolio As Integer, ByVal numeroCabimento As Integer)
            ' Me is needed because each parameter name differs from its property only in case, and
            ' Visual Basic is case-insensitive. For example, Numero = numero without Me would
            ' assign the parameter to itself.
            Me.PK_RelacaoNecessidades = pkRelacaoNecessidades
            Me.FK_Requisitante = fkRequisitante
            Me.FK_Sector = fkSector
            Me.FK_Escola = fkEscola
            Me.Nome_Requisitante = nomeRequisitante
            Me.Numero = numero
            Me.Nome_Sector = nomeSector
            Me.Data_Relacao = dataRelacao
            Me.Data_Economato = dataEconomato
            ' The cabimentation date and the cabimentation number, set at the end, are separate
            ' values. Setting one does not fill the other.
            Me.Data_Cabimentacao = dataCabimentacao
            Me.Data_Autorizacao = dataAutorizacao
            Me.Valor_Total = valorTotal
            Me.Valor_Cabimentado = valorCabimentado
            Me.Observacoes_Relacao = observacoesRelacao
            Me.Observacoes_Economato = observacoesEconomato
            Me.Observacoes_Cabimentacao = observacoesCabimentacao
            Me.Observacoes_Autorizacao = observacoesAutorizacao
            Me.AnoEconomico = anoEconomico
            Me.Atividade = atividade
            Me.Ff = ff
            Me.FK_ClEconomica = fkClEconomica
            Me.ClEconomica = clEconomica
            Me.Encerrada = encerrada
            Me.Numero_Compromisso = numeroCompromisso
            Me.FK_Folio = fkFolio
            ' The cabimento number comes last in the argument list, after fkFolio. Both are
            ' Integers, so passing them in the wrong order is not caught.
            Me.Numero_Cabimento = numeroCabimento
        End Sub
    End Class
End Namespace
