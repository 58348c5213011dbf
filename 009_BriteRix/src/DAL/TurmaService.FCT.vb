Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class TurmaService

    ''' <summary>
    ''' The class's students as DaListaAlunosFCT(IDTurma) gives them, each with all of his FCT placements in the
    ''' class (a company or monitor missing leaves its name empty) and the number shown beside him: the process
    ''' number with NumPautaTurmaProcesso, else the class order number; listed by that number.
    ''' </summary>
    Public Function DaListaAlunosFCT(ByVal IDTurma As Integer, ByVal NumPautaTurmaProcesso As Boolean) As List(Of DTOAlunosFCT)
        ' The base overload supplies the students. This overload adds the displayed number and the
        ' placement list to each of them.
        Dim lista = DaListaAlunosFCT(IDTurma)

        ' One query loads every placement of the class, instead of one query per student. The left
        ' joins keep placements that have no company or monitor, and their names come back null.
        Dim dt As DataTable = DB.Select(MatriculaAlunoFCT.Pk_MatriculaAlunoFCTColumn.QualifiedName & " AS PK", MatriculaAlunoFCT.Fk_AlunoColumn.QualifiedName & " AS FK_Aluno",
                                        MatriculaAlunoFCT.Fk_EmpresaColumn.QualifiedName & " AS FK_Empresa", Empresa.DesignacaoSocialColumn.QualifiedName & " AS NomeEmpresa",
                                        MatriculaAlunoFCT.Fk_MonitorColumn.QualifiedName & " AS FK_Monitor", MonitorEmpresa.NomeColumn.QualifiedName & " AS NomeMonitor",
                                        MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn.QualifiedName & " AS FK_Orientador") _
            .From(MatriculaAlunoFCT.Schema) _
            .LeftOuterJoin(Empresa.Pk_EmpresaColumn, MatriculaAlunoFCT.Fk_EmpresaColumn) _
            .LeftOuterJoin(MonitorEmpresa.Pk_MonitorEmpresaColumn, MatriculaAlunoFCT.Fk_MonitorColumn) _
            .Where(MatriculaAlunoFCT.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .OrderAsc(MatriculaAlunoFCT.Pk_MatriculaAlunoFCTColumn.QualifiedName) _
            .ExecuteDataSet().Tables(0)

        ' Caches supervisor names by key, so each teacher is loaded once for the whole class. Key
        ' 0, meaning no supervisor, maps to an empty name.
        Dim nomesOrientadores As New Dictionary(Of Integer, String)
        For Each a In lista
            ' For example, a student with process 1234 and order number 5 shows 1234 when
            ' NumPautaTurmaProcesso is set, and 5 otherwise.
            a.NumOrdemTurma = If(NumPautaTurmaProcesso, a.Processo, a.NumOrdem)
            a._Estagio = New List(Of DTOAlunosFCTEstagio)
            ' This filters the in-memory table by student. A student without placements still gets
            ' an empty list, never Nothing.
            For Each r As DataRow In dt.Select("FK_Aluno = " & a.FK_Aluno)
                Dim fkOrientador = r.Try(Of Integer)("FK_Orientador", 0)
                If Not nomesOrientadores.ContainsKey(fkOrientador) Then
                    nomesOrientadores(fkOrientador) = If(fkOrientador = 0, "", New Professor(fkOrientador).Nome)
                End If
                a._Estagio.Add(New DTOAlunosFCTEstagio With {
                    ._PKMatriculaAlunoFCT = r.Try(Of Integer)("PK", 0),
                    ._FKEmpresa = r.Try(Of Integer)("FK_Empresa", 0), ._NomeEmpresa = r.Try(Of String)("NomeEmpresa", ""),
                    ._FKMonitor = r.Try(Of Integer)("FK_Monitor", 0), ._NomeMonitor = r.Try(Of String)("NomeMonitor", ""),
                    ._FKOrientador = fkOrientador, ._NomeOrientador = nomesOrientadores(fkOrientador)})
            Next
        Next
        ' Sorting happens after every number has been chosen. OrderBy is stable, so students with
        ' equal numbers keep the base overload's order.
        Return lista.OrderBy(Function(a) a.NumOrdemTurma).ToList()
    End Function

End Class
End Namespace
