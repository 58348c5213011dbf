Namespace EnsinoBasico
    Partial Public Class CurriculosService

        ''' <summary>
        ''' The name of the class's course as the prints show it (DTOCursoTurma.Nome); "" for a class with no offer.
        ''' </summary>
        Public Function DaNomeCursoDaTurma(pkTurma As Integer) As String
            Return If(DaCursoDaTurma(pkTurma).Nome, "")
        End Function

    End Class
End Namespace
