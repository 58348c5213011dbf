' Holds the data-transfer classes for grading students by domain and parameter, all nested in one
' outer class. Avaliacao is the root: its constructor folds the student arguments into a new Aluno
' and keeps a list of Dominio, and each Dominio carries its own list of Parametro, forming an
' evaluation, domain and parameter tree. TagParametroDominio ties one Parametro and Dominio pair
' to two index values and a student enrollment. ParametroDominioAvaliacao gives a flat form
' instead, where one NotaDominioParametro list holds both domain and parameter grades, told apart
' by a flag. The constructors only copy arguments or create nested objects, and nothing is
' validated.
Imports TalroZo.DALDTOs

Public Class DTODominiosEParametros

    ''' <summary>
    ''' Neither list is created here, so both properties stay Nothing until a caller assigns them.
    ''' </summary>
    Public Class ParametrosDominiosMatriz
        Public Property D As List(Of DTOAreasParametrosCurriculos)
        Public Property P As List(Of GalmelioDal.DALENSINOBASICO.ParametroCurriculoDisciplina)
    End Class


    <Serializable()>
    Public Class TagParametroDominio
        Public Property P As DTODominiosEParametros.Parametro
        Public Property D As DTODominiosEParametros.Dominio
        Public Property IDAluno As Integer
        Public Property cIndex As Integer
        Public Property rIndex As Integer
        Public Property IDMatricula As Integer
        Public Property Enabled As Boolean

        ''' <summary>
        ''' The argument order differs from the property order. cIndex and rIndex come before
        ''' IDAluno and idMatricula, so swapping two Integer arguments still compiles and quietly
        ''' stores the wrong values.
        ''' </summary>
        Public Sub New(ByVal P As DTODominiosEParametros.Parametro, ByVal D As DTODominiosEParametros.Dominio, ByVal cIndex As Integer, ByVal rIndex As Integer, ByVal IDAluno As Integer, idMatricula As Integer, Enabled As Boolean)
            Me.IDAluno = IDAluno
            Me.P = P
            Me.D = D
            Me.cIndex = cIndex
            Me.rIndex = rIndex
            Me.IDMatricula = idMatricula
            Me.Enabled = Enabled
        End Sub

    End Class

    Public Class Avaliacao
        Public Property Aluno As Aluno
        Public Property IDDisciplina As Integer
        Public Property IDMatriz As Integer
        Public Property Periodo As Integer
        Public Property Dominios As List(Of Dominio)

        ''' <summary>
        ''' IDMatricula, IDLinhaMatricula, IDLinhaMatriculaNota, NomeAluno, Processo, Ordem and
        ''' Situacao are not kept on Avaliacao. They are only forwarded into the new Aluno, so read
        ''' them through the Aluno property afterwards.
        ''' </summary>
        Public Sub New(ByVal IDAluno As Integer, IDMatricula As Integer, IDLinhaMatricula As Integer, IDLinhaMatriculaNota As Integer, ByVal IDDisciplina As Integer, IDMatriz As Integer,
                       ByVal Periodo As Integer, ByVal NomeAluno As String, ByVal Processo As Integer, ByVal Ordem As Integer, ByVal Situacao As String, ByVal Dominios As List(Of Dominio))
            Me.Aluno = New Aluno(IDAluno, IDMatricula, IDLinhaMatricula, IDLinhaMatriculaNota, NomeAluno, Processo, Ordem, Situacao)
            Me.IDDisciplina = IDDisciplina
            Me.IDMatriz = IDMatriz
            Me.Periodo = Periodo
            ' This stores the caller's list reference, not a copy, so later changes to that list
            ' show up in this evaluation.
            Me.Dominios = Dominios
        End Sub
    End Class

    Public Class Aluno
        Public Property IDAluno As Integer
        Public Property IDMatricula As Integer
        Public Property IDLinhaMatricula As Integer
        Public Property IDLinhaMatriculaNota As Integer
        Public Property NomeAluno As String
        Public Property Processo As Integer
        Public Property Ordem As Integer
        Public Property Situacao As String

        Public Sub New(ByVal IDAluno As Integer, IDMatricula As Integer, IDLinhaMatricula As Integer, IDLinhaMatriculaNota As Integer, ByVal NomeAluno As String, ByVal Processo As Integer, ByVal Ordem As Integer, ByVal Situacao As String)
            Me.IDAluno = IDAluno
            Me.IDMatricula = IDMatricula
            Me.IDLinhaMatricula = IDLinhaMatricula
            Me.IDLinhaMatriculaNota = IDLinhaMatriculaNota
            Me.NomeAluno = NomeAluno
            Me.Processo = Processo
            Me.Ordem = Ordem
            Me.Situacao = Situacao
        End Sub
        ''' <summary>
        ''' This constructor leaves every Integer at 0 and both strings at Nothing, for code that
        ''' fills the properties one by one.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
    Public Class Dominio
        Public Property ID As Integer
        Public Property IDDominio As Integer
        Public Property Nota As String
        Public Property NotaDescritiva As String
        ''' <summary>
        ''' NotaPositiva is taken as given and never derived from Nota, so the two can disagree if
        ''' the caller passes inconsistent values.
        ''' </summary>
        Public Property NotaPositiva As Boolean
        Public Property Dominio As String
        ''' <summary>
        ''' The constructor never sets IdPeriodo, so it stays 0 until it is assigned separately.
        ''' </summary>
        Public Property IdPeriodo As Integer
        Public Property Parametros As List(Of Parametro)

        Public Sub New(ByVal ID As Integer, IDDominio As Integer, ByVal Nota As String, ByVal NotaDescritiva As String, ByVal NotaPositiva As Boolean, ByVal Parametros As List(Of Parametro), Dominio As String)
            Me.ID = ID
            Me.IDDominio = IDDominio
            Me.Nota = Nota
            Me.NotaDescritiva = NotaDescritiva
            Me.NotaPositiva = NotaPositiva
            ' Parametros is kept by reference, as Avaliacao.Dominios is. Passing Nothing leaves
            ' the domain with no parameter list at all rather than an empty one.
            Me.Parametros = Parametros
            Me.Dominio = Dominio
        End Sub
    End Class

    Public Class Parametro
        Public Property ID As Integer
        Public Property IDParametro As Integer
        Public Property Nota As String
        Public Property NotaDescritiva As String
        Public Property NotaPositiva As Boolean
        Public Property Parametro As String
        ''' <summary>
        ''' The constructor never sets this, so it stays 0 unless a caller assigns it after
        ''' construction.
        ''' </summary>
        Public Property IDParametroAvaliacaoNota As Integer

        Public Sub New(ByVal ID As Integer, IDParametro As Integer, ByVal Nota As String, ByVal NotaDescritiva As String, ByVal NotaPositiva As Boolean, Parametro As String)
            Me.ID = ID
            Me.IDParametro = IDParametro
            Me.Nota = Nota
            Me.NotaDescritiva = NotaDescritiva
            Me.NotaPositiva = NotaPositiva
            Me.Parametro = Parametro
        End Sub
    End Class

    ''' <summary>
    ''' This has the same two-list shape as ParametrosDominiosMatriz but is typed with
    ''' AreaParametroCurriculoDisciplina and ParametroSecundario lists. Both start as Nothing.
    ''' </summary>
    Public Class ParametrosDominiosMatrizSecundario
        Public Property D As List(Of GalmelioDal.DALENSINOBASICO.AreaParametroCurriculoDisciplina)
        Public Property P As List(Of GalmelioDal.DALENSINOBASICO.ParametroSecundario)
    End Class

    ''' <summary>
    ''' Classe para armazenar a avaliação Dominio-Parametro realizada em um periodo lectivo (Pauta)
    ''' </summary>
    Public Class ParametroDominioAvaliacao
        Public Property Periodo As Integer
        Public Property IdDisciplina As Integer
        Public Property IdLinhaMatricula As Integer

        Public Property NotasDominioParametro As List(Of NotaDominioParametro)


        Public Sub New()
            ' The list is created here so callers can add grades right away without a null check.
            ' Periodo, IdDisciplina and IdLinhaMatricula stay 0 until set.
            Me.NotasDominioParametro = New List(Of NotaDominioParametro)
        End Sub

    End Class

    ''' <summary>
    ''' Classe para armazenar nota (do parametro ou dominio de parametro)
    ''' BD: Table(DOMINIOS, PARAMETROSAVALIACAONOTA)
    ''' </summary>
    Public Class NotaDominioParametro
        Public Property Id As Integer ' PK Id: Autogenerate Key
        Public Property Descricao As String ' Tabela Referencia
        Public Property Nota As String ' PK Id: Tabela Referencia 
        Public Property NotaDescricao As String
        Public Property Positiva As Boolean
        ''' <summary>
        ''' This flag tells whether the row is a domain grade or a parameter grade, which lets one
        ''' NotaDominioParametro list hold both kinds.
        ''' </summary>
        Public Property EDominio As Boolean
        Public Property IdDominio As Integer
        ''' <summary>
        ''' The arguments map one to one onto the properties in the same order and are copied
        ''' without any checks.
        ''' </summary>
        Public Sub New(id As Integer, descricao As String, nota As String, notaDescricao As String, positiva As Boolean, eDominio As Boolean, idDominio As Integer)
            Me.Id = id
            Me.Descricao = descricao
            Me.Nota = nota
            Me.NotaDescricao = notaDescricao
            Me.Positiva = positiva
            Me.EDominio = eDominio
            Me.IdDominio = idDominio
        End Sub
    End Class

End Class
