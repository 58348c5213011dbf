' Bundles one enrolment's summary row: student identity, a pass flag, class counts, absences split
' three ways, and status keys and labels. Absence totals and attended classes are computed on each
' read from the stored counts, so they always match the current property values and need no
' refresh after a setter runs.
Namespace DALDTOs
    Public Class DTOAlunoESintese

        Public Property FK_Matricula As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property NumOrdem As Integer
        Public Property Transita As Boolean

        Public Property AulasPrevistas As Integer
        Public Property AulasDadas As Integer
        Public ReadOnly Property AulasAssistidas As Integer
            Get
                ' Attended classes are given classes minus all absences, floored at zero. For
                ' example, 30 given with 5+3+1 absences yields 21, while 4 given with 6 absences
                ' yields 0 rather than -2.
                Dim a As Integer = AulasDadas - FaltasTotais
                Return If(a < 0, 0, a)
            End Get
        End Property

        Public Property FaltasJustificadas As Integer
        Public Property FaltasDisciplinares As Integer
        Public Property FaltasInjustificadas As Integer
        Public ReadOnly Property FaltasTotais As Integer
            Get
                ' This is the sum of all three absence kinds and feeds AulasAssistidas; justified
                ' absences count here but are left out of FaltasInjustificadasEDisciplinares
                ' below.
                Return FaltasJustificadas + FaltasInjustificadas + FaltasDisciplinares
            End Get
        End Property
        Public ReadOnly Property FaltasInjustificadasEDisciplinares As Integer
            Get
                Return FaltasInjustificadas + FaltasDisciplinares
            End Get
        End Property

        Public Property FK_Aluno As Integer
        Public Property PK_Situacao As Integer
        Public Property PK_SituacaoDaMatricula As Integer

        Public Property Situacao As String
        Public Property SituacaoDaMatricula As String

        Public Property FK_LinhaMatricula As Integer
        Public Property FK_OfertaTurno As Integer


        ''' <summary>
        ''' The parameter order differs from the property order: faltasJustificadas comes before
        ''' faltasInjustificadas, and fkSituacao and fkSituacaoDaMatricula fill the PK_ properties,
        ''' so callers must follow this signature.
        ''' </summary>
        Public Sub New(fkMatricula As Integer,
                       nome As String,
                       processo As Integer,
                       numOrdem As Integer,
                       transita As Boolean,
                       aulasPrevistas As Integer,
                       aulasDadas As Integer,
                       faltasJustificadas As Integer,
                       faltasInjustificadas As Integer,
                       faltasDisciplinares As Integer,
                       fkAluno As Integer,
                       fkSituacao As Integer,
                       fkSituacaoDaMatricula As Integer,
                       situacao As String,
                       situacaoDaMatricula As String,
                       fkLinhaMatricula As Integer,
                       fkOfertaTurno As Integer)
            MyBase.New()
            FK_Matricula = fkMatricula
            Me.Nome = nome
            Me.Processo = processo
            Me.NumOrdem = numOrdem
            Me.Transita = transita
            Me.AulasPrevistas = aulasPrevistas
            Me.AulasDadas = aulasDadas
            Me.FaltasInjustificadas = faltasInjustificadas
            Me.FaltasJustificadas = faltasJustificadas
            Me.FaltasDisciplinares = faltasDisciplinares
            FK_Aluno = fkAluno
            PK_Situacao = fkSituacao
            PK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me.Situacao = situacao
            Me.SituacaoDaMatricula = situacaoDaMatricula
            FK_LinhaMatricula = fkLinhaMatricula
            FK_OfertaTurno = fkOfertaTurno
        End Sub

    End Class

End Namespace
