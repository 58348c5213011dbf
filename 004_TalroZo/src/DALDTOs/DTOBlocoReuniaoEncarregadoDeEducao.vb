' Describes one time block of a guardians' meeting, with its capacity, the guardians who confirmed
' it and the students allowed in it. LotacaoEsgotada compares the confirmation list with the
' capacity.
Namespace DALDTOs
Public Class DTOBlocoReuniaoEncarregadoDeEducao
    Public Property PK_BlocoReuniaoEncarregadoDeEducacao As Integer
    Public Property FK_ReuniaoEncarregadoDeEducacao As Integer
    Public Property Data As String
    Public Property Hora As String
    Public Property Lotacao As Integer
    Public Property ListaEncaregadosDeEducacao As List(Of DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao)
    Public Property ListaNumProcessosAlunosAutorizados As List(Of DTOAlunoBlocoReuniaoEncarregadoDeEducao)

    ''' <summary>
    ''' True once the confirmations reach the capacity: with Lotacao = 20 and 20 entries it returns
    ''' True, and with 19 it returns False. With Lotacao = 0 it is True even for an empty list, and
    ''' it throws if ListaEncaregadosDeEducacao is Nothing.
    ''' </summary>
    Public Function LotacaoEsgotada() As Boolean
        Return ListaEncaregadosDeEducacao.Count >= Lotacao
    End Function

    ''' <summary>
    ''' Both lists are stored as the same references the caller passed, so later changes made
    ''' through either one are visible in this object.
    ''' </summary>
    Public Sub New(pk_BlocoReuniaoEncarregadoDeEducacao As Integer, fk_ReuniaoEncarregadoDeEducacao As Integer, data As String, hora As String, lotacao As Integer, listaEncaregadosDeEducacao As List(Of DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao), listaNumProcessosAlunosAutorizados As List(Of DTOAlunoBlocoReuniaoEncarregadoDeEducao))
        Me.PK_BlocoReuniaoEncarregadoDeEducacao = pk_BlocoReuniaoEncarregadoDeEducacao
        Me.FK_ReuniaoEncarregadoDeEducacao = fk_ReuniaoEncarregadoDeEducacao
        Me.Data = data
        Me.Hora = hora
        Me.Lotacao = lotacao
        Me.ListaEncaregadosDeEducacao = listaEncaregadosDeEducacao
        Me.ListaNumProcessosAlunosAutorizados = listaNumProcessosAlunosAutorizados
    End Sub
End Class
End Namespace
