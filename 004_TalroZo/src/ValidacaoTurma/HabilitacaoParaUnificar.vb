Namespace ValidacaoTurma
Public Class HabilitacaoParaUnificar
    Public Property IDHabilitacao As Integer
    Public Property CodigoInterno As Integer
    Public Property IDAluno As Integer

    ''' <summary>
    ''' The curriculum of the qualification (HabilitacoesSecundario.Fk_Curriculo), which is the course's internal code.
    ''' </summary>
    Public ReadOnly Property idCurriculo As Integer
        Get
            Return CodigoInterno
        End Get
    End Property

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
