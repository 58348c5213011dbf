' Describes one VisitaEstudo row: Local, Data, Ano, IdEscola, IDTrimestre, AnoLectivo and Turma,
' plus student counts and amounts split into A and B parts with totals. Every value arrives
' through one seventeen-argument constructor and is stored unchanged; no total is derived from its
' parts. The properties stay writable, so a caller changing a part must update the matching total
' itself.
Namespace DALDTOsSASE
Public Class DTOVisitaEstudo
    Private _PkVisitaEstudo As Integer
    Private _Local As String
    ''' <summary>
    ''' Data is a Date while Ano and AnoLectivo are separate Integers; the constructor does not
    ''' derive either from Data.Year.
    ''' </summary>
    Private _Data As Date
    Private _Ano As Integer
    ''' <summary>
    ''' TAEscA and TAEscB are kept as two counts; neither is checked against the other or against
    ''' TotalAlunos.
    ''' </summary>
    Private _TAEscA As Integer
    Private _TAEscB As Integer
    ''' <summary>
    ''' Not computed from TAEscA and TAEscB: passing 12 and 8 with totalalunos 25 keeps 25.
    ''' </summary>
    Private _TotalAlunos As Integer
    Private _DAEscA As Double
    Private _DAEscB As Double
    Private _DPEscA As Double
    Private _DPEscB As Double
    ''' <summary>
    ''' Likewise stored as passed, not as the sum of DAEscA, DAEscB, DPEscA and DPEscB; for example
    ''' 10, 5, 3 and 2 with totald 30 keeps 30.
    ''' </summary>
    Private _TotalD As Double
    ''' <summary>
    ''' A free String; the class accepts any value, including Nothing.
    ''' </summary>
    Private _TipoDespesa As String
    Private _IdEscola As Integer
    ''' <summary>
    ''' Kept next to AnoLectivo and Ano as a plain Integer; nothing here checks that the Trimestre
    ''' belongs to that year.
    ''' </summary>
    Private _IDTrimestre As Integer
    Private _AnoLectivo As Integer
    Private _Turma As String

    Public Property PkVisitaEstudo() As Integer
        Get
            Return _PkVisitaEstudo
        End Get

        Set(value As Integer)
            _PkVisitaEstudo = value
        End Set
    End Property

    Public Property Local() As String
        Get
            Return _Local
        End Get

        Set(value As String)
            _Local = value
        End Set
    End Property

    Public Property Data() As Date
        Get
            Return _Data
        End Get

        Set(value As Date)
            _Data = value
        End Set
    End Property

    Public Property Ano() As Integer
        Get
            Return _Ano
        End Get

        Set(value As Integer)
            _Ano = value
        End Set
    End Property

    Public Property TAEscA() As Integer
        Get
            Return _TAEscA
        End Get

        Set(value As Integer)
            _TAEscA = value
        End Set
    End Property

    Public Property TAEscB() As Integer
        Get
            Return _TAEscB
        End Get

        Set(value As Integer)
            _TAEscB = value
        End Set
    End Property

    Public Property TotalAlunos() As Integer
        Get
            Return _TotalAlunos
        End Get

        Set(value As Integer)
            _TotalAlunos = value
        End Set
    End Property

    Public Property DAEscA() As Double
        Get
            Return _DAEscA
        End Get

        Set(value As Double)
            _DAEscA = value
        End Set
    End Property

    Public Property DAEscB() As Double
        Get
            Return _DAEscB
        End Get

        Set(value As Double)
            _DAEscB = value
        End Set
    End Property

    Public Property DPEscA() As Double
        Get
            Return _DPEscA
        End Get

        Set(value As Double)
            _DPEscA = value
        End Set
    End Property

    Public Property DPEscB() As Double
        Get
            Return _DPEscB
        End Get

        Set(value As Double)
            _DPEscB = value
        End Set
    End Property

    Public Property TotalD() As Double
        Get
            Return _TotalD
        End Get

        Set(value As Double)
            _TotalD = value
        End Set
    End Property

    Public Property TipoDespesa() As String
        Get
            Return _TipoDespesa
        End Get

        Set(value As String)
            _TipoDespesa = value
        End Set
    End Property

    Public Property IdEscola() As Integer
        Get
            Return _IdEscola
        End Get

        Set(value As Integer)
            _IdEscola = value
        End Set
    End Property

    Public Property IDTrimestre() As Integer
        Get
            Return _IDTrimestre
        End Get

        Set(value As Integer)
            _IDTrimestre = value
        End Set
    End Property


    Public Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get

        Set(value As Integer)
            _AnoLectivo = value
        End Set
    End Property

    Public Property Turma() As String
        Get
            Return _Turma
        End Get

        Set(value As String)
            _Turma = value
        End Set
    End Property

    ''' <summary>
    ''' Seventeen positional arguments with long runs of one type: four Integers from ano to
    ''' totalalunos, then five Doubles from daescA to totald, so a shifted argument still compiles.
    ''' Match the order exactly: key, local, data, ano, the A and B counts, the total count, the two
    ''' DA amounts, the two DP amounts, the total amount, tipodespesa, idescola, idtrimestre,
    ''' anolectivo, turma.
    ''' </summary>
    Public Sub New(pkVisitaEstudo As Integer, local As String, data As Date, ano As Integer, taescA As Integer, taescB As Integer, totalalunos As Integer, daescA As Double, daescB As Double, dpescA As Double, dpescB As Double, totald As Double, tipodespesa As String, idescola As Integer, idtrimestre As Integer, anolectivo As Integer, turma As String)
        _PkVisitaEstudo = pkVisitaEstudo
        _Local = local
        _Data = data
        _Ano = ano
        _TAEscA = taescA
        _TAEscB = taescB
        _TotalAlunos = totalalunos
        _DAEscA = daescA
        _DAEscB = daescB
        _DPEscA = dpescA
        _DPEscB = dpescB
        _TotalD = totald
        _TipoDespesa = tipodespesa
        _IdEscola = idescola
        _IDTrimestre = idtrimestre
        _AnoLectivo = anolectivo
        _Turma = turma
    End Sub

End Class
End Namespace
