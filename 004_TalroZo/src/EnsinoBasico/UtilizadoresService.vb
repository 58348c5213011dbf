Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>The users of the basic-education application as the teachers' records link them.</summary>
    Public Class UtilizadoresService

        ''' <summary>The user linked to a teacher (LigacaoUtilizadorProfessor); 0 when none is.</summary>
        Public Shared Function GetIdUtilizador(idProfessor As Integer) As Integer
            Return DALIDENT.DB.Select(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Utilizador) _
                .From(DALIDENT.LigacaoUtilizadorProfessor.Schema) _
                .Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                .ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
