' Bundles what one secondary enrolment needs into a single object: the student as an IdentAluno,
' the disciplines as DTODisciplinasParaMatricular items, the AnoLectivo, a
' DTOMatriculaAProcessarSecundario and the strings held in lEscolhas. The constructor stores each
' argument as given, so both lists and both objects are shared with the caller, and changes made
' through either side are seen by the other.
Imports TalroZo.DALDTOs
Imports InovarDal.DALIDENT

Namespace DALDTOs
    Public Class DTOMatriculaSecundario
        Private _Aluno As IdentAluno

        Public Property ALuno() As IdentAluno
            Get
                Return _Aluno
            End Get
            Set(ByVal value As IdentAluno)
                _Aluno = value
            End Set
        End Property

        Private _ListaDisciplinas As List(Of DTODisciplinasParaMatricular)
        Public Property ListaDisciplinas() As List(Of DTODisciplinasParaMatricular)
            Get
                Return _ListaDisciplinas
            End Get
            Set(ByVal value As List(Of DTODisciplinasParaMatricular))
                _ListaDisciplinas = value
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

        Private _dtoMatriculaALuno As DTOMatriculaAProcessarSecundario
        Public Property dtoMatriculaAluno() As DTOMatriculaAProcessarSecundario
            Get
                Return _dtoMatriculaALuno
            End Get
            Set(ByVal value As DTOMatriculaAProcessarSecundario)
                _dtoMatriculaALuno = value
            End Set
        End Property

        Private _lEscolhas As List(Of String)
        Public Property lEscolhas() As List(Of String)
            Get
                Return _lEscolhas
            End Get
            Set(ByVal value As List(Of String))
                _lEscolhas = value
            End Set
        End Property

        ''' <summary>
        ''' Writes to the backing fields rather than the properties because parameter names such as
        ''' aluno and dtoMatriculaALuno match property names apart from case, which Visual Basic
        ''' treats as the same identifier. Nothing is accepted for any argument.
        ''' </summary>
        Public Sub New(aluno As IdentAluno, listaDisciplinas As List(Of DTODisciplinasParaMatricular), anoLectivo As Integer, dtoMatriculaALuno As DTOMatriculaAProcessarSecundario, lEscolhas As List(Of String))
            _Aluno = aluno
            _ListaDisciplinas = listaDisciplinas
            _AnoLectivo = anoLectivo
            _dtoMatriculaALuno = dtoMatriculaALuno
            _lEscolhas = lEscolhas
        End Sub

    End Class
End Namespace
