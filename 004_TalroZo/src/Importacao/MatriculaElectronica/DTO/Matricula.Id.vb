Namespace Importacao.MatriculaElectronica.DTO
Partial Public Class Matricula

    Public Sub New()
    End Sub

    ''' <summary>
    ''' An application of the portal's integer enrolment id (the files of the first layout key it so),
    ''' kept as the id text the later layout reads.
    ''' </summary>
    Public Sub New(ByVal idMatricula As Integer)
        Aluno_ID_Matricula_Str = CStr(idMatricula)
    End Sub

End Class
End Namespace
