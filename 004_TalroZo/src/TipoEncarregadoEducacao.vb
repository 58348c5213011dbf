''' <summary>The kind of a student's guardian (EncarregadoEducacao.Tipo).</summary>
Public Enum TipoEncarregadoEducacao As Integer
    ' 9 is the kind RecorrenteMatriculaService names "Encarregado de Educação"; ProfessorTurma, valued by no file, follows it
    EncarregadoEducacao = 9
    ProfessorTurma = 10
End Enum
