Namespace ValidacaoTurma
Public Class HabilitacaoParaUnificar
    Public Property IDHabilitacao As Integer
    Public Property CodigoInterno As Integer
    Public Property IDAluno As Integer

    ''' <summary>
    ''' Parameters shadow the properties; dropping Me. would assign each parameter to itself.
    ''' </summary>
    Public Sub New(IDHabilitacao As Integer, CodigoInterno As Integer, IDAluno As Integer)
        Me.IDHabilitacao = IDHabilitacao
        Me.CodigoInterno = CodigoInterno
        Me.IDAluno = IDAluno
    End Sub
End Class
End Namespace
