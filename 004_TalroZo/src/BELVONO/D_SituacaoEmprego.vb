' Supplies the fixed D_SituacaoEmprego rows. GetDefaults returns a new list of nine CreateInstance
' entries, with no CreateEmpty entry at its head.
Imports SubSonic.Schema
Imports ServiceStack.OrmLite

Namespace BELVONO

    Public Class D_SituacaoEmprego
        Inherits DimensaoBase

        Public Shared Function GetDefaults() As List(Of D_SituacaoEmprego)
            Dim lista = New List(Of D_SituacaoEmprego)()
            ' Each call passes equal first and third arguments, 1 through 9 in list order, unlike
            ' D_FormacaoAcademica, where the two diverge.
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(1, "Trabalhador por conta de outrem", 1))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(2, "Trabalhador por conta própria como isolado", 2))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(3, "Trabalhador por conta própria como empregador", 3))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(4, "Desempregado", 4))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(5, "Estudante", 5))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(6, "Doméstico", 6))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(7, "Reformado", 7))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(8, "Situação Desconhecida", 8))
            lista.Add(CreateInstance(Of D_SituacaoEmprego)(9, "Outra", 9))
            ' A new list is built on every call, so adding or removing entries in a returned list
            ' does not affect later calls.
            Return lista
        End Function

    End Class

End Namespace
