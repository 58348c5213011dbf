Namespace DAL
Partial Public Class ProfessorService

    ''' <summary>
    ''' The teachers with classes in the school year (DaListaProfessoresAnoLectivo); with soDaEscola only those of the
    ''' school given (their Fk_Escola).
    ''' </summary>
    Function DaListaProfessoresAnoLectivo(AnoLectivo As Integer, IDEscola As Integer, soDaEscola As Boolean) As DataTable
        Dim dt = DaListaProfessoresAnoLectivo(AnoLectivo, IDEscola)
        ' every caller passes False (all the year's teachers, as the two-argument read gives them)
        If Not soDaEscola Then Return dt
        For Each r As DataRow In dt.Select()
            If New Professor(CInt(r("IDProfessor"))).Fk_Escola <> IDEscola Then r.Delete()
        Next
        dt.AcceptChanges()
        Return dt
    End Function

End Class
End Namespace
