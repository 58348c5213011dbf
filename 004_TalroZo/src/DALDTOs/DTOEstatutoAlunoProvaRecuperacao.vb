' Holds one EstatutoAlunoProvasRecuperacao record: its own key, enrolment and curriculum keys, a
' date, modality, evaluation text and two absence counts. It turns that record into the matching
' data-layer entity. The constructor or setters fill the fields, and ToDal copies them into a
' newly created entity. The result is a snapshot, and the DTO and the entity do not stay linked
' afterwards.
Imports InovarDal.DALENSINOBASICO

Namespace DALDTOs
Public Class DTOEstatutoAlunoProvaRecuperacao
    ''' <summary>
    ''' Arguments are positional. The first three and the last two are all Integer, so a mix-up
    ''' among the keys or between the two absence counts is not caught by the compiler. DateTime and
    ''' Date name the same type, so the date is stored unchanged.
    ''' </summary>
    Sub New(pkEstatutoAlunoProvasRecuperacao As Integer, fkMatricula As Integer, fkMatrizCurricular As Integer, data As DateTime, modalidade As String, avaliacao As String, faltasJustificadasRecupera As Integer, faltasInJustificadasRecupera as Integer)
        _PK_EstatutoAlunoProvasRecuperacao = pkEstatutoAlunoProvasRecuperacao
        _FK_Matricula = fkMatricula
        _FK_MatrizCurricular = fkMatrizCurricular
        _Data = data
        _Modalidade = modalidade
        _Avaliacao = avaliacao
        _FaltasJustificadasRecupera = faltasJustificadasRecupera
        _FaltasInJustificadasRecupera = faltasInJustificadasRecupera
    End Sub

    ''' <summary>
    ''' None of the keys or counts is range-checked, so zero, negative or duplicate keys pass
    ''' through to ToDal as they are.
    ''' </summary>
    Private _PK_EstatutoAlunoProvasRecuperacao As Integer
    Private _FK_Matricula As Integer
    Private _FK_MatrizCurricular As Integer
    Private _Data As Date
    Private _Modalidade As String
    Private _Avaliacao As String
    Private _FaltasJustificadasRecupera As Integer
    Private _FaltasInJustificadasRecupera as Integer

    Public Property PK_EstatutoAlunoProvasRecuperacao As Integer
        Get
            Return _PK_EstatutoAlunoProvasRecuperacao
        End Get
        Set(value As Integer)
            _PK_EstatutoAlunoProvasRecuperacao = value
        End Set
    End Property

    Public Property FK_Matricula As Integer
        Get
            Return _FK_Matricula
        End Get
        Set(value As Integer)
            _FK_Matricula = value
        End Set
    End Property

    Public Property FK_MatrizCurricular As Integer
        Get
            Return _FK_MatrizCurricular
        End Get
        Set(value As Integer)
            _FK_MatrizCurricular = value
        End Set
    End Property

    Public Property Data As Date
        Get
            Return _Data
        End Get
        Set(value As Date)
            _Data = value
        End Set
    End Property

    Public Property Modalidade As String
        Get
            Return _Modalidade
        End Get
        Set(value As String)
            _Modalidade = value
        End Set
    End Property

    Public Property Avaliacao As String
        Get
            Return _Avaliacao
        End Get
        Set(value As String)
            _Avaliacao = value
        End Set
    End Property

    Public Property FaltasJustificadasRecupera As Integer
        Get
            Return _FaltasJustificadasRecupera
        End Get
        Set(value As Integer)
            _FaltasJustificadasRecupera = value
        End Set
    End Property

    Public Property FaltasInJustificadasRecupera As Integer
        Get
            Return _FaltasInJustificadasRecupera
        End Get
        Set(value As Integer)
            _FaltasInJustificadasRecupera = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a fresh entity per call and assigns each of the eight members, with the PK_ and FK_
    ''' prefixes mapping to the entity's Pk_ and Fk_ names. The unjustified absence count is
    ''' assigned before the justified one, and each is copied straight across. Later edits to either
    ''' object do not affect the other.
    ''' </summary>
    Function ToDal() As EstatutoAlunoProvasRecuperacao
        Dim dal As New EstatutoAlunoProvasRecuperacao
        dal.Pk_EstatutoAlunoProvasRecuperacao = _PK_EstatutoAlunoProvasRecuperacao
        dal.Fk_Matricula = _FK_Matricula
        dal.Fk_MatrizCurricular = _FK_MatrizCurricular
        dal.Data = _Data
        dal.Modalidade = _Modalidade
        dal.Avaliacao = _Avaliacao
        dal.FaltasInJustificadasRecupera = _FaltasInJustificadasRecupera
        dal.FaltasJustificadasRecupera = _FaltasJustificadasRecupera
        Return dal
    End Function
End Class
End Namespace
