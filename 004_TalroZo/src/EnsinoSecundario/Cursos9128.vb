Namespace EnsinoSecundario
''' <summary>
''' The secondary course whose internal code is 9128, the one Habilitacoes9128 reads the
''' qualifications of: its grades are kept apart in the exam and qualification exports.
''' </summary>
Public Class Cursos9128
    Public Const Codigo As Integer = 9128

    Public Shared Function IsCurso9128(codigoInterno As Integer) As Boolean
        Return codigoInterno = Codigo
    End Function
End Class
End Namespace
