' Describes a teacher's assignment to a subject. It can be filled either at the curricular-offer
' level or at the shift level, through two constructors that fill different subsets of the
' properties. Properties a constructor does not set keep their defaults. IsDoAluno, IsGlobal and
' IdAlunosDisciplinaProfessor are not set by either constructor and can only be filled through
' their setters.
Namespace DALDTOs

    Public Class DTOProfessoresDaDisciplina
        Public Property PK_OfertaProfessor As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property FK_Professor As Integer
        Public Property Professor As String
        Public Property Inicio As Date
        Public Property Fim As Date
        Public Property Activo As Boolean
        Public Property FK_OfertaTurno As Integer
        Public Property Turno As Integer
        Public Property IsDoAluno As Boolean
        Public Property IsGlobal As Boolean
        Public Property IdAlunosDisciplinaProfessor As Integer
        ''' <summary>
        ''' These nullable keys and the date can be Nothing, which means no substituted offer,
        ''' attribution date or reason. Nothing is a different value from 0.
        ''' </summary>
        Public Property Fk_OfertaProfessorSubstituido As Integer?
        Public Property DataAtribuicao As DateTime?
        Public Property Fk_Motivo As Integer?


        ''' <summary>
        ''' Optional arguments that are left out become Nothing, not 0. PK_ProfessorTurno,
        ''' NomeReduzido and FK_ProfessorSubstitui stay at their defaults.
        ''' </summary>
        Public Sub New(ByVal PKOfertaProfessor As Integer, ByVal FKOfertaCurricular As Integer, ByVal FKProfessor As Integer, ByVal Professor As String,
                       ByVal InicioActivo As Date, FimActivo As Date, ByVal ProfessorActivo As Boolean, ByVal FKOfertaTurno As Integer, ByVal NumeroTurno As Integer,
                       Optional ByVal FKOfertaProfSubs As Integer? = Nothing,
                       Optional ByVal DataAtrib As Date? = Nothing,
                       Optional ByVal FKMotivo As Integer? = Nothing)
            Me.PK_OfertaProfessor = PKOfertaProfessor
            Me.FK_OfertaCurricular = FKOfertaCurricular
            Me.FK_Professor = FKProfessor
            Me.Professor = Professor
            Me.Inicio = InicioActivo
            Me.Fim = FimActivo
            Me.Activo = ProfessorActivo
            Me.FK_OfertaTurno = FKOfertaTurno
            Me.Turno = NumeroTurno
            Me.Fk_OfertaProfessorSubstituido = FKOfertaProfSubs
            Me.DataAtribuicao = DataAtrib
            Me.Fk_Motivo = FKMotivo
        End Sub


        ''' <summary>
        ''' These three properties are set only by the shift-level constructor below.
        ''' </summary>
        Public Property PK_ProfessorTurno As Integer
        Public Property NomeReduzido As String
        Public Property FK_ProfessorSubstitui As Integer?

        ''' <summary>A teacher of one shift (ProfessorTurno) of the subject, as part 009 keeps them.</summary>
        Public Sub New(ByVal PKProfessorTurno As Integer, ByVal FKOfertaTurno As Integer, ByVal NumeroTurno As Integer, ByVal FKProfessor As Integer,
                       ByVal Professor As String, ByVal NomeReduzido As String, ByVal InicioActivo As Date, ByVal FimActivo As Date,
                       ByVal ProfessorActivo As Boolean, ByVal FKProfessorSubstitui As Integer?)
            ' PK_OfertaProfessor and FK_OfertaCurricular stay 0, and the offer-level substitution,
            ' date and reason stay Nothing.
            Me.PK_ProfessorTurno = PKProfessorTurno
            Me.FK_OfertaTurno = FKOfertaTurno
            Me.Turno = NumeroTurno
            Me.FK_Professor = FKProfessor
            Me.Professor = Professor
            Me.NomeReduzido = NomeReduzido
            Me.Inicio = InicioActivo
            Me.Fim = FimActivo
            Me.Activo = ProfessorActivo
            Me.FK_ProfessorSubstitui = FKProfessorSubstitui
        End Sub

    End Class
End Namespace
