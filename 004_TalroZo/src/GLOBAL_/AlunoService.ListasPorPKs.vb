Imports InovarDal

Namespace GLOBAL_
    ''' <summary>Students' names and parishes of residence read in one query for a list of students.</summary>
    Partial Public Class AlunoService

        ''' <summary>The name of each student given, by its id (students not found are left out).</summary>
        Public Function DaDicionarioNomesAlunosPorListaPKs(pksAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Return DaColunaPorListaPKs(Of String)(pksAlunos, DALIDENT.IdentAluno.Columns.Nome)
        End Function

        ''' <summary>The parish of residence (Id_Freguesia_Residencia) of each student given, by its id (students not found are left out).</summary>
        Public Function DaListaIDsFreguesiaPorListaIDsAluno(pksAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            Return DaColunaPorListaPKs(Of Integer)(pksAlunos, DALIDENT.IdentAluno.Columns.Id_Freguesia_Residencia)
        End Function

        Private Shared Function DaColunaPorListaPKs(Of T)(pksAlunos As IEnumerable(Of Integer), coluna As String) As Dictionary(Of Integer, T)
            Dim resultado As New Dictionary(Of Integer, T)
            Dim pks = pksAlunos.Distinct().ToList()
            If pks.Count = 0 Then Return resultado
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, coluna).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(pks).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                resultado(CInt(r(0))) = If(IsDBNull(r(1)), Nothing, CType(r(1), T))
            Next
            Return resultado
        End Function

    End Class
End Namespace
