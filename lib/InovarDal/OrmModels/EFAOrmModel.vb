Imports ServiceStack.DataAnnotations

Namespace EFAOrmModel

    ''' <summary>A class of adult education (EFA).</summary>
    <[Alias]("EFA_Turma")>
    Public Class Turma
        Inherits OrmBase

        Public Property IdEscola As Integer
        Public Property Designacao As String
        Public Property NomeReferencial As String
        Public Property IdTipologia As Integer
        Public Property Inicio As Date
        Public Property Fim As Date
        ''' <summary>The reference code of the course; empty when the class has no technological training.</summary>
        Public Property CodReferencial As String
        Public Property IdCursoProprio As Integer
        Public Property IdDocenteMediador As Integer
        ''' <summary>The foreign language of the class.</summary>
        Public Property LE As String
        Public Property Financiada As Boolean
        ''' <summary>The class's extra settings, as JSON by key.</summary>
        Public Property DadosExtra As String
        ''' <summary>The class is closed (its records read-only), as DALEducacaoFormacaoAdultos.Turma keeps it.</summary>
        Public Property Termo As Boolean
    End Class

    ''' <summary>A student's enrolment in an EFA class.</summary>
    <[Alias]("EFA_Matricula")>
    Public Class Matricula
        Inherits OrmBase

        Public Property IdTurma As Integer
        Public Property IdAluno As Integer
        Public Property IdEncarregadoEduc As Integer
        Public Property DataMatricula As Date
        Public Property Fk_Situacao As Integer
        Public Property EscalaoASE As String
        ''' <summary>The student's number in the class.</summary>
        Public Property NumOrdem As Integer
        ''' <summary>When the enrolment's situation was set, and when the student finished the course (unset: Nothing or a 1900 date).</summary>
        Public Property DataSituacao As Date?
        Public Property DataFinalizacaoCurso As Date?
        ''' <summary>A working value of the initial assessment, not stored.</summary>
        <Ignore>
        Public Property IdMatriculaModulo_Temp As Integer
    End Class

    ''' <summary>A module of a class: a school module, a UFCD or a module of the school's own course.</summary>
    <[Alias]("EFA_TurmaModulo")>
    Public Class TurmaModulo
        Inherits OrmBase

        Public Property IdTurma As Integer
        Public Property IdModuloEscolar As Integer
        Public Property IdModuloUFCD As Integer
        Public Property IdModuloProprio As Integer
    End Class

    ''' <summary>A teacher of a module of a class.</summary>
    <[Alias]("EFA_TurmaModuloProfessor")>
    Public Class TurmaModuloProfessor
        Inherits OrmBase

        Public Property IdTurmaModulo As Integer
        Public Property IdProfessor As Integer
    End Class

    ''' <summary>A student's result in a module of the class.</summary>
    <[Alias]("EFA_MatriculaModulo")>
    Public Class MatriculaModulo
        Inherits OrmBase

        Public Property IdMatricula As Integer
        Public Property IdModuloEscolar As Integer
        Public Property IdModuloUFCD As Integer
        Public Property IdModuloProprio As Integer
        Public Property Data As Date?
        Public Property Avaliacao As String
        Public Property Cerificado As Boolean
        ''' <summary>Credited from an earlier qualification; not graded in the class.</summary>
        Public Property Habilitacao As Boolean
    End Class

    ''' <summary>An area (discipline) of the school's own course.</summary>
    <[Alias]("EFA_CursoProprioArea")>
    Public Class CursoProprioArea
        Inherits OrmBase

        Public Property Descricao As String
        Public Property Sigla As String
    End Class

    ''' <summary>A module of the school's own course.</summary>
    <[Alias]("EFA_CursoProprioModulo")>
    Public Class CursoProprioModulo
        Inherits OrmBase

        Public Property IdCursoProprioArea As Integer
        Public Property Codigo As String
        Public Property Descricao As String
        Public Property Carga As Integer
    End Class

    ''' <summary>A lesson summary of an EFA class.</summary>
    <[Alias]("EFA_Sumario")>
    Public Class Sumario
        Inherits OrmBase

        Public Property IdTurma As Integer
        Public Property IdDisciplina As Integer
        Public Property IdModulo As Integer
        Public Property IdProfessor As Integer
        Public Property Data As Date
        Public Property Inicio As Date
        Public Property Fim As Date
        Public Property Texto As String
    End Class

    ''' <summary>A student's absence from a summarised lesson.</summary>
    <[Alias]("EFA_SumarioAusencia")>
    Public Class SumarioAusencia
        Inherits OrmBase

        Public Property IdSumario As Integer
        Public Property IdAluno As Integer
        Public Property IdModulo As Integer
        Public Property Justificada As Boolean
        Public Property Recuperada As Boolean
        ''' <summary>The hours missed (hh:mm), when not the whole lesson.</summary>
        Public Property HorasAusencia As String
    End Class

    ''' <summary>The summary settings of an EFA class, kept in its extra data.</summary>
    Public Class ConfigTurmaEFASumario
    End Class

End Namespace
