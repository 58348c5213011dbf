' Pairs a discipline ID with a Boolean flag for whether it appears in the pauta.
Namespace Semestres.Criterios
    Public Class DisciplinasPauta
        Property IDDisciplina As Integer
        Property MostraNaPauta As Boolean
    End Class
End Namespace
