' Holds one row for a student in a class: the student's enrolment line and their situation in one
' subject or module, as plain values with no logic beyond construction. The only constructor takes
' all nineteen values by position and stores each one. Callers must pass them in the declared
' order. Two Integer or two String arguments swapped by mistake still compile and end up in the
' wrong properties.
Namespace DALDTOs
    Public Class DTOAlunoDaTurmaEDisciplinaModulo
        Public Property PK_Aluno As Integer
        Public Property NomeAluno As String
        Public Property FK_Matricula As Integer
        Public Property Processo As Integer
        Public Property Ordem As Integer
        Public Property FK_Situacao As Integer
        Public Property DescricaoSituacao As String
        Public Property TransitaDeAno As Boolean
        Public Property FK_LinhaMatricula As Integer
        Public Property FK_Turma As Integer
        Public Property FK_SituacaoDisciplina As Integer
        Public Property DescricaoSituacaoDisciplina As String
        ''' <summary>
        ''' Dates here are kept as String exactly as supplied. Nothing parses or checks them, so
        ''' their format is whatever the caller produced.
        ''' </summary>
        Public Property DataSituacaoDisciplina As String
        Public Property FK_TipoAvaliacao As Integer
        Public Property DataMatricula As String
        Public Property DataSituacao As String
        Public Property PIEF As Boolean
        Public Property NEE As Boolean
        ''' <summary>
        ''' Filled from the constructor's isModulo argument. DTOAlunoDaTurmaEUnidadeCurricular
        ''' exposes the same value as IsModulo, so code moving data between the two classes must use
        ''' the matching name.
        ''' </summary>
        Public Property EModulo As Boolean

        Public Sub New(pkAluno As Integer,
                       nomeAluno As String,
                       fkMatricula As Integer,
                       processo As Integer,
                       ordem As Integer,
                       fkSituacao As Integer,
                       descricaoSituacao As String,
                       transita As Boolean,
                       fkLinhaMatricula As Integer,
                       fkTurma As Integer,
                       fkSituacaoDisciplina As Integer,
                       descricaoSituacaoDisciplina As String,
                       dataSituacaoDisciplina As String,
                       fkTipoAvaliacao As Integer,
                       dataMatricula As String,
                       dataSituacao As String,
                       pief As Boolean,
                       nee As Boolean,
                       isModulo As Boolean)
            ' Values are written to the auto-properties' backing fields rather than through the
            ' properties. This avoids the clash between parameters such as nomeAluno and
            ' properties such as NomeAluno, which Visual Basic treats as the same name.
            _PK_Aluno = pkAluno
            _NomeAluno = nomeAluno
            _FK_Matricula = fkMatricula
            _Processo = processo
            _Ordem = ordem
            _FK_Situacao = fkSituacao
            _DescricaoSituacao = descricaoSituacao
            _TransitaDeAno = transita
            _FK_LinhaMatricula = fkLinhaMatricula
            _FK_Turma = fkTurma
            _FK_SituacaoDisciplina = fkSituacaoDisciplina
            _DescricaoSituacaoDisciplina = descricaoSituacaoDisciplina
            _DataSituacaoDisciplina = dataSituacaoDisciplina
            _FK_TipoAvaliacao = fkTipoAvaliacao
            _DataMatricula = dataMatricula
            _DataSituacao = dataSituacao
            _PIEF = pief
            _NEE = nee
            _EModulo = isModulo
        End Sub
    End Class
End Namespace
