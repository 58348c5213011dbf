Option Strict On
Namespace DALDTOs
''' <summary>
''' Holds one record's integer key and text, both set together by the constructor and still writable
''' afterwards.
''' </summary>
Public Class DTOActasOrdemTrabalho

    Public Property PK_EquipaPedagogicaActasOrdemTrabalhos As Integer

    Public Property Descricao As String
    
    ''' <summary>
    ''' The OrdemTrabalhos argument is stored in Descricao.
    ''' </summary>
    Public Sub New(
                PKEquipaPedagogicaActasOrdemTrabalhos As Integer, 
                OrdemTrabalhos As String
                )

        Me.PK_EquipaPedagogicaActasOrdemTrabalhos = PKEquipaPedagogicaActasOrdemTrabalhos
        ' No check is made, so a Nothing or empty argument is kept unchanged.
        Me.Descricao = OrdemTrabalhos
    
    End Sub

End Class 
End Namespace
