Namespace DALDTOs
''' <summary>
''' A kind of staff absence: its key, letter, description and ministry code.
''' </summary>
Public Class DTOFaltas
    Public Property PK_Falta As Integer
    Public Property Letra As String
    Public Property Descr As String
    Public Property CodME As Integer
    ''' <summary>
    ''' The absences of this kind (the callers building the list of kinds leave it Nothing).
    ''' </summary>
    Public Property Faltas As List(Of DTOFaltasFuncionario)

    Public Sub New(pkFalta As Integer, letra As String, descr As String, codME As Integer, faltas As List(Of DTOFaltasFuncionario))
        Me.PK_Falta = pkFalta
        Me.Letra = letra
        Me.Descr = descr
        Me.CodME = codME
        Me.Faltas = faltas
    End Sub
End Class

''' <summary>
''' One absence of a staff member: the kind, the day and time, its justification (web, medical
''' certificate, agreement), whether granted and reported, half-day and hours, and the health code.
''' </summary>
Public Class DTOFaltasFuncionario
    Public Property PK_FaltaFuncionario As Integer
    Public Property FK_Falta As Integer
    Public Property Letra As String
    Public Property Descr As String
    Public Property DataFalta As String
    Public Property Tempo As Integer
    Public Property Justificada As Boolean
    Public Property JustificacaoWeb As Boolean
    Public Property FaltaSegDia As Boolean
    Public Property Deferido As Boolean
    Public Property DataDeferido As String
    Public Property InformServicos As String
    Public Property DataInformServico As String
    Public Property Selecionado As Boolean
    Public Property MeioDia As Boolean
    Public Property Horas As Integer
    Public Property IDConvencao As Integer
    Public Property TipoConvencao As String
    Public Property Convencao As String
    Public Property NConvencao As String
    Public Property CedulaMedico As String
    Public Property Motivo As String
    Public Property MesFalta As String
    Public Property FaltaComponenteLetiva As Boolean
    Public Property CsaudeCodigo As String
    Public Property CsaudeDescricao As String

    Public Sub New(pkFaltaFuncionario As Integer, fkFalta As Integer, letra As String, descr As String, dataFalta As String, tempo As Integer, justificada As Boolean,
                   justificacaoWeb As Boolean, faltaSegDia As Boolean, deferido As Boolean, dataDeferido As String, informServicos As String, dataInformServico As String,
                   selecionado As Boolean, meioDia As Boolean, horas As Integer, idConvencao As Integer, tipoConvencao As String, convencao As String, nConvencao As String,
                   cedulaMedico As String, motivo As String, mesFalta As String, faltaComponenteLetiva As Boolean, csaudeCodigo As String, csaudeDescricao As String)
        Me.PK_FaltaFuncionario = pkFaltaFuncionario
        Me.FK_Falta = fkFalta
        Me.Letra = letra
        Me.Descr = descr
        Me.DataFalta = dataFalta
        Me.Tempo = tempo
        Me.Justificada = justificada
        Me.JustificacaoWeb = justificacaoWeb
        Me.FaltaSegDia = faltaSegDia
        Me.Deferido = deferido
        Me.DataDeferido = dataDeferido
        Me.InformServicos = informServicos
        Me.DataInformServico = dataInformServico
        Me.Selecionado = selecionado
        Me.MeioDia = meioDia
        Me.Horas = horas
        Me.IDConvencao = idConvencao
        Me.TipoConvencao = tipoConvencao
        Me.Convencao = convencao
        Me.NConvencao = nConvencao
        Me.CedulaMedico = cedulaMedico
        Me.Motivo = motivo
        Me.MesFalta = mesFalta
        Me.FaltaComponenteLetiva = faltaComponenteLetiva
        Me.CsaudeCodigo = csaudeCodigo
        Me.CsaudeDescricao = csaudeDescricao
    End Sub
End Class
End Namespace
