Namespace DALDTOsSASE
    ''' <summary>One send of an export (S_ExportacaoMISILOG).</summary>
    Public Class DTOExpSaseMISILOG
        Public Property PK_ExportacaoMISILOG As Integer
        Public Property FK_ExportacaoMISI As Integer
        Public Property Data As DateTime
        Public Property Utilizador As String
        Public Property Descricao As String
    End Class

    ''' <summary>One line of the economic aid: applications and amount by cycle, bracket and bonus.</summary>
    Public Class DTOExpMISIAuxilio
        Public Property Ciclo As Integer
        Public Property Escalao As Integer
        Public Property TipoAuxilio As Integer
        Public Property NumeroAlunos As Integer
        Public Property Valor As Double
    End Class

    ''' <summary>The economic aid of an export.</summary>
    Public Class DTOExpMISIAuxilios
        Public Property Linhas As New List(Of DTOExpMISIAuxilio)
    End Class

    ''' <summary>The school insurance of a month: accidents, of them pedestrian accidents.</summary>
    Public Class DTOExpMISISeguroEscolar
        Public Property NumeroAcidentes As Integer
        Public Property NumeroAtropelamentos As Integer
    End Class

    ''' <summary>School milk of a month for one warehouse: packets given out and their value.</summary>
    Public Class DTOExpMISILeiteEscolar
        Public Property FK_Armazem As Integer
        Public Property NomeArmazem As String
        Public Property CodigoEscolaMISI As String
        Public Property Quantidade As Double
        Public Property Valor As Double
    End Class
End Namespace
