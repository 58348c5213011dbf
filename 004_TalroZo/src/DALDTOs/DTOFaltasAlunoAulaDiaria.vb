' Holds one record of integer IDs, a Date, student details and status texts, all exposed as public
' auto-properties. The constructor fills every property, and its last three parameters are
' optional: callers that omit them get HoraInicio and HoraTermo as empty strings and
' FK_MatrizModuloVocacional as 0. Clone rebuilds an instance through that same constructor.
Namespace DALDTOs
Public Class DTOFaltasAlunoAulaDiaria

    Public Property ID_FaltaMatriculaDiario As Integer
    Public Property ID_Matricula As Integer
    Public Property ID_TipoFalta As Integer
    Public Property Data As Date
    Public Property ID_Disciplina As Integer
    Public Property ID_LinhaMatricula As Integer
    Public Property NumOrdem As Integer
    Public Property FK_Aluno As Integer
    Public Property NomeAluno As String
    Public Property Idade As Integer
    Public Property SituacaoLinhaMatricula As String
    Public Property Processo As Integer
    Public Property FK_Turma As Integer
    Public Property FK_SituacaoDaMatricula As Integer
    Public Property SituacaoDaMatricula As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_MatrizModuloVocacional As Integer

    Public Sub New(ByVal IDFaltaMatricula As Integer, ByVal IDMatricula As Integer, ByVal IDTipoFalta As Integer, ByVal Data As Date, ByVal IDDisciplina As Integer, ByVal IDLinhaMatricula As Integer,
                   ByVal NumeroOrdemTurma As Integer, ByVal FKAluno As Integer, ByVal NomeDoAluno As String, ByVal IdadeAluno As Integer, ByVal SituacaoLinhaMatricula As String, ByVal NumeroProcesso As Integer,
                   ByVal FKTurma As Integer, ByVal fkSituacaoDaMatricula As Integer, ByVal situacaoDaMatricula As String, Optional ByVal horainicio As String = "", Optional ByVal horatermo As String = "", Optional ByVal fkMatrizModuloVocacional As Integer = 0)

        Me.ID_FaltaMatriculaDiario = IDFaltaMatricula
        Me.ID_Matricula = IDMatricula
        Me.ID_TipoFalta = IDTipoFalta
        ' VB names are case-insensitive, so several parameters (Data, SituacaoLinhaMatricula,
        ' situacaoDaMatricula, horainicio, horatermo) share a name with a property. On those lines
        ' the Me. prefix is what makes the assignment write the property instead of assigning the
        ' parameter to itself.
        Me.Data = Data
        Me.ID_Disciplina = IDDisciplina
        Me.ID_LinhaMatricula = IDLinhaMatricula
        Me.NumOrdem = NumeroOrdemTurma
        Me.FK_Aluno = FKAluno
        Me.NomeAluno = NomeDoAluno
        Me.Idade = IdadeAluno
        Me.SituacaoLinhaMatricula = SituacaoLinhaMatricula
        Me.Processo = NumeroProcesso
        Me.FK_Turma = FKTurma
        Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
        Me.SituacaoDaMatricula = situacaoDaMatricula
        Me.HoraInicio = horainicio
        Me.HoraTermo = horatermo
        Me.FK_MatrizModuloVocacional = fkMatrizModuloVocacional
    End Sub

    Public Function Clone() As DTOFaltasAlunoAulaDiaria
        ' Passes all 18 current values positionally, in the constructor's order. Every property is
        ' a value type or a String, so changing a property on the copy leaves the original
        ' unchanged. For example, setting a new HoraInicio on the clone does not alter the
        ' source's HoraInicio.
        Return New DTOFaltasAlunoAulaDiaria(ID_FaltaMatriculaDiario, ID_Matricula, ID_TipoFalta, Data, ID_Disciplina, ID_LinhaMatricula, NumOrdem, FK_Aluno, NomeAluno, Idade, SituacaoLinhaMatricula, Processo,
                                            FK_Turma, FK_SituacaoDaMatricula, SituacaoDaMatricula, HoraInicio, HoraTermo, FK_MatrizModuloVocacional)
    End Function
End Class
End Namespace
