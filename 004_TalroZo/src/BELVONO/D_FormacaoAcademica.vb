' Supplies the fixed D_FormacaoAcademica rows. GetDefaults builds a fresh list of twelve
' CreateInstance entries and, unlike D_ASE and D_Parentesco, adds no CreateEmpty entry.
Imports SubSonic.Schema
Imports ServiceStack.OrmLite

Namespace BELVONO

    Public Class D_FormacaoAcademica
        Inherits DimensaoBase

        Public Shared Function GetDefaults() As List(Of D_FormacaoAcademica)
            Dim lista = New List(Of D_FormacaoAcademica)()
            ' The list follows the third argument, 0 through 11, but the first argument does not:
            ' it runs 10 down to 6, skips to 4 down to 1, then 5, 99 and 98.
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(10, "Sem Habilitações", 0))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(9, "Básico (1º ciclo)", 1))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(8, "Básico (2º ciclo)", 2))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(7, "Básico (3º ciclo)", 3))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(6, "Secundário", 4))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(4, "Bacharelato", 5))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(3, "Licenciatura", 6))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(2, "Mestrado", 7))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(1, "Doutoramento", 8))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(5, "Pós-graduação", 9))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(99, "Outra", 10))
            lista.Add(CreateInstance(Of D_FormacaoAcademica)(98, "Formação Desconhecida", 11))
            Return lista
        End Function

    End Class

End Namespace
