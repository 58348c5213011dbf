Namespace EnsinoSecundario
    ''' <summary>
    ''' The secondary-school grade calculations that the qualification records use.
    ''' </summary>
    Public Class AvaliacoesService

        ''' <summary>
        ''' A subject's internal classification (CIF): the average of its yearly grades (10th to 12th year) over the
        ''' years the subject runs, rounded to nArredondamento places, as the scientific-humanistic courses compute it.
        ''' </summary>
        Public Function CalculaCIFDaDisciplina(nota10 As String, nota11 As String, nota12 As String, nArredondamento As Integer, nAnosDisciplina As Integer) As Double
            Return CalculoAverbSecundario.MatrizSecCH.CalculaCIFDaDisciplina(nota10, nota11, nota12, nArredondamento, nAnosDisciplina)
        End Function

    End Class
End Namespace
