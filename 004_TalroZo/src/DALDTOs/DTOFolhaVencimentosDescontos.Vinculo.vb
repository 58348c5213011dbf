Namespace DALDTOs
''' <summary>The sheet's bond (the payment slips' lists put the month there) and the sheet's description key.</summary>
Partial Public Class DTOFolhaVencimentosDescontos

    Public Property FK_Vinculo As Integer

    ''' <summary>The key of the sheet's description (the same as PK_FolhaVencDescricao).</summary>
    Public ReadOnly Property FK_FolhaVencimentosDescricao As Integer
        Get
            Return PK_FolhaVencDescricao
        End Get
    End Property

End Class
End Namespace
