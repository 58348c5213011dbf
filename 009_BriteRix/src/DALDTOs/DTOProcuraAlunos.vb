' Holds one student search hit: keys, process number, name, matched text, school, year and class.
' The full constructor sets every field except AppItem, and the shorter overload delegates to it.
Imports MilaLia.Core.Shared


Namespace DALDTOs
Public Class DTOProcuraAlunos
    Public Property PK_Aluno As Integer
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property ResultadoProcura As String
    Public Property Escola As String
    Public Property Ano As String
    Public Property Turma As String
    Public Property FK_Turma As Integer
    Public Property FK_Matricula As Integer
    ''' <summary>
    ''' Neither constructor sets this, so it stays Nothing until assigned.
    ''' </summary>
    Public Property AppItem As AppItem

    Public Sub New(ByVal PKAluno As Integer, ByVal ProcessoAluno As Integer, ByVal NomeAluno As String, ByVal ResultadoPesquisa As String, _
            ByVal NomeEscola As String, ByVal AnoAluno As String, ByVal TurmaAluno As String, ByVal IDTurma As Integer, ByVal pkMatricula As Integer)

        PK_Aluno = PKAluno
        Processo = ProcessoAluno
        Nome = NomeAluno
        ResultadoProcura = ResultadoPesquisa
        Escola = NomeEscola
        Ano = AnoAluno
        Turma = TurmaAluno
        FK_Turma = IDTurma
        FK_Matricula = pkMatricula
    End Sub

    ''' <summary>The search result as part 009 builds it: no school name and no enrolment key.</summary>
    Public Sub New(ByVal PKAluno As Integer, ByVal ProcessoAluno As Integer, ByVal NomeAluno As String, ByVal ResultadoPesquisa As String, _
            ByVal AnoAluno As String, ByVal TurmaAluno As String, ByVal IDTurma As Integer)
        ' Delegating fills the skipped values, so Escola becomes an empty string rather than
        ' Nothing and FK_Matricula becomes 0.
        Me.New(PKAluno, ProcessoAluno, NomeAluno, ResultadoPesquisa, "", AnoAluno, TurmaAluno, IDTurma, 0)
    End Sub
End Class
End Namespace
