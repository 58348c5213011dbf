' Holds one EstatutoAlunoMedidasCorrectiva record for an enrolment and curriculum entry: keys,
' date, modality, evaluation text and two absence counts. It converts that record into the
' data-layer entity of the same name. Values enter through the positional constructor or the
' setters. ToDal then copies them field by field into a fresh entity, so the entity reflects the
' DTO as it stood at the moment of the call.
Imports InovarDal.DALENSINOBASICO

Namespace DALDTOs
Public Class DTOEstatutoAlunoMedidaCorrectiva
    ''' <summary>
    ''' The date parameter is declared DateTime while the field is Date; in Visual Basic these are
    ''' the same type, so nothing is converted or truncated. The two absence counts are adjacent
    ''' Integers, so swapping them compiles without warning.
    ''' </summary>
    Sub New(pkEstatutoAlunoMedidasCorrectivas As Integer, fkMatricula As Integer, fkMatrizCurricular As Integer, data As DateTime, modalidade As String, avaliacao As String, faltasJustificadasRecupera As Integer, faltasInJustificadasRecupera As Integer)
        _PK_EstatutoAlunoMedidasCorrectivas = pkEstatutoAlunoMedidasCorrectivas
        _FK_Matricula = fkMatricula
        _FK_MatrizCurricular = fkMatrizCurricular
        _Data = data
        _Modalidade = modalidade
        _Avaliacao = avaliacao
        _FaltasJustificadasRecupera = faltasJustificadasRecupera
        _FaltasInJustificadasRecupera = faltasInJustificadasRecupera
    End Sub

    ''' <summary>
    ''' The primary key and both foreign keys are stored exactly as given, and zero or negative
    ''' values are not rejected here.
    ''' </summary>
    Private _PK_EstatutoAlunoMedidasCorrectivas As Integer
    Private _FK_Matricula As Integer
    Private _FK_MatrizCurricular As Integer
    Private _Data As Date
    Private _Modalidade As String
    Private _Avaliacao As String
    Private _FaltasJustificadasRecupera As Integer
    Private _FaltasInJustificadasRecupera As Integer

    Public Property PK_EstatutoAlunoMedidasCorrectivas As Integer
        Get
            Return _PK_EstatutoAlunoMedidasCorrectivas
        End Get
        Set(value As Integer)
            _PK_EstatutoAlunoMedidasCorrectivas = value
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
    ''' Builds a new entity on every call and copies all eight fields, mapping the DTO's PK_ and FK_
    ''' names onto the entity's Pk_ and Fk_ members. Changes made to the DTO after the call do not
    ''' reach the returned entity, and edits to the entity do not flow back into the DTO.
    ''' </summary>
    Function ToDal() As EstatutoAlunoMedidasCorrectiva
        Dim dal As New EstatutoAlunoMedidasCorrectiva
        dal.Pk_EstatutoAlunoMedidasCorrectivas = _PK_EstatutoAlunoMedidasCorrectivas
        dal.Fk_Matricula = _FK_Matricula
        dal.Fk_MatrizCurricular = _FK_MatrizCurricular
        dal.Data = _Data
        dal.Modalidade = _Modalidade
        dal.Avaliacao = _Avaliacao
        dal.FaltasJustificadasRecupera = _FaltasJustificadasRecupera
        dal.FaltasInJustificadasRecupera = _FaltasInJustificadasRecupera
        Return dal
    End Function
End Class
End Namespace
