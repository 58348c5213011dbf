' Carries enrolment data for secondary-level subjects between the data layer and its callers.
' DTOInformacaoMatricula holds one subject line across the three school years, with marks,
' situations, classes and a Validacao object per mark. It derives the subject code and the first
' year in which the student has the subject from those fields. DTOLinhaMatriculaRMC holds one
' enrolment line of a student with its TemRMC flag. Both are filled through positional
' constructors, and every value stays settable afterwards, so later writes change what the derived
' properties return.
Namespace DALDTOs

''' <summary>
''' One subject line of a student's enrolment; each year has its own mark, situation id and text,
''' class id and name and transit flag, suffixed 10, 11 or 12.
''' </summary>
Public Class DTOInformacaoMatricula

    Public Property Tipo As String
    Public Property Fk_Disciplina As Int32
    Public Property Fk_GrupoOpcaoDisciplinar As Int32
    Public Property Fk_TipoDisciplina As Int32
    Public Property Fk_HabilitacaoNota As Int32
    ''' <summary>
    ''' Marks are kept as text; AnoLetivoDisciplina treats a null, empty or whitespace-only mark as
    ''' no mark for that year.
    ''' </summary>
    Public Property Nota10 As String
    Public Property Nota11 As String
    Public Property Nota12 As String
    Public Property NotaCIF As String
    Public Property NotaExame As String
    Public Property NotaFinal As String
    Public Property DataConclusao As String
    Public Property ID_Sit10Ano As Int32
    Public Property Txt_Sit10Ano As String
    Public Property ID_Sit11Ano As Int32
    Public Property Txt_Sit11Ano As String
    Public Property ID_Sit12Ano As Int32
    Public Property Txt_Sit12Ano As String
    Public Property ID_Turma10Ano As Int32
    Public Property ID_Turma11Ano As Int32
    Public Property ID_Turma12Ano As Int32
    Public Property NomeTurma10Ano As String
    Public Property NomeTurma11Ano As String
    Public Property NomeTurma12Ano As String
    Public Property NomeDisciplina As String
    Public Property Fk_Curso As Int32
    Public Property Transita10Ano As Boolean
    Public Property Transita11Ano As Boolean
    Public Property Transita12Ano As Boolean
    Public Property Matriculado As Boolean
    Public Property EnsinoArticulado As Boolean
    Public Property TemExame As Boolean

    ''' <summary>
    ''' One Validacao per mark, paired by position with Nota10, Nota11, Nota12, NotaExame, NotaCIF
    ''' and NotaFinal.
    ''' </summary>
    Public Property vNota10Ano As Validacao
    Public Property vNota11Ano As Validacao
    Public Property vNota12Ano As Validacao
    Public Property vNotaExame As Validacao
    Public Property vCIF As Validacao
    Public Property vNotaFinal As Validacao

    ''' <summary>
    ''' The subject of the line, as the enrolment code matches it.
    ''' </summary>
    Public ReadOnly Property CodigoDisciplina As Int32
        Get
            ' Reads Fk_Disciplina on each call, so a later change to that property is seen here.
            Return Fk_Disciplina
        End Get
    End Property

    ''' <summary>
    ''' The first year (14, 15, 16: 10º, 11º, 12º) in which the student has the subject, by class or by mark; 0 when none.
    ''' </summary>
    Public ReadOnly Property AnoLetivoDisciplina As Int32
        Get
            ' Years are tested in order and the first hit wins, so later years don't matter once
            ' an earlier one has data; a class id of zero or below counts as no class. Example:
            ' ID_Turma10Ano = 0, Nota10 = " ", ID_Turma11Ano = 0, Nota11 = "13" gives 15, even if
            ' 12º also has a class.
            If ID_Turma10Ano > 0 OrElse Not String.IsNullOrWhiteSpace(Nota10) Then Return 14
            If ID_Turma11Ano > 0 OrElse Not String.IsNullOrWhiteSpace(Nota11) Then Return 15
            If ID_Turma12Ano > 0 OrElse Not String.IsNullOrWhiteSpace(Nota12) Then Return 16
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Arguments are positional and must follow this order; the constructor writes the
    ''' auto-property backing fields directly, one per argument, with EA going to EnsinoArticulado,
    ''' designacaoDisciplina to NomeDisciplina and idcurso to Fk_Curso.
    ''' </summary>
    Public Sub New(tipoDisciplina As String, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idHabilitacaoNota As Int32,
                   n10 As String, n11 As String, n12 As String, cif As String, nExame As String, nFinal As String, data As String,
                   idSit10 As Integer, txtSit10 As String, idSit11 As Integer, txtSit11 As String,
                   idSit12 As Integer, txtSit12 As String, idTurma10 As Int32, idTurma11 As Int32, idTurma12 As Int32,
                   txtTurma10 As String, txtTurma11 As String, txtTurma12 As String, designacaoDisciplina As String, idcurso As Integer,
                   EA As Boolean, transita10 As Boolean, transita11 As Boolean, transita12 As Boolean, estaMatriculado As Boolean, exame As Boolean,
                   valNota10 As Validacao, valNota11 As Validacao, valNota12 As Validacao, valNotaExame As Validacao, valCIF As Validacao, valNotaFinal As Validacao)
        _Tipo = tipoDisciplina
        _Fk_Disciplina = idDisciplina
        _Fk_GrupoOpcaoDisciplinar = idGrupo
        _Fk_TipoDisciplina = idTipo
        _Fk_HabilitacaoNota = idHabilitacaoNota
        _Nota10 = n10
        _Nota11 = n11
        _Nota12 = n12
        _NotaCIF = cif
        _NotaExame = nExame
        _NotaFinal = nFinal
        _DataConclusao = data
        _ID_Sit10Ano = idSit10
        _Txt_Sit10Ano = txtSit10
        _ID_Sit11Ano = idSit11
        _Txt_Sit11Ano = txtSit11
        _ID_Sit12Ano = idSit12
        _Txt_Sit12Ano = txtSit12
        _ID_Turma10Ano = idTurma10
        _ID_Turma11Ano = idTurma11
        _ID_Turma12Ano = idTurma12
        _NomeTurma10Ano = txtTurma10
        _NomeTurma11Ano = txtTurma11
        _NomeTurma12Ano = txtTurma12
        _NomeDisciplina = designacaoDisciplina
        _Fk_Curso = idcurso
        _EnsinoArticulado = EA
        _Transita10Ano = transita10
        _Transita11Ano = transita11
        _Transita12Ano = transita12
        _Matriculado = estaMatriculado
        _TemExame = exame
        _vNota10Ano = valNota10
        _vNota11Ano = valNota11
        _vNota12Ano = valNota12
        _vNotaExame = valNotaExame
        _vCIF = valCIF
        _vNotaFinal = valNotaFinal


    End Sub
End Class

''' <summary>
''' One enrolment line of a student, with the student's key and name and the TemRMC flag, which the
''' constructor fills from its temMoral argument.
''' </summary>
Public Class DTOLinhaMatriculaRMC

    Public Property Pk_Aluno As Integer
    Public Property Nome As String
    Public Property Pk_LinhaMatricula As Integer
    Public Property TemRMC As Boolean
    Public Property Fk_Matricula As Integer

    Public Sub New(idAluno As Integer, nomeAluno As String, idLinhaMatricula As Integer, temMoral As Boolean, idMatricula As Integer)
        _Pk_Aluno = idAluno
        _Nome = nomeAluno
        _Pk_LinhaMatricula = idLinhaMatricula
        _TemRMC = temMoral
        _Fk_Matricula = idMatricula
    End Sub

End Class
End Namespace
