' Carries the editable state of one enrolment line: its key, situation, situation date, shift
' offer and enrolment keys. It repeats the line fields of DTODisciplinaParaSituacaoDisciplina
' without any discipline data. Properties are plain wrappers over private fields, with no
' validation.
Namespace DALDTOs

''' <summary>
''' Dto para transferência de dados nas views de atribuição de situação a disciplinas 
'''     no contexto da matrícula
''' </summary>
''' <remarks></remarks>
Public Class DTOLinhaMatriculaParaSituacaoDisciplina

    Dim _PK_LinhaMatricula As Integer
    Dim _FK_Situacao As Integer
    ''' <summary>
    ''' The date is held as text and no format is enforced, so whatever writes it and whatever reads
    ''' it must agree on the format.
    ''' </summary>
    Dim _DataSituacao As String
    Dim _FK_OfertaTurno As Integer
    Dim _FK_Matricula As Integer

    Public Property PK_LinhaMatricula() As Integer
        Get
            Return _PK_LinhaMatricula
        End Get
        Set(value As Integer)
            _PK_LinhaMatricula = value
        End Set
    End Property

    Public Property FK_Situacao() As Integer
        Get
            Return _FK_Situacao
        End Get
        Set(value As Integer)
            _FK_Situacao = value
        End Set
    End Property

    Public Property DataSituacao() As String
        Get
            Return _DataSituacao
        End Get
        Set(value As String)
            _DataSituacao = value
        End Set
    End Property

    Public Property FK_OfertaTurno() As Integer
        Get
            Return _FK_OfertaTurno
        End Get
        Set(value As Integer)
            _FK_OfertaTurno = value
        End Set
    End Property

    Public Property FK_Matricula() As Integer
        Get
            Return _FK_Matricula
        End Get
        Set(value As Integer)
            _FK_Matricula = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter named data fills DataSituacao; the other arguments map in property order.
    ''' </summary>
    Public Sub New(pkLinhaMatricula As Integer, fkSituacao As Integer, data As String, fkOfertaTurno As Integer, fkMatricula As Integer)

        _PK_LinhaMatricula = pkLinhaMatricula
        _FK_Situacao = fkSituacao
        _DataSituacao = data
        _FK_OfertaTurno = fkOfertaTurno
        _FK_Matricula = fkMatricula
    End Sub

End Class
End Namespace
