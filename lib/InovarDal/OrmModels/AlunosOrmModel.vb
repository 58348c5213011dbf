Imports ServiceStack.DataAnnotations

Namespace AlunosOrmModel

    ''' <summary>A circular to students or guardians.</summary>
    Public Class Circular
        Inherits OrmBase
    End Class

    ''' <summary>A file attached to a circular.</summary>
    Public Class AnexosCircular
        Inherits OrmBase
    End Class

    ''' <summary>Who a circular is for: a class of an application, students (0) or guardians.</summary>
    Public Class CircularPublicoAlvo
        Inherits OrmBase

        Public Property FK_Turma As Integer
        Public Property Aplicacao As Integer
        Public Property TipoDePublicoAlvo As Integer
    End Class

    ''' <summary>The birthday e-mail settings (one row, Id 1).</summary>
    Public Class ConfMsgAniversario
        Inherits OrmBase

        Public Property HoraEnvio As Date?
        Public Property Assunto As String
        Public Property Mensagem As String
        Public Property MensagemEE As String
        Public Property BCC As String
        Public Property BCCDocente As Boolean
        Public Property IdAnexo As Integer?
        Public Property NomeAnexo As String
    End Class

    ''' <summary>A birthday e-mail sent (or tried) to a student.</summary>
    <[Alias]("D_EmailAniversarioAluno")>
    Public Class EmailAniversarioAluno
        Inherits OrmBase

        Public Property FK_Aluno As Integer
        Public Property Dia As Date
        Public Property EmailDe As String
        Public Property EmailPara As String
        Public Property BCC As String
        Public Property EnvioComSucesso As Boolean
        Public Property EnviadoParaEE As Boolean
        Public Property ErroEnvio As String
    End Class

    ''' <summary>A recovery exam of the artistic education for a discipline and year (IdGrau is the year's id).</summary>
    Public Class EpocaRecupProvaArtistico
        Inherits OrmBase

        Public Property IdDisciplina As Integer
        Public Property IdGrau As Integer

        ''' <summary>The artistic grade of the year: year id 10 is grade 2 (grade + 8 = year id).</summary>
        Public Function GetGrauPeloIdAno() As Integer
            Return IdGrau - 8
        End Function
    End Class

    ''' <summary>A student's registration for a recovery exam.</summary>
    Public Class EpocaRecupInscricaoArtistico
        Inherits OrmBase

        Public Property IdEpocaRecupProvaArtistico As Integer
        Public Property IdAluno As Integer
    End Class

End Namespace
