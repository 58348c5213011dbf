' Maps one SIGE grading step to its Inovar counterpart. It carries the mapping's own key, the SIGE
' step key and both step names, all set in the single constructor.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTOEquivaEscalaoSIGE3
        Property PK_EquivEscaloes As Integer
        Property PK_EscalaoSIGE As Integer
        Property Nome_EscalaoSIGE As String
        Property Nome_EscalaoInovar As String

        Sub New(ByVal PKEquivEscaloes As Integer, ByVal PKEscalaoSIGE As Integer, ByVal NomeEscalaoSIGE As String, ByVal NomeEscalaoInovar As String)
            _PK_EquivEscaloes = PKEquivEscaloes
            _PK_EscalaoSIGE = PKEscalaoSIGE
            _Nome_EscalaoSIGE = NomeEscalaoSIGE
            _Nome_EscalaoInovar = NomeEscalaoInovar
        End Sub
    End Class

End Namespace
