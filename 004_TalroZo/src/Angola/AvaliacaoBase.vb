' Defines an abstract base for grade services, plus the data holders those services exchange. It
' is generic over the per-student row type, the activity type serialized into each evaluation, and
' the per-discipline grade type. Subclasses supply listing and saving for a whole class or a
' single enrolment. The base reads and writes one enrolment's grade for one discipline, option
' group and period through the V3 evaluations API. The option-group id travels as JSON in the
' evaluation's Actividade field, so reading and writing must use the same
' TActividadeParaAvaliacaoBase type for filtering to match.
Imports System.Data
Imports InovarDal.DALENSINOBASICO
Imports BriteRix.DALPROFISSIONAL
Imports InovarDal
Imports InovarRecorrenteDAL.DALRECORRENTE
Imports System.Linq
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Shared
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text
Imports ServiceStack
Imports TalroZo.EnsinoBasico

Namespace Angola

    ''' <summary>
    ''' The New constraint on TActividadeParaAvaliacaoBase lets the base create it when saving and
    ''' deserialize it from JSON when filtering.
    ''' </summary>
    Public MustInherit Class AvaliacaoBase(Of TPorAlunoEPeriodos, TActividadeParaAvaliacaoBase As {ActividadeParaAvaliacaoBase, New}, TAvaliacaoDisciplina As {New})
        Implements IAvaliacao(Of TPorAlunoEPeriodos)

        Public MustOverride Sub GravarQualitativo(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of TPorAlunoEPeriodos), user As String, ip As String, idEscola As Integer, idMatriz As Integer, idAno As Integer) Implements IAvaliacao(Of TPorAlunoEPeriodos).GravarQualitativo

        Public MustOverride Sub Gravar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, professorId As Integer, avaliacoes As IEnumerable(Of TPorAlunoEPeriodos), user As String, ip As String) Implements IAvaliacao(Of TPorAlunoEPeriodos).Gravar

        Public MustOverride Function Listar(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of TPorAlunoEPeriodos) Implements IAvaliacao(Of TPorAlunoEPeriodos).Listar

        Public MustOverride Function ListarComFaltas(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer) As List(Of TPorAlunoEPeriodos) Implements IAvaliacao(Of TPorAlunoEPeriodos).ListarComFaltas


        Public MustOverride Function ListarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer) As List(Of TAvaliacaoDisciplina)

        Public MustOverride Sub GravarAvaliacaoMatricula(matriculaId As Integer, periodo As Integer, professorId As Integer, notas As List(Of TAvaliacaoDisciplina), user As String, ip As String)

        Public MustOverride Function GetDisciplinaAvaliar(av1 As MilaLia.Avaliacoes.V3.Avaliacao, av2 As MilaLia.Avaliacoes.V3.Avaliacao, av3 As MilaLia.Avaliacoes.V3.Avaliacao, dtFaltas1 As DataTable, dtFaltas2 As DataTable, dtFaltas3 As DataTable, idMatricula As Integer, idDisciplina As Integer, idGrupo As Integer, disciplina As String, componente As String) As DisciplinaAvaliar Implements IAvaliacao.GetDisciplinaAvaliar

        ''' <summary>
        ''' Looks up the enrolment to get its student and class, fetches every evaluation for that
        ''' pair, then narrows them to one discipline, period and option group.
        ''' </summary>
        Public Function ListarAvaliacaoMatriculaDisciplina(matriculaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, periodo As Integer) As AvaliacaoMatricula
            Dim api = New MilaLia.Avaliacoes.V3.API("", AppItem.SILVIA)
            Dim mat As New GalmelioDal.DALENSINOBASICO.Matricula(matriculaId)
            Dim lista = (api.ListarAvaliacoesDoAlunoETurma(CStr(mat.Fk_Aluno), CStr(mat.Fk_Turma))).ToList()
            ' Discipline and period are compared as strings, so disciplinaId 12 and periodo 2 keep
            ' only records with Disciplina "12" and Momento "2". Because OrElse short-circuits,
            ' the Actividade JSON is parsed only for records that already match discipline and
            ' period.
            lista.RemoveAll(
                Function(x) Not (x.Disciplina = CStr(disciplinaId) AndAlso x.Momento = CStr(periodo)) OrElse _
                            Not x.Actividade.FromJson(Of TActividadeParaAvaliacaoBase)().GrupoOpcaoDisciplinarId = _
                            grupoOpcaoDisciplinarId)

            ' With no match the caller gets Valor and Descricao as "", Positiva False and Id 0.
            If lista.Count = 0 Then
                Return New AvaliacaoMatricula()
            End If

            Dim u As New GLOBAL_.UtilService

            ' If several records match, only the first one in API order is returned.
            Dim valor As New AvaliacaoMatricula()
            valor.Valor = lista.First().NotaValor
            valor.Descricao = lista.First().NotaDescricao
            valor.Positiva = lista.First().NotaPositiva
            valor.Id = lista.First().Id

            Return valor
        End Function

        ''' <summary>
        ''' Saves one grade for an enrolment, discipline, option group and period, deriving the
        ''' student, level, class and school year from the enrolment and its class.
        ''' </summary>
        Public Sub GravarAvaliacaoMatriculaDisciplina(matriculaId As Integer, disciplinaId As Integer, _
                                                       grupoOpcaoDisciplinarId As Integer, periodo As Integer, _
                                                       professorId As Integer, nota As AvaliacaoMatricula, _
                                                       user As String, ip As String)
            Dim api = New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), AppItem.SILVIA)
            Dim mat As New GalmelioDal.DALENSINOBASICO.Matricula(matriculaId)
            Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(mat.Fk_Turma)

            ' Actividade holds only the option-group id, with MAC at its default. This is the
            ' value ListarAvaliacaoMatriculaDisciplina filters on, so a grade saved here can be
            ' read back by it. Id comes from the nota, which normally carries the Id returned by
            ' that lookup.
            Dim au As New MilaLia.Avaliacoes.V3.Avaliacao With {
                    .Actividade =
                        (New TActividadeParaAvaliacaoBase With {.GrupoOpcaoDisciplinarId = grupoOpcaoDisciplinarId}).ToJson(),
                    .Aluno = CStr(mat.Fk_Aluno),
                    .Ano = CStr(mat.Fk_Nivel),
                    .AnoLectivo = turma.AnoLectivo,
                    .Disciplina = CStr(disciplinaId),
                    .Id = nota.Id,
                    .Momento = CStr(periodo),
                    .NotaDescricao = nota.Descricao,
                    .NotaValor = nota.Valor,
                    .Professor = CStr(professorId),
                    .Turma = CStr(mat.Fk_Turma),
                    .AplicacaoOrigem = AppItem.SILVIA,
                    .Matricula = mat.Pk_Matricula.ToString()
               }
            ' The returned id is written back into nota.Id, so the caller's object holds the
            ' stored record's id after saving.
            nota.Id = api.GravarAvaliacao(au)
        End Sub

        ''' <summary>
        ''' Protected, so only subclasses can create instances.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Converts a dot decimal separator to a comma, for example "12.5" becomes "12,5". Every
        ''' dot is replaced, and Nothing yields "".
        ''' </summary>
        Public Shared Function ChangeFromDoubleToString(val As String) As String
            If val Is Nothing Then Return ""
            Return val.Replace(".", ",")
        End Function

        ''' <summary>
        ''' Loads every listed enrolment in a single IN query and maps each enrolment id to True
        ''' when the student has NEE or Cei set. Ids with no enrolment row are absent from the
        ''' result. Duplicate ids just overwrite the same key.
        ''' </summary>
        Friend Function GetNEEOuCEI(lIdMatriculas As List(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim listaMatriculas As List(Of DALENSINOBASICO.Matricula) = (New DALENSINOBASICO.MatriculaCollection).Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, SubSonic.Comparison.In, lIdMatriculas).Load.ToList()

            Dim matriculas = New Dictionary(Of Integer, Boolean)()
            listaMatriculas.ForEach(Sub(x) matriculas(x.Pk_Matricula) = x.AlunoComNEE OrElse x.Cei)

            Return matriculas
        End Function
    End Class

    ''' <summary>
    ''' Classe para ser usada com o tipo PorAlunoEPeriodos para definir as notas por período do aluno
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PorAlunoEPeriodosBase
        ''' <summary>
        ''' Backing fields for the read-only properties below. They are written only through the
        ''' Friend Set methods, so code outside the assembly can read them but not change them.
        ''' </summary>
        Private _Turno As Integer
        Private _Processo As Integer
        Private _NomeAluno As String
        Private _NumeroOrdem As Integer
        Private _SituacaoMatriculaId As Integer
        Private _SituacaoDisciplinaId As Integer
        Private _DataSituacaoMatricula As Date
        Private _DataSituacaoDisciplina As Date
        Private _SituacaoMatricula As String
        Private _SituacaoDisciplina As String

        Public Property AlunoId As Integer

        Public ReadOnly Property Turno As Integer
            Get
                Return _Turno
            End Get
        End Property

        Public Property MatriculaId As Integer

        Public ReadOnly Property Processo As Integer
            Get
                Return _Processo
            End Get
        End Property

        Public ReadOnly Property NomeAluno As String
            Get
                Return _NomeAluno
            End Get
        End Property

        Public ReadOnly Property NumeroOrdem As Integer
            Get
                Return _NumeroOrdem
            End Get
        End Property

        Public ReadOnly Property SituacaoMatriculaId As Integer
            Get
                Return _SituacaoMatriculaId
            End Get
        End Property

        Public ReadOnly Property SituacaoDisciplinaId As Integer
            Get
                Return _SituacaoDisciplinaId
            End Get
        End Property

        Public ReadOnly Property DataSituacaoMatricula As Date
            Get
                Return _DataSituacaoMatricula
            End Get
        End Property

        Public ReadOnly Property DataSituacaoDisciplina As Date
            Get
                Return _DataSituacaoDisciplina
            End Get
        End Property

        Public ReadOnly Property SituacaoMatricula As String
            Get
                Return _SituacaoMatricula
            End Get
        End Property

        Public ReadOnly Property SituacaoDisciplina As String
            Get
                Return _SituacaoDisciplina
            End Get
        End Property

        ''' <summary>
        ''' Per-period values use suffixes 1 to 3 for the three periods. The evaluation ids are
        ''' Friend, so they are hidden from outside callers.
        ''' </summary>
        Friend Property AvaliacaoId1 As Integer
        Public Property MAC1 As String
        Public Property FJ1 As Integer
        Public Property FI1 As Integer
        Friend Property AvaliacaoId2 As Integer
        Public Property MAC2 As String
        Public Property FJ2 As Integer
        Public Property FI2 As Integer
        Friend Property AvaliacaoId3 As Integer
        Public Property MAC3 As String
        Public Property FJ3 As Integer
        Public Property FI3 As Integer
        Public Property CEIOuNEE As Boolean

        ''' <summary>
        ''' Only periods 1, 2 and 3 are mapped. Any other number returns "" rather than failing.
        ''' </summary>
        Public Function GetMAC(periodo As Integer) As String
            If periodo = 1 Then Return MAC1
            If periodo = 2 Then Return MAC2
            If periodo = 3 Then Return MAC3
            Return ""
        End Function

        Friend Sub SetNomeAluno(value As String)
            _NomeAluno = value
        End Sub

        Friend Sub SetNumeroOrdem(value As Integer)
            _NumeroOrdem = value
        End Sub

        Friend Sub SetProcesso(value As Integer)
            _Processo = value
        End Sub

        Friend Sub SetSituacaoMatriculaId(value As Integer)
            _SituacaoMatriculaId = value
        End Sub

        Friend Sub SetSituacaoMatricula(value As String)
            _SituacaoMatricula = value
        End Sub

        Friend Sub SetDataSituacaoMatricula(value As Date)
            _DataSituacaoMatricula = value
        End Sub

        Friend Sub SetSituacaoDisciplinaId(value As Integer)
            _SituacaoDisciplinaId = value
        End Sub

        Friend Sub SetSituacaoDisciplina(value As String)
            _SituacaoDisciplina = value
        End Sub

        Friend Sub SetDataSituacaoDisciplina(value As Date)
            _DataSituacaoDisciplina = value
        End Sub

        Friend Sub SetTurno(value As Integer)
            _Turno = value
        End Sub
    End Class


    ''' <summary>
    ''' The string defaults mean an empty result from the lookup has "" instead of Nothing.
    ''' </summary>
    Public Class AvaliacaoMatricula
        Public Property Valor As String = ""
        Public Property Descricao As String = ""
        Public Property Positiva As Boolean
        Public Property Id As Integer
    End Class

    ''' <summary>
    ''' Serialized to JSON into the evaluation's Actividade field. GrupoOpcaoDisciplinarId is the
    ''' value used to tell apart grades of the same discipline and period.
    ''' </summary>
    Public Class ActividadeParaAvaliacaoBase
        Public Property GrupoOpcaoDisciplinarId As Integer
        Public Property MAC As String = ""
    End Class

    ''' <summary>
    ''' Id is Friend, so only code in this assembly can see or set the stored record's id.
    ''' </summary>
    Public Class AvaliacaoDisciplinaBase
        Public Property DisciplinaId As Integer
        Public Property GrupoOpcaoDisciplinarId As Integer
        Public Property MAC As String
        Friend Property Id As Integer

    End Class
End Namespace
