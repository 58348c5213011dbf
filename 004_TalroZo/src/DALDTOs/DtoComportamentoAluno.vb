' Holds one behaviour record for a student's enrolment: keys to student, class, subject, teacher
' and disciplinary entries, plus a grade with its legend and positive flag. The constructors form
' a chain, and both overloads with arguments feed defaults into the full constructor, which is the
' only one that assigns anything. Class, year, student name, school-year and user properties are
' set by no constructor and must be assigned afterwards.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOComportamentoAluno
    Public Property Pk_MatriculaComportamentoAluno As Integer
    Public Property Fk_Matricula As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Disciplina As Integer
    Public Property Fk_Professor As Integer
    Public Property Grau As Integer
    Public Property Data As DateTime
    Public Property Comportamento As String
    Public Property DisponivelEE As Boolean
    Public Property Fk_RegistoDT As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property ConhecimentoDirecao As Boolean
    Public Property FK_RegistoDisciplinar As Integer

    Public Property AppItem As AppItem
    Public Property ProfessorNome As String
    Public Property ProfessorNomeReduzido As String
    Public Property Nome_Disciplina As String
    Public Property LegendaDoGrau As String

    Public Property FK_Ano As Integer
    Public Property Turma As String
    Public Property TurmaAno As String
    'Identificação do aluno
    Public Property AlunoNome As String
    Public Property AlunoProcesso As Integer
    Public Property AnoLetivo As Integer

    Public Property Grau_Positivo As Boolean
    Public Property Grau_Descricao As String

    ''' <summary>
    ''' Leaves every property at its type default, so an object can be built entirely through
    ''' property setters or initializers.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Starts a new record for an enrolment, teacher, subject and student by passing these values
    ''' into the full constructor: key 0, empty texts, grade 0, DateTime's default value (year 1),
    ''' False for every flag and 0 for the DT and disciplinary links.
    ''' </summary>
    Public Sub New(FKMatricula As Integer, FKProfessor As Integer, FKDisciplina As Integer, pkAluno As Integer, Optional appItem As AppItem = AppItem.Inovar)
        Me.New(0, FKMatricula, "", 0, New DateTime(), FKProfessor, "", FKDisciplina, "", False, 0, "", "", pkAluno, False, 0, False, String.Empty, appItem)
    End Sub
    ''' <summary>
    ''' Copies each argument into its property, with two renamings: NomeProfessor goes into
    ''' ProfessorNomeReduzido, so ProfessorNome stays unset, and pkAluno fills FK_Aluno. appItem is
    ''' AppItem.Inovar when omitted.
    ''' </summary>
    Public Sub New(PKMatriculaComportamentoAluno As Integer, FKMatricula As Integer, DescricaoComportamento As String, GrauComportamento As Integer, DataRegisto As DateTime, FKProfessor As Integer, NomeProfessor As String, FKDisciplina As Integer, NomeDisciplina As String, disponivelEE As Boolean, idRegistoDT As Integer, horaInicio As String, horaTermo As String, pkAluno As Integer, conhecimentoDirecao As Boolean, fk_RegistoDisciplinar As Integer, grau_Positivo As Boolean, grau_descricao As String, Optional appItem As AppItem = AppItem.Inovar)
        Me.Fk_RegistoDT = idRegistoDT
        Me.Pk_MatriculaComportamentoAluno = PKMatriculaComportamentoAluno
        Me.Fk_Matricula = FKMatricula
        Me.Comportamento = DescricaoComportamento
        Me.Grau = GrauComportamento
        Me.Data = DataRegisto
        Me.Fk_Professor = FKProfessor
        Me.ProfessorNomeReduzido = NomeProfessor
        Me.FK_Disciplina = FKDisciplina
        Me.Nome_Disciplina = NomeDisciplina
        Me.DisponivelEE = disponivelEE
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.FK_Aluno = pkAluno
        Me.ConhecimentoDirecao = conhecimentoDirecao
        Me.FK_RegistoDisciplinar = fk_RegistoDisciplinar
        Me.Grau_Positivo = grau_Positivo
        Me.Grau_Descricao = grau_descricao

        Me.AppItem = appItem
    End Sub
    ''' <summary>
    ''' Works like the full constructor but takes no conhecimentoDirecao or fk_RegistoDisciplinar
    ''' argument, and passes False and 0 for them.
    ''' </summary>
    Public Sub New(PKMatriculaComportamentoAluno As Integer, FKMatricula As Integer, DescricaoComportamento As String, GrauComportamento As Integer, DataRegisto As DateTime, FKProfessor As Integer, NomeProfessor As String, FKDisciplina As Integer, NomeDisciplina As String, disponivelEE As Boolean, idRegistoDT As Integer, horaInicio As String, horaTermo As String, pkAluno As Integer, grau_Positivo As Boolean, grau_descricao As String, Optional appItem As AppItem = AppItem.Inovar)
        Me.New(PKMatriculaComportamentoAluno, FKMatricula, DescricaoComportamento, GrauComportamento, DataRegisto, FKProfessor, NomeProfessor, FKDisciplina, NomeDisciplina, disponivelEE, idRegistoDT, horaInicio, horaTermo, pkAluno, False, 0, grau_Positivo, grau_descricao, appItem)
    End Sub

    ''' <summary>
    ''' No constructor sets Local, IdUtilizador or Utilizador. IdUtilizador is nullable, so Nothing
    ''' stays distinct from 0.
    ''' </summary>
    Public Property Local As String
    Public Property IdUtilizador As Integer?
    Public Property Utilizador As String

End Class

End Namespace
