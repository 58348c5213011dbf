Namespace IdentOrmModel

    ' The three records of a student's certificate annex (EB230) are shown by no file but the print: tables named after
    ' the models in the Identificacao database, created when missing, with the columns the print reads.

    ''' <summary>What the three records share: the student, the school year and the project's description.</summary>
    Public MustInherit Class RegistoAlunoBase
        Inherits OrmBase

        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property Descricao As String
    End Class

    ''' <summary>A project recorded on a student's certificate in a school year.</summary>
    Public Class RegistoCertificadoAluno
        Inherits RegistoAlunoBase
    End Class

    ''' <summary>A citizenship and development project of a student in a school year, with its domain.</summary>
    Public Class RegistoCidadaniaDesenvolvimento
        Inherits RegistoAlunoBase
        Public Property Dominio As String
    End Class

    ''' <summary>An integrated learning of content and language (CLIL) project of a student in a school year: subject and qualitative mention.</summary>
    Public Class RegistoAprendizagemIntegradaConteudosLingua
        Inherits RegistoAlunoBase
        Public Property Disciplina As String
        Public Property MencaoQualitativa As String
    End Class

End Namespace
