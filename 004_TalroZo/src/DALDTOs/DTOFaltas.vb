' Holds absence data as plain records passed between the data layer and its callers: student
' absences by lesson and enrolment line, and staff absences grouped under absence kinds. Every
' class only stores values, and each constructor copies its arguments into auto-properties with no
' checks, conversion or shared state. DTOFaltas links to DTOFaltasFuncionario items through its
' Faltas list, and DTOFaltasAlunoAula can copy itself with Clone. Times, and several staff dates,
' are kept as strings, so their format is whatever the code filling them supplies.
Namespace DALDTOs
''' <summary>
''' One student absence row, keyed by its own id and pointing by integer keys to the enrolment,
''' absence type, subject, enrolment line and vocational module matrix.
''' </summary>
Public Class DTOFalta
    Public Property PK_MatriculaFalta As Integer
    Public Property FK_Matricula As Integer
    Public Property FK_TipoFalta As Integer
    Public Property FK_Disciplina As Integer
    Public Property DataFalta As Date
    Public Property FK_LinhaMatricula As Integer
    ''' <summary>
    ''' The start and end times are plain strings, so nothing here checks that the start comes
    ''' before the end or that either can be parsed.
    ''' </summary>
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_MatrizModuloVocacional As Integer


    ''' <summary>
    ''' Arguments are assigned by position, and most of them are Integer, so swapping two keys in a
    ''' call still compiles but stores each value in the wrong property.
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
    ''' The constructor never sets this property, so it stays Nothing until a caller assigns it
    ''' after construction.
    ''' </summary>
    Public Property nomeDisciplinaDaFalta As String

    ''' <summary>
    ''' The parameter pkMatrizModuloVocacional goes into FK_MatrizModuloVocacional, and
    ''' pkLinhaMatricula goes into PK_LinhaMatricula. Data is stored as DataFalta. NomeFalta and
    ''' AbreviaturaFalta fill TipoFalta and SiglaFalta.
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
''' <summary>
''' One student's absence in a lesson, joined with that student's details: class order number, name,
''' age, process number, class, and the state and date of the enrolment.
''' </summary>
Public Class DTOFaltasAlunoAula
    Public Property ID_FaltaMatricula() As Integer
    Public Property ID_Matricula() As Integer
    Public Property ID_TipoFalta() As Integer
    Public Property Data() As Date
    Public Property ID_Disciplina() As Integer
    Public Property ID_LinhaMatricula() As Integer
    ''' <summary>
    ''' NumOrdem comes from the NumeroOrdemTurma argument, and Processo from NumeroProcesso, so
    ''' their names differ from the constructor's.
    ''' </summary>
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
    ''' Nineteen arguments in a fixed order; Clone passes them in this same order, so any change to
    ''' this list has to be made in Clone as well.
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
    ''' Builds a new instance by passing every current property back through the constructor. Every
    ''' property is a value type or a String, and strings cannot be changed in place, so editing the
    ''' copy leaves the original untouched.
    ''' </summary>
    Public Function Clone() As DTOFaltasAlunoAula
        Return New DTOFaltasAlunoAula(Me.ID_FaltaMatricula, Me.ID_Matricula, Me.ID_TipoFalta, Me.Data, Me.ID_Disciplina, Me.ID_LinhaMatricula, Me.NumOrdem, Me.FK_Aluno,
                   Me.NomeAluno, Me.Idade, Me.SituacaoLinhaMatricula, Me.Processo, Me.FK_Turma, Me.FK_SituacaoDaMatricula, Me.SituacaoDaMatricula, Me.DataSituacaoMatricula, Me.HoraInicio, Me.HoraTermo, Me.FK_MatrizModuloVocacional)
    End Function
End Class
End Namespace

Namespace DALDTOs
''' <summary>
''' A kind of staff absence: its key, letter, description and ministry code.
''' </summary>
Public Class DTOFaltas
    Public Property PK_Falta As Integer
    Public Property Letra As String
    Public Property Descr As String
    Public Property CodME As Integer
    ''' <summary>
    ''' The absences of this kind (the callers building the list of kinds leave it Nothing).
    ''' </summary>
    Public Property Faltas As List(Of DTOFaltasFuncionario)

    ''' <summary>
    ''' The faltas list is stored as the same reference, so later changes to the caller's list show
    ''' up in Faltas.
    ''' </summary>
    Public Sub New(pkFalta As Integer, letra As String, descr As String, codME As Integer, faltas As List(Of DTOFaltasFuncionario))
        Me.PK_Falta = pkFalta
        Me.Letra = letra
        Me.Descr = descr
        Me.CodME = codME
        Me.Faltas = faltas
    End Sub
