' Describes one turma: its key and code, the school's key, code and name, a NIF, a year key, a
' turma name and its list of DTODisciplinaProfessorTurmaMISI entries. The constructor stores every
' value as given, with no checks.
Namespace DALDTOs
Public Class DTOTurmaMISI

    Public Property PK_Turma As Integer
    Public Property Codigo_Turma As String
    Public Property FK_Escola As Integer
    Public Property CodigoEscola_MISI As String
    Public Property NIF_DT As String
    Public Property FK_Ano As Integer
    Public Property Nome_Turma As String
    Public Property Nome_Escola As String
    Public Property Lista_Disciplinas As List(Of DTODisciplinaProfessorTurmaMISI)


    Public Sub New(ByVal PKTurma As Integer, ByVal CodigoTurma As String, ByVal FKEscola As Integer, ByVal CodigoEscolaMISI As String, ByVal NIFDT As String,
                   ByVal FKAno As Integer, ByVal NomeTurma As String, ByVal NomeEscola As String, ByVal ListaDisciplinas As List(Of DTODisciplinaProfessorTurmaMISI))


        _PK_Turma = PKTurma
        _Codigo_Turma = CodigoTurma
        _FK_Escola = FKEscola
        _CodigoEscola_MISI = CodigoEscolaMISI
        _NIF_DT = NIFDT
        _FK_Ano = FKAno
        _Nome_Turma = NomeTurma
        _Nome_Escola = NomeEscola
        ' Keeps the caller's list reference rather than a copy, so later changes to that list show
        ' through Lista_Disciplinas; Nothing is stored as is.
        _Lista_Disciplinas = ListaDisciplinas
    End Sub
End Class
End Namespace
