Namespace DAL
    Partial Public Class TurmaWebService

        ''' <summary>
        ''' The school year of the class (M_Turma.AnoLectivo, e.g. 2014 for 2014/2015); 0 when the class
        ''' does not exist or has none.
        ''' </summary>
        Public Function GetAnoLetivoTurma(ByVal IDTurma As Integer) As Integer
            Return DB.Select(Turma.Columns.AnoLectivo).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
