Namespace DALDTOs
    Partial Public Class DTOAlunosFCT

        ''' <summary>Every FCT placement of the student in the class (empty when none), in the order they were recorded.</summary>
        Public Property _Estagio As List(Of DTOAlunosFCTEstagio)

        ''' <summary>The number the class lists show for the student: the process number or the class order number.</summary>
        Public Property NumOrdemTurma As Integer

    End Class

    ''' <summary>One FCT placement of a student (a MatriculaAlunoFCT row): company, its monitor and the supervising teacher.</summary>
    Public Class DTOAlunosFCTEstagio
        Public Property _PKMatriculaAlunoFCT As Integer
        Public Property _FKEmpresa As Integer
        Public Property _NomeEmpresa As String
        Public Property _FKMonitor As Integer
        Public Property _NomeMonitor As String
        Public Property _FKOrientador As Integer
        Public Property _NomeOrientador As String
    End Class
End Namespace
