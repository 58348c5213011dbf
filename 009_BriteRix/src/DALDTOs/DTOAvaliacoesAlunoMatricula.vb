' Represents one assessment record of a student's enrolment: its key, the enrolment key, the date,
' the assessment type, grade and comments as text, the professor, the subject with its name, and
' the start and end times. The full constructor fills every field, and the shorter one delegates
' to it with neutral subject and time values, so both paths leave the object fully initialised.
' Two read-only properties return the same key and enrolment key under the enrolment-line names,
' so code written for either naming reads the same data.
Namespace DALDTOs

    Public Class DTOAvaliacoesAlunoMatricula


        Private _Pk_MatriculaRegistoAvaliacao As Integer
        Public Property Pk_MatriculaRegistoAvaliacao() As Integer
            Get
                Return _Pk_MatriculaRegistoAvaliacao
            End Get
            Set(ByVal value As Integer)
                _Pk_MatriculaRegistoAvaliacao = value
            End Set
        End Property

        Private _Fk_Matricula As Integer
        Public Property Fk_Matricula() As Integer
            Get
                Return _Fk_Matricula
            End Get
            Set(ByVal value As Integer)
                _Fk_Matricula = value
            End Set
        End Property

        ''' <summary>
        ''' The only real date value here; the times further down stay as text.
        ''' </summary>
        Private _DataAvaliacao As DateTime
        Public Property DataAvaliacao() As DateTime
            Get
                Return _DataAvaliacao
            End Get
            Set(ByVal value As DateTime)
                _DataAvaliacao = value
            End Set
        End Property

        Private _TipoAvaliacao As String
        Public Property TipoAvaliacao() As String
            Get
                Return _TipoAvaliacao
            End Get
            Set(ByVal value As String)
                _TipoAvaliacao = value
            End Set
        End Property

        ''' <summary>
        ''' The grade is kept as text, so non-numeric grades are stored as they are.
        ''' </summary>
        Private _Nota As String
        Public Property Nota() As String
            Get
                Return _Nota
            End Get
            Set(ByVal value As String)
                _Nota = value
            End Set
        End Property

        Private _Comentarios As String
        Public Property Comentarios() As String
            Get
                Return _Comentarios
            End Get
            Set(ByVal value As String)
                _Comentarios = value
            End Set
        End Property


        Private _Fk_Professor As Integer
        Public Property Fk_Professor() As Integer
            Get
                Return _Fk_Professor
            End Get
            Set(ByVal value As Integer)
                _Fk_Professor = value
            End Set
        End Property


        Private _FK_Disciplina As Integer
        Public Property FK_Disciplina() As Integer
            Get
                Return _FK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _FK_Disciplina = value
            End Set
        End Property


        Private _Nome_Disciplina As String
        Public Property Nome_Disciplina() As String
            Get
                Return _Nome_Disciplina
            End Get
            Set(ByVal value As String)
                _Nome_Disciplina = value
            End Set
        End Property

        ''' <summary>
        ''' Start and end times are auto-properties, unlike the members above, which have explicit
        ''' backing fields.
        ''' </summary>
        Public Property HoraInicio As String

        Public Property HoraTermo As String

        ''' <summary>
        ''' The last two string arguments are the start and end times, in that order; swapping them,
        ''' or any of the integer keys, compiles without error.
        ''' </summary>
        Public Sub New(ByVal PKMatriculaRegistoAvaliacao As Integer, ByVal FKMatricula As Integer, ByVal DataDaAvaliacao As DateTime, ByVal TipoDaAvaliacao As String, ByVal NotaAvaliacao As String, ByVal ComentariosAvaliacao As String, ByVal FKProfessor As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal horaInicio As String, ByVal horaTermo As String)
            _Pk_MatriculaRegistoAvaliacao = PKMatriculaRegistoAvaliacao
            _Fk_Matricula = FKMatricula
            _DataAvaliacao = DataDaAvaliacao
            _TipoAvaliacao = TipoDaAvaliacao
            _Nota = NotaAvaliacao
            _Comentarios = ComentariosAvaliacao
            _Fk_Professor = FKProfessor
            _FK_Disciplina = FKDisciplina
            _Nome_Disciplina = NomeDisciplina
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
        End Sub


        ''' <summary>
        ''' An assessment of an enrolment line (M_LinhaMatriculaRegistoAvaliacao) as part 009 lists
        ''' them: no subject and no times.
        ''' </summary>
        Public Sub New(ByVal PKLinhaMatriculaRegistoAvaliacao As Integer, ByVal FKLinhaMatricula As Integer, ByVal DataDaAvaliacao As DateTime, ByVal TipoDaAvaliacao As String, ByVal NotaAvaliacao As String, ByVal ComentariosAvaliacao As String, ByVal FKProfessor As Integer)
            ' Fills the subject key with 0 and the subject name and both times with empty text
            ' rather than Nothing, so readers of those properties get a string without a null
            ' check.
            Me.New(PKLinhaMatriculaRegistoAvaliacao, FKLinhaMatricula, DataDaAvaliacao, TipoDaAvaliacao, NotaAvaliacao, ComentariosAvaliacao, FKProfessor, 0, "", "", "")
        End Sub

        ''' <summary>The key and the enrolment key under the names of the enrolment-line form.</summary>
        Public ReadOnly Property Pk_LinhaMatriculaRegistoAvaliacao As Integer
            Get
                ' Reads the Pk_MatriculaRegistoAvaliacao property, so a later change through that
                ' setter shows up here too; this alias has no setter of its own.
                Return Pk_MatriculaRegistoAvaliacao
            End Get
        End Property

        Public ReadOnly Property Fk_LinhaMatricula As Integer
            Get
                ' Mirrors Fk_Matricula in the same way and is also read-only.
                Return Fk_Matricula
            End Get
        End Property

    End Class

End Namespace
