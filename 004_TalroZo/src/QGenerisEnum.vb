' Target audience choices, with a display description on Encarregados.
Imports System.ComponentModel


Public Class QGenerisEnum
    Public Enum PublicAlvo
        Alunos
        <Description("Encarregados de educação")>
        Encarregados
        Outros
    End Enum

End Class
