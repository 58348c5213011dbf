' Wraps the HistoricoPercurso data class for a student's path history. It loads all records of one
' student, inserts a record that is saved at once, or deletes a record by id. No validation of
' date, situation or school text happens here.
Imports System.Data.SqlClient
Imports SubSonic
Imports MilaLia.Core.Extensions.Strings
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Information
Imports InovarDal.Utils

Public Class HistoricoDePercursoService

    Public Shared Function GetHistorico(ByVal idAluno As Integer) As List(Of HistoricoPercurso)
        Dim ll As New HistoricoPercursoCollection()
        ll.Where(HistoricoPercurso.Columns.Fk_Aluno, idAluno).Load()
        Return ll.ToList()
    End Function

    Public Shared Function SetHistorico(ByVal idAluno As Integer, ByVal data As Date, ByVal situacao As String, ByVal escola As String) As HistoricoPercurso
        Dim his As New HistoricoPercurso() With {.Fk_Aluno = idAluno, .Data = data, .Situacao = situacao, .Escola = escola}
        his.Save()
        Return his
    End Function

    Public Shared Sub DeleteHistorico(ByVal idRegisto As Integer)
        ' Deletes by the record's own id, not by student.
        HistoricoPercurso.Delete(idRegisto)
    End Sub

End Class
