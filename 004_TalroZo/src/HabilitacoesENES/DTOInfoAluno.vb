' Holds IDAluno, NumIdentificacao, IDTipoDoc and Nome, which can be filled all at once or one
' property at a time.
Namespace HabilitacoesENES
    Public Class DTOInfoAluno

        Property IDAluno As Integer
        Property NumIdentificacao As String
        Property IDTipoDoc As Integer
        Property Nome As String

        ''' <summary>
        ''' With this constructor the strings stay Nothing and the integers stay 0 until each
        ''' property is set.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(IDAluno As Integer, NumIdentificacao As String, IDTipoDoc As Integer, Nome As String)
            Me.IDAluno = IDAluno
            Me.NumIdentificacao = NumIdentificacao
            Me.IDTipoDoc = IDTipoDoc
            Me.Nome = Nome
        End Sub

    End Class
End Namespace
