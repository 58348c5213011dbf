' Gathers, for one student and one descriptor, the ids of the discipline, conteudo, domain, level
' and observation text, plus the descriptor text. It also holds three observation texts (at the
' domain, descriptor and conteudo levels) and the chosen text. The constructor copies its twelve
' values into backing fields. The monitoring object is the only field the constructor never sets,
' so it stays Nothing until ListaMonitorizacaoProDescritor is assigned.
Namespace DALDTOs
Public Class DtoDescritoresPorAlunoDescritor

    Private _idDescritor As Integer
    Private _textoDescritor As String
    Private _idTextoObs As Integer
    Private _textoObsDominio As String
    Private _textoObsDescritor As String
    Private _textoObsConteudo As String
    Private _idAluno As Integer
    Private _idDisciplina As Integer
    Private _idConteudo As Integer
    Private _idDominio As Integer
    Private _idNivel As Integer
    Private _textoEscolhido As String
    ''' <summary>
    ''' Holds one DtoMonitorizacao object, not a list, and backs ListaMonitorizacaoProDescritor.
    ''' </summary>
    Private _l As DtoMonitorizacao
    ''' <summary>
    ''' Filled from the constructor's last argument, selectTexto.
    ''' </summary>
    Property TextoEscolhido As String
        Get
            Return _textoEscolhido
        End Get
        Set(value As String)
            _textoEscolhido = value
        End Set
    End Property
    Property IdNivel As Integer
        Get
            Return _idNivel
        End Get
        Set(value As Integer)
            _idNivel = value
        End Set
    End Property

    Property TextoObsConteudo As String
        Get
            Return _textoObsConteudo
        End Get
        Set(value As String)
            _textoObsConteudo = value
        End Set
    End Property

    Property TextoObsDominio As String
        Get
            Return _textoObsDominio
        End Get
        Set(value As String)
            _textoObsDominio = value
        End Set
    End Property

    Property TextoObsDescritor As String
        Get
            Return _textoObsDescritor
        End Get
        Set(value As String)
            _textoObsDescritor = value
        End Set
    End Property

    Property ListaMonitorizacaoProDescritor As DtoMonitorizacao
        Get
            Return _l
        End Get
        Set(value As DtoMonitorizacao)
            _l = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by _idTextoObs, which the constructor fills from its idTextoObs argument, so the
    ''' property and argument names differ.
    ''' </summary>
    Property IdTextoObsDescritor As Integer
        Get
            Return _idTextoObs
        End Get
        Set(value As Integer)
            _idTextoObs = value
        End Set
    End Property

    Property IdDescritor As Integer
        Get
            Return _idDescritor
        End Get
        Set(ByVal value As Integer)
            _idDescritor = value
        End Set
    End Property

    Property IdAluno As Integer
        Get
            Return _idAluno
        End Get
        Set(ByVal value As Integer)
            _idAluno = value
        End Set
    End Property

    Property IdDisciplina As Integer
        Get
            Return _idDisciplina
        End Get
        Set(ByVal value As Integer)
            _idDisciplina = value
        End Set
    End Property

    Property IdConteudo As Integer
        Get
            Return _idConteudo
        End Get
        Set(ByVal value As Integer)
            _idConteudo = value
        End Set
    End Property

    Property IdDominio As Integer
        Get
            Return _idDominio
        End Get
        Set(ByVal value As Integer)
            _idDominio = value
        End Set
    End Property

    Property TextoDescritor As String
        Get
            Return _textoDescritor
        End Get
        Set(ByVal value As String)
            _textoDescritor = value
        End Set
    End Property

    ''' <summary>
    ''' The arguments are positional and several share a type, so order matters. The five ids come
    ''' first (descritor, aluno, disciplina, conteudo, dominio), then idTextoObs, the domain
    ''' observation text, the descriptor text and idNivel. The descriptor and conteudo observation
    ''' texts follow, and selectTexto comes last. Swapping two adjacent strings compiles but stores
    ''' the texts in the wrong properties.
    ''' </summary>
    Public Sub New(idDescritor As Integer, idAluno As Integer, idDisciplinas As Integer,
                   idConteudo As Integer, idDominio As Integer, idTextoObs As Integer,
                   textoObsDominio As String, textoDescritor As String, idNivel As Integer,
                   textoObsDescritor As String, textoObsConteudo As String, ByVal selectTexto As String)
        _idDescritor = idDescritor
        _idAluno = idAluno
        _idDisciplina = idDisciplinas
        _idConteudo = idConteudo
        _idDominio = idDominio
        _textoDescritor = textoDescritor
        _idTextoObs = idTextoObs
        _textoObsDominio = textoObsDominio
        _idNivel = idNivel
        _idDescritor = idDescritor
        _idAluno = idAluno
        _textoObsDescritor = textoObsDescritor
        _textoObsConteudo = textoObsConteudo
        _textoEscolhido = selectTexto
    End Sub
End Class
End Namespace