End Class

''' <summary>
''' One absence of a staff member: the kind, the day and time, its justification (web, medical
''' certificate, agreement), whether granted and reported, half-day and hours, and the health code.
''' </summary>
Public Class DTOFaltasFuncionario
    Public Property PK_FaltaFuncionario As Integer
    Public Property FK_Falta As Integer
    Public Property Letra As String
    Public Property Descr As String
    ''' <summary>
    ''' DataFalta, DataDeferido, DataInformServico and MesFalta are strings, not dates, so sorting
    ''' or comparing them follows text order. For example, "10/01" sorts before "9/01".
    ''' </summary>
    Public Property DataFalta As String
    Public Property Tempo As Integer
    Public Property Justificada As Boolean
    Public Property JustificacaoWeb As Boolean
    ''' <summary>
    ''' FaltaSegDia, MeioDia and FaltaComponenteLetiva are independent flags, and nothing here keeps
    ''' them consistent with Tempo or Horas.
    ''' </summary>
    Public Property FaltaSegDia As Boolean
    Public Property Deferido As Boolean
    Public Property DataDeferido As String
    Public Property InformServicos As String
    Public Property DataInformServico As String
    ''' <summary>
    ''' Selecionado is set only through the constructor or by direct assignment; no logic in this
    ''' class depends on it.
    ''' </summary>
    Public Property Selecionado As Boolean
    Public Property MeioDia As Boolean
    Public Property Horas As Integer
    Public Property IDConvencao As Integer
    Public Property TipoConvencao As String
    Public Property Convencao As String
    Public Property NConvencao As String
    ''' <summary>
    ''' The convention fields (IDConvencao, TipoConvencao, Convencao, NConvencao) and CedulaMedico
    ''' are stored side by side without any rule that only one kind of justification is filled.
    ''' </summary>
    Public Property CedulaMedico As String
    Public Property Motivo As String
    Public Property MesFalta As String
    Public Property FaltaComponenteLetiva As Boolean
    Public Property CsaudeCodigo As String
    Public Property CsaudeDescricao As String

    ''' <summary>
    ''' There are twenty-six arguments, one for each property in declaration order. Booleans and
    ''' strings alternate, so a call that shifts one argument can still compile and silently
    ''' mislabel fields such as Deferido or JustificacaoWeb.
    ''' </summary>
    Public Sub New(pkFaltaFuncionario As Integer, fkFalta As Integer, letra As String, descr As String, dataFalta As String, tempo As Integer, justificada As Boolean,
                   justificacaoWeb As Boolean, faltaSegDia As Boolean, deferido As Boolean, dataDeferido As String, informServicos As String, dataInformServico As String,
                   selecionado As Boolean, meioDia As Boolean, horas As Integer, idConvencao As Integer, tipoConvencao As String, convencao As String, nConvencao As String,
                   cedulaMedico As String, motivo As String, mesFalta As String, faltaComponenteLetiva As Boolean, csaudeCodigo As String, csaudeDescricao As String)
        Me.PK_FaltaFuncionario = pkFaltaFuncionario
        Me.FK_Falta = fkFalta
        Me.Letra = letra
        Me.Descr = descr
        Me.DataFalta = dataFalta
        Me.Tempo = tempo
        Me.Justificada = justificada
        Me.JustificacaoWeb = justificacaoWeb
        Me.FaltaSegDia = faltaSegDia
        Me.Deferido = deferido
        Me.DataDeferido = dataDeferido
        Me.InformServicos = informServicos
        Me.DataInformServico = dataInformServico
        Me.Selecionado = selecionado
        Me.MeioDia = meioDia
        Me.Horas = horas
        Me.IDConvencao = idConvencao
        Me.TipoConvencao = tipoConvencao
        Me.Convencao = convencao
        Me.NConvencao = nConvencao
        Me.CedulaMedico = cedulaMedico
        Me.Motivo = motivo
        Me.MesFalta = mesFalta
        Me.FaltaComponenteLetiva = faltaComponenteLetiva
        Me.CsaudeCodigo = csaudeCodigo
        Me.CsaudeDescricao = csaudeDescricao
    End Sub
End Class
End Namespace
