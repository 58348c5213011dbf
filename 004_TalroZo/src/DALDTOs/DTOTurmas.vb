' Carries one school class between the data layer and its callers: its keys, display names,
' class-director attendance schedule, school year and teaching modality. Three of the constructors
' pass their values on to the nineteen-argument constructor, which sets every field they carry.
' That constructor is also the only one that changes AppItem_ from its default, based on the
' modality. Clone builds its copy through that same constructor. The two name helpers build
' display labels, one by plain joining and the other through NomeAnoEscolarService.
Imports MilaLia.Core.Services
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico

Namespace DALDTOs
Public Class DTOTurmas
    Implements ICloneable


    Public Property PK_Turma As Integer
    Public Property FK_Ano As Integer
    Public Property FK_EscolaAgrupamento As Integer

    Public Property NomeTurma As String
    Public Property AnoEscolar As String
    Public Property NomeAnoEscolarFinal As String

    Public Property NomeEscola As String
    Public Property MigrouTurmaNovoAno As Boolean
    Public Property FK_Curso As Integer
    Public Property Curso As String
    Public Property FK_DirectorTurma As Integer
    Public Property DiaSemanaAtende_DT As Integer
    Public Property FK_Gestor As Integer

    Public Property HoraInicioAtendimentoDT As String
    Public Property HoraTermoAtendimentoDT As String

    Public Property AnoLectivo As Integer

    ''' <summary>
    ''' Defaults to Regular, so objects from the two-argument constructor, or from any path that
    ''' passes no modality, count as regular teaching.
    ''' </summary>
    Public Property ModalidadeEnsino_ As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular
    Public Property IDQuestionarioCaracterizacao As String

    Public Property FK_SubDirectorTurma As Integer
    Public Property FK_ProfessorSecretario As Integer

    Public Property FK_NivelEnsino As Integer
    ''' <summary>
    ''' Starts as EnsinoBasico and is switched to EFA only by the full constructor when the modality
    ''' is Profissional.
    ''' </summary>
    Public Property AppItem_ As AppItem = AppItem.EnsinoBasico

    Public ReadOnly Property NomeTurmaComNomeAnoEscolar As String
        Get
            ' A Nothing year name joins as an empty string, so the label then starts with a space:
            ' Nothing, " " and "A" give " A".
            Return NomeAnoEscolarFinal & " " & NomeTurma
        End Get
    End Property

    ''' <summary>
    ''' Sets only the key and the name. The other integers stay 0, the strings stay Nothing, and the
    ''' modality stays Regular.
    ''' </summary>
    Public Sub New(pkTurma As Integer, nome As String)
        PK_Turma = pkTurma
        NomeTurma = nome
    End Sub

    Public Sub New(PKTurma As Integer, FKAno As Integer, FKEscolaAgrupamento As Integer, Turma As String, Ano As String, NomeFinalAnoEscolar As String, Escola As String, MigrouTurma As Boolean, FKCurso As Integer, NomeCurso As String, FKDirectorTurma As Integer, DiaSemanaAtendeDT As Integer, fkGestor As Integer, horainicioAtendimentoDT As String, horatermoAtendimentoDT As String, anoLectivo As Integer)
        ' Fills the missing values with Regular modality and 0 for both the sub-director and the
        ' secretary keys.
        Me.New(PKTurma, FKAno, FKEscolaAgrupamento, Turma, Ano, NomeFinalAnoEscolar, Escola, MigrouTurma, FKCurso, NomeCurso, FKDirectorTurma, DiaSemanaAtendeDT, fkGestor, horainicioAtendimentoDT, horatermoAtendimentoDT, anoLectivo, ModalidadeDeEnsino.Regular, 0, 0)
    End Sub

    Public Sub New(PKTurma As Integer, FKAno As Integer, FKEscolaAgrupamento As Integer, Turma As String, Ano As String, NomeFinalAnoEscolar As String, Escola As String, MigrouTurma As Boolean, FKCurso As Integer, NomeCurso As String, FKDirectorTurma As Integer, DiaSemanaAtendeDT As Integer, fkGestor As Integer, horainicioAtendimentoDT As String, horatermoAtendimentoDT As String, anoLectivo As Integer, fkSubDiretorTurma As Integer, fkProfessorSecretario As Integer)
        ' Adds the two staff keys but still fixes the modality at Regular.
        Me.New(PKTurma, FKAno, FKEscolaAgrupamento, Turma, Ano, NomeFinalAnoEscolar, Escola, MigrouTurma, FKCurso, NomeCurso, FKDirectorTurma, DiaSemanaAtendeDT, fkGestor, horainicioAtendimentoDT, horatermoAtendimentoDT, anoLectivo, ModalidadeDeEnsino.Regular, fkSubDiretorTurma, fkProfessorSecretario)
    End Sub

    ''' <summary>
    ''' Every other long constructor ends here, so a new field that must survive Clone has to be
    ''' added to this parameter list.
    ''' </summary>
    Public Sub New(PKTurma As Integer, FKAno As Integer, FKEscolaAgrupamento As Integer, Turma As String, Ano As String, NomeFinalAnoEscolar As String, Escola As String, MigrouTurma As Boolean, FKCurso As Integer, NomeCurso As String, FKDirectorTurma As Integer, DiaSemanaAtendeDT As Integer, fkGestor As Integer,
                   horainicioAtendimentoDT As String, horatermoAtendimentoDT As String, anoLectivo As Integer, Modalidade As ModalidadeDeEnsino, fkSubDiretorTurma As Integer, fkProfessorSecretario As Integer)

        PK_Turma = PKTurma
        FK_Ano = FKAno
        FK_EscolaAgrupamento = FKEscolaAgrupamento
        NomeTurma = Turma
        AnoEscolar = Ano
        Me.NomeAnoEscolarFinal = NomeFinalAnoEscolar
        NomeEscola = Escola
        MigrouTurmaNovoAno = MigrouTurma
        FK_Curso = FKCurso
        Curso = NomeCurso
        FK_DirectorTurma = FKDirectorTurma
        DiaSemanaAtende_DT = DiaSemanaAtendeDT
        FK_Gestor = fkGestor
        Me.HoraInicioAtendimentoDT = horainicioAtendimentoDT
        Me.HoraTermoAtendimentoDT = horatermoAtendimentoDT
        Me.AnoLectivo = anoLectivo
        ModalidadeEnsino_ = Modalidade
        ' Any modality other than Profissional leaves AppItem_ at its initial EnsinoBasico value.
        If ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional Then AppItem_ = AppItem.EFA
        FK_SubDirectorTurma = fkSubDiretorTurma
        FK_ProfessorSecretario = fkProfessorSecretario
    End Sub

    Public Sub New(PKTurma As Integer, FKAno As Integer, FKEscolaAgrupamento As Integer, Turma As String, Ano As String, NomeFinalAnoEscolar As String, Escola As String, MigrouTurma As Boolean, FKCurso As Integer, NomeCurso As String, FKDirectorTurma As Integer, DiaSemanaAtendeDT As Integer, fkGestor As Integer,
                   horainicioAtendimentoDT As String, horatermoAtendimentoDT As String, anoLectivo As Integer, Modalidade As ModalidadeDeEnsino)
        Me.New(PKTurma, FKAno, FKEscolaAgrupamento, Turma, Ano, NomeFinalAnoEscolar, Escola, MigrouTurma, FKCurso, NomeCurso, FKDirectorTurma, DiaSemanaAtendeDT, fkGestor, horainicioAtendimentoDT, horatermoAtendimentoDT, anoLectivo, Modalidade, 0, 0)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Because the copy is built through the constructor, AppItem_ is derived again from the
        ' modality rather than copied. FK_NivelEnsino and IDQuestionarioCaracterizacao are not
        ' constructor arguments, so they keep their defaults in the copy.
        Return New DTOTurmas(PK_Turma, FK_Ano, FK_EscolaAgrupamento, NomeTurma, AnoEscolar, Me.NomeAnoEscolarFinal, NomeEscola, MigrouTurmaNovoAno, FK_Curso, Curso, FK_DirectorTurma, DiaSemanaAtende_DT, FK_Gestor, HoraInicioAtendimentoDT, HoraTermoAtendimentoDT, AnoLectivo, ModalidadeEnsino_, FK_SubDirectorTurma, FK_ProfessorSecretario)
    End Function

    Public Function GetNomeTurmaComAno() As String
        ' With no final year name, the result is just the class name, and the service is not
        ' called.
        If String.IsNullOrEmpty(NomeAnoEscolarFinal) Then Return NomeTurma

        ' The abbreviation comes from the service using the year key, the school year and the
        ' stored name. For example, a returned "X" and a class "A" give "X - A".
        Dim nomeAno As String = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(FK_Ano, AnoLectivo, NomeAnoEscolarFinal)
        Return nomeAno & " - " & NomeTurma
    End Function

End Class
End Namespace
