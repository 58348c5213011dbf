Imports MilaLia.Core.Extensions

Namespace EnsinoBasico

    Partial Public Class ProfessorService

        ''' <summary>
        ''' The school's teachers as DaListaProfessores(pkEscola, activos) lists them, keeping those whose name or short
        ''' name contains filtro, ignoring case, accents and extra blanks; all of them when filtro is blank.
        ''' </summary>
        Public Function DaListaProfessores(ByVal pkEscola As Integer, ByVal filtro As String, ByVal activos As Boolean) As List(Of DTOProfessores)
            Dim professores = DaListaProfessores(pkEscola, activos)
            If String.IsNullOrWhiteSpace(filtro) Then Return professores
            Dim procura As String = filtro.NormComp2()
            Return professores.Where(Function(p) p.Nome.NormComp2().Contains(procura) OrElse p.NomeReduzido.NormComp2().Contains(procura)).ToList()
        End Function

    End Class

End Namespace
