' Plain property classes with no behaviour that carry module enrolment rows and module listing
' rows. LinhaMatricula holds the grade, grade date and situation of one module line for one
' enrolment. ModuloAlunoDisciplina repeats those keys and adds module code, name, order,
' discipline, year and workload for each row.
Namespace EnsinoBasico.Vocacional.DTO


    Public Class LinhaMatricula

        Public Property Pk_LinhaMatriculaModuloVocacional As Integer
        Public Property Fk_LinhaMatricula As Integer
        Public Property Fk_MatrizModuloVocacional As Integer
        Public Property Fk_Matricula As Integer
        ''' <summary>
        ''' Grade text starts empty rather than Nothing, so a module without a grade reads as "".
        ''' </summary>
        Public Property Nota As String = ""
        Public Property NotaDescricao As String = ""   'Padrão na matricula do aluno
        ''' <summary>
        ''' DataNota is nullable to mark a missing grade date, while DataSituacao is a plain Date
        ''' whose unset value is the type's default.
        ''' </summary>
        Public Property DataNota As Date?
        Public Property Fk_Situacao As Integer
        Public Property DataSituacao As Date
        Public Property AvaliacaoID As Integer
        Public Property NotaPositiva As Boolean


    End Class

    Public Class ModuloAlunoDisciplina

        Public Property Pk_LinhaMatriculaModuloVocacional As Integer
        Public Property Fk_LinhaMatricula As Integer
        Public Property Fk_MatrizModuloVocacional As Integer
        Public Property CodigoModulo As String
        Public Property ModuloVocacional As String
        Public Property NumeroModuloVocacional As Integer
        ''' <summary>
        ''' This also starts empty, like Disciplina below, whereas CodigoModulo, ModuloVocacional
        ''' and Ano remain Nothing until assigned.
        ''' </summary>
        Public Property Nota As String = ""
        Public Property DataNota As Date?
        Public Property Pk_MatrizCurricular As Integer
        Public Property OrdemModulo As Integer
        Public Property FK_Situacao As Integer
        Public Property DataSituacao As Date
        Public Property Disciplina As String = ""
        Public Property AvaliacaoID As Integer
        Public Property FK_Ano As Integer
        Public Property Ano As String
        Public Property DisciplinaPratica As Boolean
        Public Property CargaHorariaModulo As Double

    End Class

End Namespace
