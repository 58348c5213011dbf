' Bundles one student's row for a class and subject: identity and enrolment keys, the overall and
' per-subject situation, assessment type, several yes/no markers and year and grade values.
' Everything is filled through the single constructor, which needs all 26 values because there is
' no parameterless one. DataNascimento and IdAnoAlunoPelaIdade are the only properties it leaves
' at their defaults, for callers to assign afterwards.
Namespace DALDTOs
Public Class DTOAlunoDaTurmaEDisciplina
    Public Property PK_Aluno As Integer
    Public Property NomeAluno As String
    Public Property FK_Matricula As Integer
    Public Property Processo As Integer
    Public Property Ordem As Integer
    Public Property FK_Situacao As Integer
    Public Property AbreviaturaSituacao As String
    Public Property DescricaoSituacao As String
    Public Property TransitaDeAno As Boolean
    Public Property FK_LinhaMatricula As Integer
    Public Property FK_Turma As Integer
    Public Property FK_SituacaoDisciplina As Integer
    Public Property DescricaoSituacaoDisciplina As String
    ''' <summary>
    ''' Kept as text, like DataMatricula and DataSituacao; DataSituacaoData is the only situation
    ''' date stored as a real Date.
    ''' </summary>
    Public Property DataSituacaoDisciplina As String
    Public Property FK_TipoAvaliacao As Integer
    Public Property DataMatricula As String
    Public Property DataSituacao As String
    Public Property PIEF As Boolean
    Public Property NEE As Boolean
    Public Property FK_Disciplina As Integer
    Public Property FK_Ano As Integer
    Public Property CurriculoAlternativo As Boolean
    Public Property CEI As Boolean
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property DataSituacaoData As Date
    Public Property Grau As Integer
    ''' <summary>
    ''' The constructor does not set this, so it holds the default Date until assigned.
    ''' </summary>
    Public Property DataNascimento As Date
    Public Property IdAnoAlunoPelaIdade As Integer

    ''' <summary>
    ''' Argument order does not follow property order: descricaoSituacao comes second to last and
    ''' varGrau last, so a caller passing values positionally must match this list.
    ''' </summary>
    Public Sub New(pkAluno As Integer, nomeAluno As String, fkMatricula As Integer, processo As Integer, ordem As Integer, fkSituacao As Integer, abreviaturaSituacao As String, transita As Boolean, fkLinhaMatricula As Integer, fkTurma As Integer, fkSituacaoDisciplina As Integer, descricaoSituacaoDisciplina As String, dataSituacaoDisciplina As String, fkTipoAvaliacao As Integer, dataMatricula As String, dataSituacao As String, pief As Boolean, nee As Boolean, fkDisciplina As Integer, fkAno As Integer, curriculoalternativo As Boolean, cei As Boolean, fkGrupoOpcaoDisciplinar As Integer, dataSituacaoData As Date, descricaoSituacao As String, varGrau As Integer)
        Me.PK_Aluno = pkAluno
        Me.NomeAluno = nomeAluno
        Me.FK_Matricula = fkMatricula
        Me.Processo = processo
        Me.Ordem = ordem
        Me.FK_Situacao = fkSituacao
        Me.AbreviaturaSituacao = abreviaturaSituacao
        Me.TransitaDeAno = transita
        Me.FK_LinhaMatricula = fkLinhaMatricula
        Me.FK_Turma = fkTurma
        Me.FK_SituacaoDisciplina = fkSituacaoDisciplina
        Me.DescricaoSituacaoDisciplina = descricaoSituacaoDisciplina
        Me.DataSituacaoDisciplina = dataSituacaoDisciplina
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.DataMatricula = dataMatricula
        Me.DataSituacao = dataSituacao
        Me.PIEF = pief
        Me.NEE = nee
        Me.FK_Ano = fkAno
        Me.FK_Disciplina = fkDisciplina
        Me.CurriculoAlternativo = curriculoalternativo
        Me.CEI = cei
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.DataSituacaoData = dataSituacaoData
        ' Filled from the second-to-last argument, not beside AbreviaturaSituacao.
        Me.DescricaoSituacao = descricaoSituacao
        Me.Grau = varGrau
    End Sub
End Class
End Namespace
