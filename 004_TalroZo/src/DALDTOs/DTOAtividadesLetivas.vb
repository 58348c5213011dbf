' Holds one teaching-activity row as plain data: class group, course and subject with their ids
' and names, theoretical, practical and PCT hour counts, school year, staff id and a
' class-director flag. Each property reads and writes its own private field with no checks or
' conversion. Callers fill an instance through the public setters after construction. The only
' logic is the constructor, which gives every string an empty value so that reading a fresh
' instance never yields Nothing.
Namespace DALDTOs
    Public Class DTOAtividadesLetivas
        ''' <summary>
        ''' Row key; 0 after construction, so 0 can be read as "not yet set".
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property Turma() As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property
        Private _Turma As String

        ''' <summary>
        ''' Numeric course id, kept separately from CodCurso and the Curso name; nothing here keeps
        ''' the three consistent, so whoever fills the object must set them together.
        ''' </summary>
        Public Property IDCurso() As Integer
            Get
                Return _IDCurso
            End Get
            Set(ByVal value As Integer)
                _IDCurso = value
            End Set
        End Property
        Private _IDCurso As Integer

        Public Property IDDisciplina() As Integer
            Get
                Return _IDDisciplina
            End Get
            Set(ByVal value As Integer)
                _IDDisciplina = value
            End Set
        End Property
        Private _IDDisciplina As Integer

        Public Property Disciplina() As String
            Get
                Return _Disciplina
            End Get
            Set(ByVal value As String)
                _Disciplina = value
            End Set
        End Property
        Private _Disciplina As String

        ''' <summary>
        ''' The three hour counts are independent Integers; no total is stored or derived, so a
        ''' caller needing one must add HorasTeoricas, HorasPraticas and HorasPCT itself.
        ''' </summary>
        Public Property HorasTeoricas() As Integer
            Get
                Return _HorasTeoricas
            End Get
            Set(ByVal value As Integer)
                _HorasTeoricas = value
            End Set
        End Property
        Private _HorasTeoricas As Integer

        Public Property HorasPraticas() As Integer
            Get
                Return _HorasPraticas
            End Get
            Set(ByVal value As Integer)
                _HorasPraticas = value
            End Set
        End Property
        Private _HorasPraticas As Integer

        Public Property HorasPCT() As Integer
            Get
                Return _HorasPCT
            End Get
            Set(ByVal value As Integer)
                _HorasPCT = value
            End Set
        End Property
        Private _HorasPCT As Integer

        ''' <summary>
        ''' School year is kept as text, not a number or date, so comparisons on it are string
        ''' comparisons.
        ''' </summary>
        Public Property AnoLetivo() As String
            Get
                Return _AnoLetivo
            End Get
            Set(ByVal value As String)
                _AnoLetivo = value
            End Set
        End Property
        Private _AnoLetivo As String

        Public Property IdPessoal() As Integer
            Get
                Return _IdPessoal
            End Get
            Set(ByVal value As Integer)
                _IdPessoal = value
            End Set
        End Property
        Private _IdPessoal As Integer

        Public Property Curso() As String
            Get
                Return _Curso
            End Get
            Set(ByVal value As String)
                _Curso = value
            End Set
        End Property
        Private _Curso As String

        ''' <summary>
        ''' CodCurso is the one property the constructor does not assign, so it keeps Integer's
        ''' default of 0.
        ''' </summary>
        Public Property CodCurso() As Integer
            Get
                Return _CodCurso
            End Get
            Set(ByVal value As Integer)
                _CodCurso = value
            End Set
        End Property
        Private _CodCurso As Integer

        ''' <summary>
        ''' The public name starts with an underscore, so its backing field needs a double
        ''' underscore to avoid a clash.
        ''' </summary>
        Public Property _DiretorTurma() As Boolean
            Get
                Return __DiretorTurma
            End Get
            Set(ByVal value As Boolean)
                __DiretorTurma = value
            End Set
        End Property
        Private __DiretorTurma As Boolean

        ''' <summary>
        ''' Assigns through the properties rather than the fields; strings become "", numbers 0 and
        ''' the flag False.
        ''' </summary>
        Public Sub New()
            Id = 0
            Turma = ""
            IDCurso = 0
            IDDisciplina = 0
            Disciplina = ""
            HorasPCT = 0
            HorasPraticas = 0
            HorasTeoricas = 0
            AnoLetivo = ""
            IdPessoal = 0
            Curso = ""
            _DiretorTurma = False

        End Sub
    End Class
End Namespace
