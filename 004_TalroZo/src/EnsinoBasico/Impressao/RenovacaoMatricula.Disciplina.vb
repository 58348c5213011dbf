' Nested private data holder for one row keyed by Disciplina, with string values for Ano10, Ano11,
' Ano12, Exame and Final and integer ids for the subject, its group and its type.
Namespace EnsinoBasico.Impressao

    Partial Public Class RenovacaoMatricula

        Partial Private Class Disciplina
            Public Property Disciplina As String
            Public Property Ano10 As String
            Public Property Ano11 As String
            Public Property Ano12 As String
            Public Property Exame As String
            Public Property [Final] As String
            Public Property IdDisciplina As Integer
            Public Property IdGrupo As Integer
            Public Property IdTipo As Integer

        End Class
    End Class

End Namespace
