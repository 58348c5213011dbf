Namespace DALDTOs
Public Class DTOFalta
    Public Property PK_MatriculaFalta As Integer
    Public Property FK_Matricula As Integer
    Public Property FK_TipoFalta As Integer
    Public Property FK_Disciplina As Integer
    Public Property DataFalta As Date
    Public Property FK_LinhaMatricula As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_MatrizModuloVocacional As Integer


    ''' <summary>
    ''' Several Integer keys sit side by side, so callers must keep this order because a swapped key
    ''' compiles silently. HoraInicio and HoraTermo are stored as given, with no format or range
    ''' check.
    ''' </summary>
    Public Sub New(pkMatriculaFalta As Integer, fkMatricula As Integer, fkTipoFalta As Integer, fkDisciplina As Integer, dataFalta As Date, fkLinhaMatricula As Integer, horaInicio As String, horaTermo As String, fkMatrizModuloVocacional As Integer)
        Me.PK_MatriculaFalta = pkMatriculaFalta
        Me.FK_Matricula = fkMatricula
        Me.FK_TipoFalta = fkTipoFalta
        Me.FK_Disciplina = fkDisciplina
        Me.DataFalta = dataFalta
        Me.FK_LinhaMatricula = fkLinhaMatricula
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.FK_MatrizModuloVocacional = fkMatrizModuloVocacional

    End Sub
End Class
End Namespace

Namespace DALDTOs
''' <summary>
''' DTO para listar os dados relativos as faltas de um aluno 
''' </summary>
Public Class DTOFaltasAluno
    Public Property PK_MatriculaFalta As Integer
    Public Property FK_Matricula As Integer
    Public Property FK_TipoFalta As Integer
    Public Property DataFalta As DateTime
    Public Property TipoFalta As String
    Public Property SiglaFalta As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property PK_LinhaMatricula As Integer
    Public Property FK_MatrizModuloVocacional As Integer
    ''' <summary>
    ''' Not set by the constructor, so it stays Nothing until a caller assigns it afterwards.
    ''' </summary>
    Public Property nomeDisciplinaDaFalta As String

    ''' <summary>
    ''' The last argument fills FK_MatrizModuloVocacional despite its pk prefix.
    ''' </summary>
    Public Sub New(PKMatriculaFalta As Integer, FKMatricula As Integer, FKTipoFalta As Integer, Data As DateTime, NomeFalta As String, AbreviaturaFalta As String, horainicio As String, horatermo As String, pkLinhaMatricula As Integer, pkMatrizModuloVocacional As Integer)
        Me.PK_MatriculaFalta = PKMatriculaFalta
        Me.FK_Matricula = FKMatricula
        Me.FK_TipoFalta = FKTipoFalta
        Me.DataFalta = Data
        Me.TipoFalta = NomeFalta
        Me.SiglaFalta = AbreviaturaFalta
        Me.HoraInicio = horainicio
        Me.HoraTermo = horatermo
        Me.PK_LinhaMatricula = pkLinhaMatricula
        Me.FK_MatrizModuloVocacional = pkMatrizModuloVocacional
    End Sub
End Class
End Namespace

Namespace DALDTOs
Public Class DTOFaltasAlunoAula
    Public Property ID_FaltaMatricula() As Integer
    Public Property ID_Matricula() As Integer
    Public Property ID_TipoFalta() As Integer
    Public Property Data() As Date
    Public Property ID_Disciplina() As Integer
    Public Property ID_LinhaMatricula() As Integer
    Public Property NumOrdem As Integer
    Public Property FK_Aluno() As Integer
    Public Property NomeAluno As String
    Public Property Idade() As Integer
    Public Property SituacaoLinhaMatricula As String
    Public Property Processo As Integer
    Public Property FK_Turma() As Integer
    Public Property FK_SituacaoDaMatricula() As Integer
    Public Property SituacaoDaMatricula() As String
    Public Property DataSituacaoMatricula() As Date
    Public Property HoraInicio() As String
    Public Property HoraTermo() As String
    Public Property FK_MatrizModuloVocacional As Integer


    ''' <summary>
    ''' Arguments are positional and many adjacent ones are Integers, so two swapped keys still
    ''' compile without error. Clone passes them in this same order.
    ''' </summary>
    Public Sub New(IDFaltaMatricula As Integer, IDMatricula As Integer, IDTipoFalta As Integer, Data As Date, IDDisciplina As Integer, IDLinhaMatricula As Integer, NumeroOrdemTurma As Integer, FKAluno As Integer,
                   NomeDoAluno As String, IdadeAluno As Integer, SituacaoLinhaMatricula As String, NumeroProcesso As Integer, FKTurma As Integer, fkSituacaoDaMatricula As Integer, situacaoDaMatricula As String, dataSituacaoMatricula As Date, horaInicio As String, horaTermo As String, fkMatrizModuloVocacional As Integer)
        Me.ID_FaltaMatricula = IDFaltaMatricula
        Me.ID_Matricula = IDMatricula
        Me.ID_TipoFalta = IDTipoFalta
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
        Me.DataSituacaoMatricula = dataSituacaoMatricula
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo
        Me.FK_MatrizModuloVocacional = fkMatrizModuloVocacional
    End Sub

    ''' <summary>
    ''' Copies every property through the constructor in its parameter order. A property added to
    ''' this class must be added to both the constructor and this call, or clones lose it. Strings
    ''' are immutable and Date is a value type, so changing the copy never alters the original.
    ''' </summary>
    Public Function Clone() As DTOFaltasAlunoAula
        Return New DTOFaltasAlunoAula(Me.ID_FaltaMatricula, Me.ID_Matricula, Me.ID_TipoFalta, Me.Data, Me.ID_Disciplina, Me.ID_LinhaMatricula, Me.NumOrdem, Me.FK_Aluno,
                   Me.NomeAluno, Me.Idade, Me.SituacaoLinhaMatricula, Me.Processo, Me.FK_Turma, Me.FK_SituacaoDaMatricula, Me.SituacaoDaMatricula, Me.DataSituacaoMatricula, Me.HoraInicio, Me.HoraTermo, Me.FK_MatrizModuloVocacional)
    End Function
End Class
End Namespace
