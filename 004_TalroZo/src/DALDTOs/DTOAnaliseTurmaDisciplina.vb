' Holds a subject id and name together with one Double value for each of three periods.
Namespace DALDTOs
    Public Class DTOAnaliseTurmaDisciplina
        Public Property FK_Disciplina As Integer
        Public Property NomeDisciplina As String
        Public Property Valor1P As Double
        Public Property Valor2P As Double
        Public Property Valor3P As Double

        ''' <summary>
        ''' The values val1 to val3 map to Valor1P to Valor3P in order.
        ''' </summary>
        Public Sub New(ByVal idDisciplina As Integer, ByVal nomeDisciplina As String, ByVal val1 As Double, ByVal val2 As Double, ByVal val3 As Double)
            _FK_Disciplina = idDisciplina
            _NomeDisciplina = nomeDisciplina
            _Valor1P = val1
            _Valor2P = val2
            _Valor3P = val3
        End Sub
    End Class
End Namespace
