' Carries one vaccination record for a student: the record key, the vaccine key and name, the last
' and next dose as text, and whether the vaccine is mandatory. The constructor sets everything at
' once, and the properties allow later edits without validation.
Namespace DALDTOs
Public Class DTOAlunoVacinas

#Region "Properties"

    ''' <summary>
    ''' Parameter and field names differ: NomeVacina goes to Vacina, UltimaDose to DataTexto,
    ''' ProximaDose to ProximaDoseTexto, and VacinaObrigatoria to Obrigatoria. Dates stay as
    ''' strings, so no parsing or format check happens here.
    ''' </summary>
    Public Sub New(ByVal PKBoletimVacinas As Int32, _
                   ByVal FKVacina As Int32, _
                   ByVal NomeVacina As String, _
                   ByVal UltimaDose As String, _
                   ByVal ProximaDose As String, _
                   ByVal VacinaObrigatoria As Boolean)
        _PK_BoletimVacinas = PKBoletimVacinas
        _FK_Vacina = FKVacina
        _Vacina = NomeVacina
        _DataTexto = UltimaDose
        _ProximaDoseTexto = ProximaDose
        _Obrigatoria = VacinaObrigatoria
    End Sub
    Private _PK_BoletimVacinas As Int32
    Public Property PK_BoletimVacinas() As Int32
        Get
            Return _PK_BoletimVacinas
        End Get
        Set(ByVal value As Int32)
            _PK_BoletimVacinas = value
        End Set
    End Property
    Private _FK_Vacina As Int32
    Public Property FK_Vacina() As Int32
        Get
            Return _FK_Vacina
        End Get
        Set(ByVal value As Int32)
            _FK_Vacina = value
        End Set
    End Property
    Private _Vacina As String
    Public Property Vacina() As String
        Get
            Return _Vacina
        End Get
        Set(ByVal value As String)
            _Vacina = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the last dose exactly as passed in, so an empty or malformed string is kept unchanged.
    ''' </summary>
    Private _DataTexto As String
    Public Property DataTexto() As String
        Get
            Return _DataTexto
        End Get
        Set(ByVal value As String)
            _DataTexto = value
        End Set
    End Property
    Private _ProximaDoseTexto As String
    Public Property ProximaDoseTexto() As String
        Get
            Return _ProximaDoseTexto
        End Get
        Set(ByVal value As String)
            _ProximaDoseTexto = value
        End Set
    End Property
    Private _Obrigatoria As Boolean
    Public Property Obrigatoria() As Boolean
        Get
            Return _Obrigatoria
        End Get
        Set(ByVal value As Boolean)
            _Obrigatoria = value
        End Set
    End Property

#End Region

End Class
End Namespace
