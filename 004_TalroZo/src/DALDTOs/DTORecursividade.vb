' Data-transfer objects that carry turma, bloco, ano and reunião records between layers, holding
' values with almost no logic. DTOTurmaAnoProfessores extends DTOTurmaProfessores, adding an ano,
' a regular flag and an optional DTORestricoesTurmasBlocos that callers attach after construction.
' DTOInscricaoBlocoReuniaoEncarregadoDeEducao aggregates lists of
' DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao and DTOAlunoBlocoReuniaoEncarregadoDeEducao and
' compares its Lotacao against the number of confirmations. No class checks ranges, nulls or
' duplicates, so every value is stored exactly as given.
Namespace DALDTOs
    ''' <summary>
    ''' Holds one restriction row linking a turma key to a bloco key. The regular flag is fixed at
    ''' construction and is visible only through the Turma label.
    ''' </summary>
    Public Class DTORestricoesTurmasBlocos
        Private _PK_RetricoesTurmasBlocos As Integer
        Private _FK_Turma As Integer
        Private _FK_Bloco As Integer
        ''' <summary>
        ''' The constructor does not set this field, so it stays 0 until FK_Ano is assigned.
        ''' </summary>
        Private _FK_Ano As Integer
        ''' <summary>
        ''' This field has no property of its own and only the constructor writes it, so switching
        ''' between regular and non-regular needs a new instance.
        ''' </summary>
        Private _Regular As Boolean

        Public Property PK_RetricoesTurmasBlocos() As Integer
            Get
                Return Me._PK_RetricoesTurmasBlocos
            End Get
            Set(ByVal Value As Integer)
                Me._PK_RetricoesTurmasBlocos = Value
            End Set
        End Property

        Public Property FK_Turma() As Integer
            Get
                Return Me._FK_Turma
            End Get
            Set(ByVal Value As Integer)
                Me._FK_Turma = Value
            End Set
        End Property

        Public Property FK_Ano() As Integer
            Get
                Return Me._FK_Ano
            End Get
            Set(ByVal Value As Integer)
                Me._FK_Ano = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds a label from the flag and the numeric key. With _Regular True and _FK_Turma 12 it
        ''' returns "R12"; with False it returns "P12". The label is recomputed on each read, so a
        ''' later FK_Turma change shows up at once.
        ''' </summary>
        Public ReadOnly Property Turma As String
            Get
                Return (If(Me._Regular, "R", "P")) & Me._FK_Turma
            End Get
        End Property

        Public Property FK_Bloco() As Integer
            Get
                Return Me._FK_Bloco
            End Get
            Set(ByVal Value As Integer)
                Me._FK_Bloco = Value
            End Set
        End Property
        ''' <summary>
        ''' FK_Ano is not a parameter here and must be set through its property after construction.
        ''' </summary>
        Public Sub New(ByVal pkRetricoesTurmasBlocos As Integer, ByVal fkturma As Integer, ByVal fkBloco As Integer, ByVal ensinoRegular As Boolean)
            _PK_RetricoesTurmasBlocos = pkRetricoesTurmasBlocos
            _FK_Turma = fkturma
            _FK_Bloco = fkBloco
            _Regular = ensinoRegular
        End Sub
    End Class
    ''' <summary>
    ''' Carries a per-bloco limit, MaximoTurmasBloco, next to two separate integers, IDBloco and
    ''' Bloco. All are stored as passed, with no check that the maximum is positive.
    ''' </summary>
    Public Class DTORetricoesTurmaPorBloco
        Private _IDRestricaoTurmaPorBloco As Integer
        Private _IDBloco As Integer
        Private _Bloco As Integer
        Private _MaximoTurmasBloco As Integer


        Public Property IDRestricaoTurmaPorBloco As Integer
            Get
                Return _IDRestricaoTurmaPorBloco
            End Get
            Set(value As Integer)
                _IDRestricaoTurmaPorBloco = value
            End Set
        End Property

        Public Property IDBloco As Integer
            Get
                Return _IDBloco
            End Get
            Set(value As Integer)
                _IDBloco = value
            End Set
        End Property

        Public Property Bloco As Integer
            Get
                Return _Bloco
            End Get
            Set(value As Integer)
                _Bloco = value
            End Set
        End Property

        Public Property MaximoTurmasBloco As Integer
            Get
                Return _MaximoTurmasBloco
            End Get
            Set(value As Integer)
                _MaximoTurmasBloco = value
            End Set
        End Property
        Public Sub New(ByVal iDRestricaoTurmaPorBloco As Integer, ByVal iDBloco As Integer, ByVal bloco As Integer, ByVal maximoTurmasBloco As Integer)
            _IDRestricaoTurmaPorBloco = iDRestricaoTurmaPorBloco
            _IDBloco = iDBloco
            _Bloco = bloco
            _MaximoTurmasBloco = maximoTurmasBloco
        End Sub
    End Class
    ''' <summary>
    ''' Adds ano and regime data to a turma and its list of professor ids.
    ''' </summary>
    Public Class DTOTurmaAnoProfessores
        Inherits DTOTurmaProfessores

        Private _FK_Ano As Integer
        Private _EnsinoRegular As Boolean
        Private _Bloco As Integer

        ''' <summary>
        ''' Neither the constructor nor Clone fills this field, so it is Nothing until assigned.
        ''' </summary>
        Private _restricoes As DTORestricoesTurmasBlocos
        Public Property Restricoes As DTORestricoesTurmasBlocos
            Get
                Return Me._restricoes
            End Get
            Set(ByVal Value As DTORestricoesTurmasBlocos)
                Me._restricoes = Value
            End Set
        End Property

        Public Property FK_Ano() As Integer
            Get
                Return Me._FK_Ano
            End Get
            Set(ByVal Value As Integer)
                Me._FK_Ano = Value
            End Set
        End Property

        Public Property EnsinoRegular() As Boolean
            Get
                Return Me._EnsinoRegular
            End Get
            Set(ByVal Value As Boolean)
                Me._EnsinoRegular = Value
            End Set
        End Property

        ''' <summary>
        ''' The base constructor must be the first statement, as VB requires, so Turma and
        ''' ListaProfessores are set before the ano and the flag.
        ''' </summary>
        Public Sub New(ByVal turma As String, ByVal fkAno As Integer, ByVal L As List(Of Integer), ByVal eEnsinoRegular As Boolean)
            MyBase.New(turma, L)
            Me._FK_Ano = fkAno
            Me._EnsinoRegular = eEnsinoRegular
        End Sub

        ''' <summary>
        ''' Copies Turma, FK_Ano and EnsinoRegular but passes the same List reference, so adding or
        ''' removing professors on the copy also changes the original. Restricoes is not carried
        ''' over and is Nothing on the result.
        ''' </summary>
        Public Function Clone() As DTOTurmaAnoProfessores
            Return New DTOTurmaAnoProfessores(Me.Turma, Me.FK_Ano, Me.ListaProfessores, Me.EnsinoRegular)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a turma label string with a list of integer professor ids. The list is held by
    ''' reference, not copied.
    ''' </summary>
    Public Class DTOTurmaProfessores
        Private _Turma As String
        Private _ListaProfessores As List(Of Integer)

        Public Property Turma() As String
            Get
                Return Me._Turma
            End Get
            Set(ByVal Value As String)
                Me._Turma = Value
            End Set
        End Property

        Public Property ListaProfessores() As List(Of Integer)
            Get
                Return Me._ListaProfessores
            End Get
            Set(ByVal Value As List(Of Integer))
                Me._ListaProfessores = Value
            End Set
        End Property

        Public Sub New(ByVal turma As String, ByVal L As List(Of Integer))
            Me._Turma = turma
            Me._ListaProfessores = L

        End Sub
    End Class

    ''' <summary>
    ''' Links one aluno key to one bloco key, under its own PK.
    ''' </summary>
    Public Class DTOAlunoBlocoReuniaoEncarregadoDeEducao

        Property PK_AlunoBlocoReuniaoEncarregadoDeEducacao As Integer


        Property FK_BlocoReuniaoEncarregadoDeEducacao As Integer
        Property FK_Aluno As Integer

        ''' <summary>
        ''' Assigns the bloco key and returns the same instance rather than a new object, so calls
        ''' can be chained.
        ''' </summary>
        Public Function SetFK_BlocoReuniaoEncarregadoDeEducacao(ByVal fkBlocoReuniaoEncarregadoDeEducacao As Integer) As DTOAlunoBlocoReuniaoEncarregadoDeEducao
            Me.FK_BlocoReuniaoEncarregadoDeEducacao = fkBlocoReuniaoEncarregadoDeEducacao
            Return Me
        End Function
        Sub New(ByVal pk_AlunoBlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_BlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_Aluno As Integer)

            Me.PK_AlunoBlocoReuniaoEncarregadoDeEducacao = pk_AlunoBlocoReuniaoEncarregadoDeEducacao
            Me.FK_BlocoReuniaoEncarregadoDeEducacao = fk_BlocoReuniaoEncarregadoDeEducacao
            Me.FK_Aluno = fk_Aluno

        End Sub

    End Class
    ''' <summary>
    ''' Describes one bloco of a reunião: its date, an hour as text and a capacity, plus the
    ''' confirmations made so far and the alunos allowed to sign up.
    ''' </summary>
    Public Class DTOInscricaoBlocoReuniaoEncarregadoDeEducao

        Public Property Pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao As Integer
        Public Property FK_BlocoReuniaoEncarregadoDeEducacao As Integer
        Public Property FK_ReuniaoEncarregadoDeEducacao As Integer
        Public Property FK_Aluno As Integer
        Public Property Data As DateTime
        ''' <summary>
        ''' Kept as free text, and nothing here parses or validates it.
        ''' </summary>
        Public Property Hora As String
        Public Property Lotacao As Integer

        Public Property ListaEncaregadosDeEducacao As List(Of DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao)

        Public Property ListaNumProcessosAlunosAutorizados As List(Of DTOAlunoBlocoReuniaoEncarregadoDeEducao)

        ''' <summary>
        ''' True when capacity is reached or exceeded. Lotacao 30 with 30 confirmations gives True
        ''' and with 29 gives False; Lotacao 0 counts as full even with an empty list. If the list
        ''' is Nothing, the Count call throws NullReferenceException.
        ''' </summary>
        Public Function LotacaoEsgotada() As Boolean
            Return Lotacao <= ListaEncaregadosDeEducacao.Count
        End Function
        Sub New(ByVal pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_BlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_ReuniaoEncarregadoDeEducacao As Integer, ByVal fk_Aluno As Integer,
                    ByVal data As DateTime, ByVal hora As String,
                    ByVal lotacao As Integer,
                    ByVal listaEncaregadosDeEducacao As List(Of DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao), ByVal listaNumProcessosAlunosAutorizados As List(Of DTOAlunoBlocoReuniaoEncarregadoDeEducao))

            Me.Pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao = pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao
            Me.FK_BlocoReuniaoEncarregadoDeEducacao = fk_BlocoReuniaoEncarregadoDeEducacao
            Me.FK_ReuniaoEncarregadoDeEducacao = fk_ReuniaoEncarregadoDeEducacao
            Me.FK_Aluno = fk_Aluno
            Me.Data = data
            Me.Hora = hora

            Me.Lotacao = lotacao

            ' Both lists are stored by reference, so later additions by the caller change what
            ' LotacaoEsgotada sees.
            Me.ListaEncaregadosDeEducacao = listaEncaregadosDeEducacao
            Me.ListaNumProcessosAlunosAutorizados = listaNumProcessosAlunosAutorizados
        End Sub

    End Class
    ''' <summary>
    ''' Records one confirmation of an aluno for a bloco, with the date and a separate hour held as
    ''' text.
    ''' </summary>
    Public Class DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao
        Public Property PK_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao As Integer
        Public Property FK_BlocoReuniaoEncarregadoDeEducacao As Integer
        Public Property FK_Aluno As Integer
        Public Property DataConfirmacao As DateTime
        Public Property HoraConfirmacao As String

        Sub New(ByVal pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_BlocoReuniaoEncarregadoDeEducacao As Integer, ByVal fk_Aluno As Integer, ByVal dataConfirmacao As DateTime, ByVal horaConfirmacao As String)

            Me.PK_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao = pk_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao
            Me.FK_BlocoReuniaoEncarregadoDeEducacao = fk_BlocoReuniaoEncarregadoDeEducacao
            Me.DataConfirmacao = dataConfirmacao
            Me.HoraConfirmacao = horaConfirmacao
            Me.FK_Aluno = fk_Aluno
        End Sub
    End Class

End Namespace
