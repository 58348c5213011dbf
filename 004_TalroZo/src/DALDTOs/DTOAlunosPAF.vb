' Holds one student's row for a PAF project: enrolment keys, process and class-order numbers,
' name, project title, supervisor key with full and shortened names, and the numeric grade with
' its date, all filled once through the constructor.
Namespace DALDTOs
    Public Class DTOAlunosPAF

        Public Property PK_MatriculaAlunoPAF As Integer

        Public Property Processo As Integer

        Public Property NumOrdemTurma As Integer

        Public Property FK_Aluno As Integer

        Public Property Nome As String

        Public Property Projecto As String

        Public Property FK_Orientador As Integer

        Public Property Orientador As String

        Public Property OrientadorReduzido As String

        Public Property Nota_PAF As Double

        Public Property Data_Nota As String

        Public Property PK_Matricula As Integer


        ''' <summary>
        ''' Assigns the underscore-prefixed backing fields that VB creates for each auto-implemented
        ''' property. Arguments are positional: NumeroProcesso fills Processo and OrdemNaTurma fills
        ''' NumOrdemTurma. DataNota is stored as text with no parsing.
        ''' </summary>
        Public Sub New(ByVal PKMAtriculaAlunoPAF As Integer, ByVal NumeroProcesso As Integer,
                         ByVal OrdemNaTurma As Integer, ByVal FKALuno As Integer,
                         ByVal NomeAluno As String, ByVal NomeProjecto As String, ByVal FKOrientador As Integer, ByVal NomeOrientador As String,
                       ByVal NomeOrientadorReduzido As String, ByVal NotaPAF As Double, ByVal DataNota As String, pkMatricula As Integer)
            Me._PK_MatriculaAlunoPAF = PKMAtriculaAlunoPAF
            Me._Processo = NumeroProcesso
            Me._NumOrdemTurma = OrdemNaTurma
            Me._FK_Aluno = FKALuno
            Me._Nome = NomeAluno
            Me._Projecto = NomeProjecto
            Me._FK_Orientador = FKOrientador
            Me._Orientador = NomeOrientador
            Me._OrientadorReduzido = NomeOrientadorReduzido
            Me._Nota_PAF = NotaPAF
            Me._Data_Nota = DataNota
            Me._PK_Matricula = pkMatricula

        End Sub

    End Class

End Namespace
