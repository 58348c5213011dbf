' Links an enrollment key to a numeric situation code and the date of that situation. The
' properties use explicit backing fields, and their getters and setters pass values through
' without validation.
Namespace DALDTOs
Public Class DTOSituacaoAlunoMISI
    Private _Pk_Matricula As Integer
    Private _CodigoSituacaoMISI As Integer
    Private _DataSituacao As Date

    Public Property Pk_Matricula As Integer
        Get
            Return _Pk_Matricula
        End Get
        Set(ByVal value As Integer)
            _Pk_Matricula = value
        End Set
    End Property
    Public Property CodigoSituacaoMISI As Integer
        Get
            Return _CodigoSituacaoMISI
        End Get
        Set(ByVal value As Integer)
            _CodigoSituacaoMISI = value
        End Set
    End Property
    Public Property DataSituacao As Date
        Get
            Return _DataSituacao
        End Get
        Set(ByVal value As Date)
            _DataSituacao = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor writes the backing fields directly. Because the setters do no checks, the
    ''' result is the same as setting the properties.
    ''' </summary>
    Sub New(idMatricula As Integer, idCodigoSituacaoMISI As Integer, data As Date)
        _Pk_Matricula = idMatricula
        _CodigoSituacaoMISI = idCodigoSituacaoMISI
        _DataSituacao = data
    End Sub

End Class
End Namespace
