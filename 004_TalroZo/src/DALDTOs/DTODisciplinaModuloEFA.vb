' Pairs a DesignacaoDisciplina with a DesignacaoUCUFCD, and the constructor sets both.
Namespace DALDTOs
Public Class DTODisciplinaModuloEFA
    Public Property DesignacaoDisciplina As String
    Public Property DesignacaoUCUFCD As String

    Public Sub New(designacaoDisciplina As String, designacaoUCUFCD As String)
        ' The parameters differ from the properties only in case, which VB ignores, so Me. is
        ' needed here.
        Me.DesignacaoDisciplina = designacaoDisciplina
        Me.DesignacaoUCUFCD = designacaoUCUFCD
    End Sub
End Class
End Namespace
