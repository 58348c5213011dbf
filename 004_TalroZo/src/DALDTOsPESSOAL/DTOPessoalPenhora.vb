Namespace DALDTOsPESSOAL
''' <summary>
''' The details of a garnishment deduction of one employee (DTOPessoalDescontos._DescontoPenhoraDetalhes).
''' </summary>
Public Class DTOPessoalPenhora

    ''' <summary>
    ''' The allowances (their ids) whose amounts the garnishment's incidence takes into account.
    ''' </summary>
    Public Property _AbonosDescontar As List(Of Integer)

End Class
End Namespace
