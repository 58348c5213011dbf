Namespace EnsinoBasico.Vocacional
''' <summary>
''' The vocational courses' subject grades, made of their modules' grades.
''' </summary>
Public Class VocacionalService

    ''' <summary>
    ''' The subject's average: the sum of the module grades over the number of modules; 0 when the
    ''' subject has no modules.
    ''' </summary>
    Public Shared Function CalculaMediaDisciplina(notas As IEnumerable(Of Double), numeroModulos As Integer) As Double
        If numeroModulos <= 0 Then Return 0
        Return notas.Sum() / numeroModulos
    End Function

End Class
End Namespace
