Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' The users of the teachers: a teacher reaches the platform through the user linked to them (LigacaoUtilizadorProfessor).
    ''' </summary>
    Public Class UtilizadoresService

        ''' <summary>The user linked to the teacher; 0 when the teacher has none.</summary>
        Public Shared Function GetIdUtilizador(idProfessor As Integer) As Integer
            If idProfessor <= 0 Then Return 0
            Return DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador) _
                .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
                .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                .ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
