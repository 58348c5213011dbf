Imports SubSonic
Imports InovarDal.DALIDENT

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>The highest process number given to a student of the school; 0 when it has none.</summary>
        Public Function DaUltimoProcessoUsado(pkEscola As Integer) As Integer
            Return DB.Select(New Aggregate(IdentAluno.NumeroProcessoColumn, "Ultimo", AggregateFunction.Max)) _
                .From(IdentAluno.Schema) _
                .Where(IdentAluno.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                .ExecuteScalar(Of Integer)()
        End Function

    End Class
End Namespace
