Namespace SubSumarios
    ''' <summary>
    ''' A subject with lessons still without a summary: how many and on which dates.
    ''' </summary>
    Public Class Formula
        Public Property Disciplina As String
        Public Property Numero As Integer
        Public Property Datas As String

        Public Sub New(disciplina As String, numero As Integer, datas As String)
            Me.Disciplina = disciplina
            Me.Numero = numero
            Me.Datas = datas
        End Sub
    End Class
End Namespace
