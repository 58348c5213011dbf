Namespace Semestres
    ''' <summary>
    ''' One student's grades in one subject of an enrolment (semester evaluation): the subject and
    ''' enrolment line, the student's special conditions, the situation of the line and of the
    ''' enrolment (id, description, abbreviation), the exam grades and, filled in afterwards, the
    ''' final, CIF and CFD grades, the secondary qualifications grades and the list row fields.
    ''' </summary>
    Public Class DTOAlunoNotasFaltasDisciplina
        Public Property PK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property IDTipoDisciplina As Integer
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        Public Property IdLinhaMatricula As Integer
        Public Property TransitaDeAno As Boolean
        Public Property PIEF As Boolean
        Public Property NEE As Boolean
        Public Property CEI As Boolean
        Public Property CurriculoAlternativo As Boolean
        Public Property FK_TipoAvaliacao As Integer
        Public Property FK_Nivel As Integer
        Public Property FK_SituacaoLinhaMatricula As Integer
        Public Property DescricaoSituacaoLinha As String
        Public Property SituacaoLinha As String
        Public Property FK_SituacaoDaMatricula As Integer
        Public Property DescricaoSituacao As String
        Public Property Situacao As String
        Public Property NotaExame As String
        Public Property NotaExameFaseDois As String
        Public Property Externo As Boolean
        Public Property AdmitidoExameCasosEspeciais As Boolean

        Public Property NomeDisciplina As String
        Public Property AdicaoCurricular As Boolean
        Public Property Data As String
        Public Property Ordem As Integer
        Public Property Processo As Integer
        Public Property Aluno As String
        Public Property Turno As String
        Public Property NotaFinal As String
        Public Property NotaCIF As String
        Public Property NotaCFD As String
        Public Property AverbamentoDisciplina As String
        Public Property ExameExterno1F As Integer
        Public Property ExameExterno2F As Integer
        Public Property HabilNota10 As String
        Public Property HabilNota11 As String
        Public Property HabilNota12 As String
        Public Property HabilNotaExame As String
        Public Property HabilNotaFinal As String

        ''' <summary>The grades of the subject at each assessment moment asked for, in the moments' order.</summary>
        Public Property Avaliacoes As New List(Of DTONotasFaltasMomento)

        ''' <summary>The subject and its option group under the names the loaders read.</summary>
        Public ReadOnly Property IdDisciplina As Integer
            Get
                Return PK_Disciplina
            End Get
        End Property

        Public ReadOnly Property IdGrupoOpcaoDisciplinar As Integer
            Get
                Return FK_GrupoOpcaoDisciplinar
            End Get
        End Property

        ''' <summary>
        ''' The situation arguments come as id, description, abbreviation: first of the enrolment
        ''' line, then of the enrolment.
        ''' </summary>
        Public Sub New(pkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, pkAluno As Integer, pkMatricula As Integer, idLinhaMatricula As Integer,
                       transitaDeAno As Boolean, pief As Boolean, nee As Boolean, cei As Boolean, curriculoAlternativo As Boolean, fkTipoAvaliacao As Integer, fkNivel As Integer,
                       fkSituacaoLinhaMatricula As Integer, descricaoSituacaoLinha As String, situacaoLinha As String,
                       fkSituacaoDaMatricula As Integer, descricaoSituacao As String, situacao As String,
                       notaExame As String, notaExameFaseDois As String, externo As Boolean, admitidoExameCasosEspeciais As Boolean)
            Me.PK_Disciplina = pkDisciplina
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.IDTipoDisciplina = idTipoDisciplina
            Me.PK_Aluno = pkAluno
            Me.PK_Matricula = pkMatricula
            Me.IdLinhaMatricula = idLinhaMatricula
            Me.TransitaDeAno = transitaDeAno
            Me.PIEF = pief
            Me.NEE = nee
            Me.CEI = cei
            Me.CurriculoAlternativo = curriculoAlternativo
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.FK_Nivel = fkNivel
            Me.FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula
            Me.DescricaoSituacaoLinha = descricaoSituacaoLinha
            Me.SituacaoLinha = situacaoLinha
            Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me.DescricaoSituacao = descricaoSituacao
            Me.Situacao = situacao
            Me.NotaExame = notaExame
            Me.NotaExameFaseDois = notaExameFaseDois
            Me.Externo = externo
            Me.AdmitidoExameCasosEspeciais = admitidoExameCasosEspeciais
        End Sub
    End Class
End Namespace
