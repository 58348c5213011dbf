' Holds the diploma data of one record: its IDHabiltacao plus six text values for number, two
' series, completion, sheet and DataPAF. Every value is kept as a string exactly as given, with no
' parsing or validation. The properties only read and write the backing fields that the
' constructor sets.
Namespace DALDTOs
Public Class DTOInfoDiplomaHabilitacoes
    Private _IDHabiltacao As Integer
    Private _Numero As String
    Private _Serie1 As String
    Private _Serie2 As String
    Private _Conclusao As String
    Private _DataPAF As String
    Private _Folha As String

    Public Property DataPAF() As String
        Get
            Return _DataPAF
        End Get
        Set(ByVal value As String)
            _DataPAF = value
        End Set
    End Property


    Public Property Numero() As String
        Get
            Return _Numero
        End Get
        Set(ByVal value As String)
            _Numero = value
        End Set
    End Property


    Public Property IDHabiltacao() As Integer
        Get
            Return _IDHabiltacao
        End Get
        Set(ByVal value As Integer)
            _IDHabiltacao = value
        End Set
    End Property


    Public Property Serie1() As String
        Get
            Return _Serie1
        End Get
        Set(ByVal value As String)
            _Serie1 = value
        End Set
    End Property


    Public Property Serie2() As String
        Get
            Return _Serie2
        End Get
        Set(ByVal value As String)
            _Serie2 = value
        End Set
    End Property


    Public Property Conclusao() As String
        Get
            Return _Conclusao
        End Get
        Set(ByVal value As String)
            _Conclusao = value
        End Set
    End Property

    Public Property Folha() As String
        Get
            Return _Folha
        End Get
        Set(ByVal value As String)
            _Folha = value
        End Set
    End Property


    ''' <summary>
    ''' Arguments are positional and mostly strings, so their order matters. folha comes sixth and
    ''' dataPaf seventh, unlike the field declarations, and swapping two strings still compiles.
    ''' </summary>
    Public Sub New(iDHabiltacao As Integer, numero As String, serie1 As String, serie2 As String, conclusao As String, folha As String, dataPaf As String)
        _IDHabiltacao = iDHabiltacao
        _Numero = numero
        _Serie1 = serie1
        _Serie2 = serie2
        _Conclusao = conclusao
        _Folha = folha
        _DataPAF = dataPaf
    End Sub
End Class
End Namespace
