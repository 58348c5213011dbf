' Holds a class director's teacher key and name, and the weekly reception slot as a day number
' with display texts, plus an optional lesson-time key. The six-argument constructor chains to the
' five-argument one and then sets that key, which otherwise stays 0. The short-name lookup reads
' the teacher record on demand.
Namespace DALDTOs
    Public Class DTODirectorTurma
        Private _PK_Professor As Integer
        Property PK_Professor() As Integer
            Get
                Return _PK_Professor
            End Get
            Set(ByVal Value As Integer)
                _PK_Professor = Value
            End Set
        End Property

        Private _Nome As String
        Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal Value As String)
                _Nome = Value
            End Set
        End Property

        Private _DiaAtendimentoNumero As Integer
        Property DiaAtendimentoNumero() As Integer
            Get
                Return _DiaAtendimentoNumero
            End Get
            Set(ByVal Value As Integer)
                _DiaAtendimentoNumero = Value
            End Set
        End Property

        Private _DiaAtendimentoTexto As String
        Property DiaAtendimentoTexto() As String
            Get
                Return _DiaAtendimentoTexto
            End Get
            Set(ByVal Value As String)
                _DiaAtendimentoTexto = Value
            End Set
        End Property

        Private _HoraAtendimento As String
        Property HoraAtendimento() As String
            Get
                Return _HoraAtendimento
            End Get
            Set(ByVal Value As String)
                _HoraAtendimento = Value
            End Set
        End Property

        Public Sub New(PKProfessor As Integer, NomeDT As String, DiaSemanaInteiro As Integer, DiaSemanaTexto As String, HoraTexto As String)
            Me.PK_Professor = PKProfessor
            Me.Nome = NomeDT
            Me.DiaAtendimentoNumero = DiaSemanaInteiro
            Me.DiaAtendimentoTexto = DiaSemanaTexto
            Me.HoraAtendimento = HoraTexto
        End Sub

        ''' <summary>The lesson time (D_AnoLectivoTempoLectivo) in which the class director receives.</summary>
        Public Property FK_TempoLectivoAtendimento As Integer

        ''' <summary>The director's short name (the teacher's NomeReduzido), else the name held here.</summary>
        Public Function GetNomeReduzidoOuNormal() As String
            ' A lookup runs only for a positive key, so a director built with key 0 never queries
            ' the teacher. A new DALIDENT.Professor is created on every call, so the result is not
            ' cached.
            Dim reduzido As String = If(PK_Professor > 0, New DALIDENT.Professor(PK_Professor).NomeReduzido, Nothing)
            ' A blank or whitespace short name falls back to Nome, so key 12 with a NomeReduzido
            ' of "" returns the stored Nome.
            Return If(String.IsNullOrWhiteSpace(reduzido), Nome, reduzido)
        End Function

        Public Sub New(PKProfessor As Integer, NomeDT As String, DiaSemanaInteiro As Integer, DiaSemanaTexto As String, FKTempoLectivo As Integer, HoraTexto As String)
            ' Reuses the basic constructor, so both overloads set the same five members in one
            ' place.
            Me.New(PKProfessor, NomeDT, DiaSemanaInteiro, DiaSemanaTexto, HoraTexto)
            FK_TempoLectivoAtendimento = FKTempoLectivo
        End Sub

    End Class
End Namespace
