Namespace CalculoAverbSecundario

''' <summary>
''' The grading rules of the scientific-humanistic secondary courses that the other course plans share: a
''' subject's internal grade (CIF) and its final grade with the exam (CFD). The course plans themselves
''' (CarregaMatrizDoCurso) are not written here yet.
''' </summary>
Public Class MatrizSecCH

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The average of the subject's yearly grades (10th to 12th year), rounded to nArredondamento places; 0
    ''' when no year has a grade or the years with a grade are not the subject's years (a year marked "E" or
    ''' "E)" is not expected). The same rule as the articulated courses'.
    ''' </summary>
    Public Shared Function CalculaCIFDaDisciplina(nota10 As String, nota11 As String, nota12 As String, nArredondamento As Integer, nAnosDisciplina As Integer) As Double
        Return MatrizSecArticulado.CalculaCIFDaDisciplina(nota10, nota11, nota12, nArredondamento, nAnosDisciplina)
    End Function

    ''' <summary>
    ''' The final grade of a subject with an exam: the CIF rounded to a whole grade weighs 70% and the exam 30%
    ''' (75% and 25% when the exam weighs 25%), the sum rounded halves up.
    ''' </summary>
    Public Shared Function CalculaCFDComExame(cif As Decimal, notaExame As Decimal, Optional ponderacaoExame25 As Boolean = False) As Integer
        Dim pesoExame As Decimal = If(ponderacaoExame25, 0.25D, 0.3D)
        Dim parteCIF As Decimal = Math.Round(cif, MidpointRounding.AwayFromZero) * (1D - pesoExame)
        Return Convert.ToInt32(Math.Round(parteCIF + notaExame * pesoExame, MidpointRounding.AwayFromZero))
    End Function

End Class
End Namespace
