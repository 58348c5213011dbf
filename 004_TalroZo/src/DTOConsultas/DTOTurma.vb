' Describes one Turma by its id, school, school-group, year, AnoLectivo and Designacao, each kept
' in a private backing field behind a plain get/set property. The only constructor takes all six
' values, so no empty instance can be created, though the properties can still change them
' afterwards.
Imports InovarDal

Namespace DTOConsultas
Public Class DTOTurma
    Private _PK_Turma As Integer

    Public Property PK_Turma() As Integer
        Get
            Return _PK_Turma
        End Get
        Set(ByVal value As Integer)
            _PK_Turma = value
        End Set
    End Property

    Private _FK_Escola As Integer

    Public Property FK_Escola() As Integer
        Get
            Return _FK_Escola
        End Get
        Set(ByVal value As Integer)
            _FK_Escola = value
        End Set
    End Property

    Private _FK_EscolaAgrupamento As Integer

    Public Property FK_EscolaAgrupamento() As Integer
        Get
            Return _FK_EscolaAgrupamento
        End Get
        Set(ByVal value As Integer)
            _FK_EscolaAgrupamento = value
        End Set
    End Property

    Private _FK_Ano As Integer

    Public Property FK_Ano() As Integer
        Get
            Return _FK_Ano
        End Get
        Set(ByVal value As Integer)
            _FK_Ano = value
        End Set
    End Property

    Private _AnoLectivo As Integer

    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
        Set(ByVal value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Private _Designacao As String
    Public Property Designacao() As String
        Get
            Return _Designacao
        End Get
        Set(ByVal value As String)
            _Designacao = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly rather than through the properties. Since the setters
    ''' only store the value, the result is the same. Arguments are kept unchanged, so a Nothing
    ''' designacao stays Nothing.
    ''' </summary>
    Public Sub New(ByVal pkTurma As Integer, ByVal fkescola As Integer, ByVal fk_escolaagrupamento As Integer, ByVal fk_ano As Integer, ByVal anolectivo As Integer, ByVal designacao As String)
        _PK_Turma = pkTurma
        _FK_Escola = fkescola
        _FK_EscolaAgrupamento = fk_escolaagrupamento
        _FK_Ano = fk_ano
        _AnoLectivo = anolectivo
        _Designacao = designacao
    End Sub
End Class
End Namespace
