Namespace DALDTOs
''' <summary>
''' Links a descriptor, with its domain, content and descriptions, to a lesson time, a monthly plan
''' and a class.
''' </summary>
Public Class DtoDescritoreDiaTempo

    ''' <summary>
    ''' Each property below reads and writes only its own backing field, with no checks, so zero or
    ''' negative ids and Nothing descriptions are stored and returned exactly as given.
    ''' </summary>
    Private _idDescritor As Integer
    Private _idDominio As Integer
    Private _idConteudo As Integer
    Private _idPlanificacaoMensal As Integer
    Private _descricaoConteudo As String
    Private _descricaoDominio As String
    Private _descricaoDescritor As String
    Private _idTempoLectivo As Integer
    Private _idPlanificacaoSemanal As Integer
    Private _idTurma As Integer

    ''' <summary>
    ''' Filled from the constructor's last argument; the setter can overwrite it afterwards.
    ''' </summary>
    Public Property IdTurma As Integer
        Get
            Return _idTurma
        End Get
        Set(value As Integer)
            _idTurma = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor does not take this value, so it stays 0 until a caller assigns it after
    ''' construction.
    ''' </summary>
    Public Property IdPlanificacaoSemanal As Integer
        Get
            Return _idPlanificacaoSemanal
        End Get
        Set(value As Integer)
            _idPlanificacaoSemanal = value
        End Set
    End Property
    ''' <summary>
    ''' Set by the constructor's eighth argument, unlike the weekly plan id declared just above it.
    ''' </summary>
    Public Property IdPlanificacaoMensal As Integer
        Get
            Return _idPlanificacaoMensal
        End Get
        Set(value As Integer)
            _idPlanificacaoMensal = value
        End Set
    End Property
    ''' <summary>
    ''' Declared with no access modifier, this and the properties after it are still Public, since
    ''' Visual Basic makes properties in a class Public by default.
    ''' </summary>
    Property IdDescritor As Integer

        Get
            Return _idDescritor
        End Get
        Set(value As Integer)
            _idDescritor = value
        End Set

    End Property
    Property IdDominio As Integer

        Get
            Return _idDominio
        End Get
        Set(value As Integer)
            _idDominio = value
        End Set

    End Property
    Property IdConteudo As Integer

        Get
            Return _idConteudo
        End Get
        Set(value As Integer)
            _idConteudo = value
        End Set

    End Property
    Property DescricaoConteudo As String

        Get
            Return _descricaoConteudo
        End Get
        Set(value As String)
            _descricaoConteudo = value
        End Set

    End Property
    Property DescricaoDominio As String

        Get
            Return _descricaoDominio
        End Get
        Set(value As String)
            _descricaoDominio = value
        End Set

    End Property

    Property DescricaoDescritor As String
        Get
            Return _descricaoDescritor
        End Get
        Set(value As String)
            _descricaoDescritor = value
        End Set

    End Property
    ''' <summary>
    ''' Set by the constructor's seventh argument, between the three descriptions and the monthly
    ''' plan id.
    ''' </summary>
    Property IdTempoLectivo As Integer

        Get
            Return _idTempoLectivo
        End Get
        Set(value As Integer)
            _idTempoLectivo = value
        End Set

    End Property

    ''' <summary>
    ''' Ids come in descriptor, domain, content order, and the three descriptions follow in that
    ''' same order. fkTurma fills IdTurma.
    ''' </summary>
    Public Sub New(ByVal idDescritor As Integer, ByVal idDomonio As Integer, ByVal idCunteudo As Integer,
                   ByVal descricaoDescritor As String, ByVal descricaoDominio As String, ByVal descricaoConteudo As String,
                   ByVal idTempoLectivo As Integer, idPlanificacaoMensal As Integer, ByVal fkTurma As Integer)
        ' Each parameter writes a separate field, so the order of these assignments does not
        ' matter. For example, New(5, 2, 9, "a", "b", "c", 3, 7, 4) yields IdDescritor 5,
        ' IdDominio 2, IdConteudo 9, DescricaoDescritor "a", DescricaoDominio "b",
        ' DescricaoConteudo "c", IdTempoLectivo 3, IdPlanificacaoMensal 7, IdTurma 4 and
        ' IdPlanificacaoSemanal 0.
        _idConteudo = idCunteudo
        _idDescritor = idDescritor
        _idDominio = idDomonio
        _idTempoLectivo = idTempoLectivo
        ' The description strings are kept as passed, with no trimming, length limit or Nothing
        ' check.
        _descricaoConteudo = descricaoConteudo
        _descricaoDescritor = descricaoDescritor
        _descricaoDominio = descricaoDominio
        ' This parameter has no ByVal keyword, but Visual Basic passes by value by default, so it
        ' behaves like the other parameters.
        _idPlanificacaoMensal = idPlanificacaoMensal
        _idTurma = fkTurma
    End Sub

End Class
End Namespace
