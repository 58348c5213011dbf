' Holds one school's row of pre-school counts: a row key, the school key, the school's code as a
' String, its name, the number of classes, and eight child counts split by age from 3 to 6 and by
' sex M or F. The constructor sets every backing field, and each property reads or replaces
' exactly one. No total or cross-check is computed, so any sum across ages or sexes is left to the
' caller.
Namespace DALDTOs
Public Class DTOExportacaoMisiPreEscolar
    ''' <summary>
    ''' After the first five arguments the counts come in age order, male then female for each age:
    ''' Idade3SexoM, Idade3SexoF, Idade4SexoM and so on. All eleven numeric arguments are Integer,
    ''' so a shifted argument compiles silently.
    ''' </summary>
    Sub New(PKExportacaoMISIPreEscolar As Integer, FKEscola As Integer,  CodEscolaMISI As String, NomeEscola As String,TotalTurmas As Integer,  Idade3SexoM As Integer, Idade3SexoF As Integer, Idade4SexoM As Integer, Idade4SexoF As Integer, Idade5SexoM As Integer, Idade5SexoF As Integer, Idade6SexoM As Integer, Idade6SexoF As Integer)
        _PK_ExportacaoMISIPreEscolar = PKExportacaoMISIPreEscolar
        _FK_Escola = FKEscola
        _CodEscola_MISI = CodEscolaMISI
        _Nome_Escola = NomeEscola
        _Total_Turmas = TotalTurmas
        _Idade3_SexoM = Idade3SexoM
        _Idade3_SexoF = Idade3SexoF
        _Idade4_SexoM = Idade4SexoM
        _Idade4_SexoF = Idade4SexoF
        _Idade5_SexoM = Idade5SexoM
        _Idade5_SexoF = Idade5SexoF
        _Idade6_SexoM = Idade6SexoM
        _Idade6_SexoF = Idade6SexoF
    End Sub

    Private _PK_ExportacaoMISIPreEscolar as Integer
    Private _FK_Escola As Integer
    ''' <summary>
    ''' Stored as a String, so any leading zeros in the code are kept rather than lost to numeric
    ''' conversion.
    ''' </summary>
    Private _CodEscola_MISI As String
    Private _Nome_Escola As String
    ''' <summary>
    ''' The number of classes for the school, which is neither derived from nor checked against the
    ''' child counts.
    ''' </summary>
    Private _Total_Turmas As Integer
    ''' <summary>
    ''' Each age has one male and one female counter. For example, Idade3_SexoM = 4 and Idade3_SexoF
    ''' = 6 means a caller summing them gets 10 children aged 3. Negative counts are not rejected.
    ''' </summary>
    Private _Idade3_SexoM As Integer
    Private _Idade3_SexoF As Integer
    Private _Idade4_SexoM As Integer
    Private _Idade4_SexoF As Integer
    Private _Idade5_SexoM As Integer
    Private _Idade5_SexoF As Integer
    Private _Idade6_SexoM As Integer
    Private _Idade6_SexoF As Integer


    Public Property PK_ExportacaoMISIPreEscolar As Integer
        Get
            Return _PK_ExportacaoMISIPreEscolar
        End Get
        Set(value As Integer)
            _PK_ExportacaoMISIPreEscolar = value
        End Set
    End Property

    Public Property FK_Escola As Integer
        Get
            Return _FK_Escola
        End Get
        Set(value As Integer)
            _FK_Escola = value
        End Set
    End Property

    Public Property CodEscola_MISI As String
        Get
            Return _CodEscola_MISI
        End Get
        Set(value As String)
            _CodEscola_MISI = value
        End Set
    End Property

    Public Property Nome_Escola As String
        Get
            Return _Nome_Escola
        End Get
        Set(value As String)
            _Nome_Escola = value
        End Set
    End Property

    Public Property Total_Turmas As Integer
        Get
            Return _Total_Turmas
        End Get
        Set(value As Integer)
            _Total_Turmas = value
        End Set
    End Property

    Public Property Idade3_SexoM As Integer
        Get
            Return _Idade3_SexoM
        End Get
        Set(value As Integer)
            _Idade3_SexoM = value
        End Set
    End Property

    Public Property Idade3_SexoF As Integer
        Get
            Return _Idade3_SexoF
        End Get
        Set(value As Integer)
            _Idade3_SexoF = value
        End Set
    End Property

    Public Property Idade4_SexoM As Integer
        Get
            Return _Idade4_SexoM
        End Get
        Set(value As Integer)
            _Idade4_SexoM = value
        End Set
    End Property

    Public Property Idade4_SexoF As Integer
        Get
            Return _Idade4_SexoF
        End Get
        Set(value As Integer)
            _Idade4_SexoF = value
        End Set
    End Property

    Public Property Idade5_SexoM As Integer
        Get
            Return _Idade5_SexoM
        End Get
        Set(value As Integer)
            _Idade5_SexoM = value
        End Set
    End Property

    Public Property Idade5_SexoF As Integer
        Get
            Return _Idade5_SexoF
        End Get
        Set(value As Integer)
            _Idade5_SexoF = value
        End Set
    End Property

    Public Property Idade6_SexoM As Integer
        Get
            Return _Idade6_SexoM
        End Get
        Set(value As Integer)
            _Idade6_SexoM = value
        End Set
    End Property

    Public Property Idade6_SexoF As Integer
        Get
            Return _Idade6_SexoF
        End Get
        Set(value As Integer)
            _Idade6_SexoF = value
        End Set
    End Property
End Class
End Namespace
