Namespace EnsinoBasico
''' <summary>
''' One student's support in a subject and group. Inicio and Termo may be empty.
''' </summary>
Public Class AlunosApoioPorGrupo

    ''' <summary>
    ''' Nome do Grupo/Turma 
    ''' </summary>
    Public Property Grupo As String = ""

    ''' <summary>
    ''' Nome da Disciplina
    ''' </summary>
    Public Property Disciplina As String = ""

    ''' <summary>
    ''' tipo de apoio explicativo, ou estudo acompanhado
    ''' </summary>
    Public Property TipoApoio As String = ""

    ''' <summary>
    ''' Nome Completo do Aluno
    ''' </summary>
    Public Property NomeAluno As String = ""

    ''' <summary>
    ''' Número Processo
    ''' </summary>
    Public Property Processo As Integer

    ''' <summary>
    ''' Número identificador da disciplina
    ''' </summary>
    Public Property IDDisciplina As Integer

    ''' <summary>
    ''' Modalidade de ensino
    ''' </summary>
    Public Property ModalidadeEnsino As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular

    ''' <summary>
    ''' Inicio do apoio
    ''' </summary>
    Public Property Inicio As Date?

    ''' <summary>
    ''' Fim do apoio
    ''' </summary>
    Public Property Termo As Date?

    Public Function PrettyPrint() As String
        ' Example: "Art (7A - Profissional) Tutoring". The suffix appears only for Profissional,
        ' so Regular gives "Art (7A) Tutoring".
        Return String.Format("{0} ({1}{2}) {3}", Disciplina, Grupo, If(ModalidadeEnsino = ModalidadeDeEnsino.Profissional, " - Profissional", ""), TipoApoio)
    End Function
End Class
End Namespace
