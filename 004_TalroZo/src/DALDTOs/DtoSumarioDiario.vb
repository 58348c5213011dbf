' Represents one daily summary record. It holds the summary key, the summary date and recording
' date as strings, foreign keys for discipline, teacher, class and shift offering, and two text
' fields. An instance is built either from all nine values or by copying an existing one; Clone
' uses that copy path.
Namespace DALDTOs
Public Class DtoSumarioDiario
    Private _PkSumarioDiario As Integer
    ''' <summary>
    ''' Both dates are plain strings with no parsing or checking here, so their format is whatever
    ''' the caller supplies.
    ''' </summary>
    Private _DataSumario As String
    Private _DataGravacao As String
    Private _FkDisciplina As Integer
    Private _FkProfessor As Integer
    Private _FkTurma As Integer
    Private _FkOfertaTurno As Integer
    Private _SumarioAulasConjuntas As String
    Private _DescricaoSumario As String

    Public Property PkSumarioDiario() As Integer
        Get
            Return _PkSumarioDiario
        End Get
        Set(ByVal value As Integer)
            _PkSumarioDiario = value
        End Set
    End Property

    Public Property FkDisciplina() As Integer
        Get
            Return _FkDisciplina
        End Get
        Set(ByVal value As Integer)
            _FkDisciplina = value
        End Set
    End Property

    Public Property FkProfessor() As Integer
        Get
            Return _FkProfessor
        End Get
        Set(ByVal value As Integer)
            _FkProfessor = value
        End Set
    End Property


    Public Property FkOfertaTurno() As Integer
        Get
            Return _FkOfertaTurno
        End Get
        Set(ByVal value As Integer)
            _FkOfertaTurno = value
        End Set
    End Property

    Public Property FkTurma() As Integer
        Get
            Return _FkTurma
        End Get
        Set(ByVal value As Integer)
            _FkTurma = value
        End Set
    End Property

    Public Property DataSumario() As String
        Get
            Return _DataSumario
        End Get
        Set(ByVal value As String)
            _DataSumario = value
        End Set
    End Property

    Public Property DataGravacao() As String
        Get
            Return _DataGravacao
        End Get
        Set(ByVal value As String)
            _DataGravacao = value
        End Set
    End Property


    Public Property SumarioAulasConjuntas() As String
        Get
            Return _SumarioAulasConjuntas
        End Get
        Set(ByVal value As String)
            _SumarioAulasConjuntas = value
        End Set
    End Property


    Public Property DescricaoSumario() As String
        Get
            Return _DescricaoSumario
        End Get
        Set(ByVal value As String)
            _DescricaoSumario = value
        End Set
    End Property

#Region "clone"

    ''' <summary>
    ''' Every field is either an Integer or an immutable String. Changing a property on the returned
    ''' copy therefore never affects the original.
    ''' </summary>
    Public Function Clone() As DtoSumarioDiario
        Return New DtoSumarioDiario(Me)
    End Function

    ''' <summary>
    ''' Copy constructor. If d is Nothing, it throws a NullReferenceException on the first member
    ''' read.
    ''' </summary>
    Public Sub New(ByVal d As DtoSumarioDiario)

        ' The key goes through the property setter while the other values are written straight to
        ' the fields. Visual Basic ignores case in names, so the mixed casing below still refers
        ' to the same members.
        Me.Pksumariodiario = d.Pksumariodiario
        _DataSumario = d.DataSumario
        _DataGravacao = d.DataGravacao
        _FKDisciplina = d.FKDisciplina
        _FKProfessor = d.FKProfessor
        _FKTurma = d.FKTurma
        _FKOfertaTurno = d.FKOfertaTurno
        _sumarioAulasConjuntas = d.sumarioAulasConjuntas
        _DescricaoSumario = d.DescricaoSumario

    End Sub
#End Region

    ''' <summary>
    ''' Nine positional arguments, with four Integer keys in a row (discipline, teacher, class,
    ''' offering). Swapping any two of them still compiles and only changes which key ends up in
    ''' which field.
    ''' </summary>
    Public Sub New(ByVal pkSumarioDiario As Integer, ByVal dataSumario As String, ByVal dataGravacao As String, ByVal fkDisciplina As Integer, ByVal fkProfessor As Integer,
                   ByVal fkTurma As Integer, ByVal fkOfertaTurno As Integer, ByVal sumarioAulasConjuntas As String, ByVal descricaoSumario As String)

        _PkSumarioDiario = pkSumarioDiario
        _DataSumario = dataSumario
        _DataGravacao = dataGravacao
        _FkDisciplina = fkDisciplina
        _FkProfessor = fkProfessor
        _FkTurma = fkTurma
        _FkOfertaTurno = fkOfertaTurno
        _SumarioAulasConjuntas = sumarioAulasConjuntas
        _DescricaoSumario = descricaoSumario

    End Sub
End Class
End Namespace
