' Holds five values of one entry in backing fields, and each property is a plain get and set with
' no validation. The constructor is the only member that fills all five at once.
Namespace DALDTOs
Public Class DtoAvaliacoes


    Private _IdAvaliacao As Integer
    Private _Sigla As String
    Private _Texto As String
    Private _AnoLectivo As Integer
    Private _IdNivel As Integer
    Public Property IdAvaliacao() As Integer
        Get
            Return _IdAvaliacao
        End Get
        Set(ByVal value As Integer)
            _IdAvaliacao = value
        End Set
    End Property

    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
        Set(ByVal value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Public Property IdNivel() As Integer
        Get
            Return _IdNivel
        End Get
        Set(ByVal value As Integer)
            _IdNivel = value
        End Set
    End Property

    Public Property Texto() As String
        Get
            Return _Texto
        End Get
        Set(ByVal value As String)
            _Texto = value
        End Set
    End Property

    Public Property Sigla() As String
        Get
            Return _Sigla
        End Get
        Set(ByVal value As String)
            _Sigla = value
        End Set
    End Property

    ''' <summary>
    ''' Here idNivel comes before anolectivo, while the fields list AnoLectivo first. Both are
    ''' Integer, so a swapped call compiles and stores each value in the other property.
    ''' </summary>
    Public Sub New(pkAvaliacao As Integer, sigla As String, texto As String, idNivel As Integer, anolectivo As Integer)
        Me._IdAvaliacao = pkAvaliacao
        Me._Sigla = sigla
        Me._Texto = texto
        Me._AnoLectivo = anolectivo
        Me._IdNivel = idNivel
    End Sub

  
End Class

End Namespace
