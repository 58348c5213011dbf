Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.Vocacional
    ''' <summary>
    ''' The summaries of the modules of the vocational courses (ProfessorSumario.Fk_MatrizModuloVocacional): those of a
    ''' module in a class, on one shift (its number; 0 for every shift), numbered ones only (SemNumeracao unset or 0).
    ''' </summary>
    Partial Public Class SumarioService

        ''' <summary>How many numbered summaries a module has in a class between two dates (both days included).</summary>
        Public Class ContagemEventos
            Public Property NumeroEventos As Integer
        End Class

        Public Function DaContagemSumariosModuloVocacional(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByVal pkTurma As Integer, ByVal pkMatrizModuloVocacional As Integer) As ContagemEventos
            Dim n = Sumarios(pkMatrizModuloVocacional, pkTurma, 0) _
                    .And(ProfessorSumario.DataSumarioColumn).IsBetweenAnd(dataInicio.Date, dataTermo.Date) _
                    .ExecuteDataSet().Tables(0).Rows.Count
            Return New ContagemEventos With {.NumeroEventos = n}
        End Function

        Public Function ListarContagemSumarios(matrizModuloId As Integer, turmaId As Integer, turno As Integer) As Integer
            Return ListarDTSumarios(matrizModuloId, turmaId, turno).Rows.Count
        End Function

        ''' <summary>The module's summaries in the class on the shift, by date and start hour.</summary>
        Public Function ListarDTSumarios(matrizModuloId As Integer, turmaId As Integer, turno As Integer) As DataTable
            Return Sumarios(matrizModuloId, turmaId, turno) _
                   .OrderAsc(ProfessorSumario.DataSumarioColumn.QualifiedName, ProfessorSumario.HoraInicioColumn.QualifiedName) _
                   .ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>The module's last summary in the class on the shift; an empty (new) one when there is none.</summary>
        Public Function ListarUltimoSumario(pkMatrizModuloVocacional As Integer, pkTurma As Integer, turno As Integer) As ProfessorSumario
            Dim ultimo = Sumarios(pkMatrizModuloVocacional, pkTurma, turno) _
                         .OrderDesc(ProfessorSumario.DataSumarioColumn.QualifiedName, ProfessorSumario.HoraInicioColumn.QualifiedName) _
                         .ExecuteAsCollection(Of ProfessorSumarioCollection)().FirstOrDefault()
            Return If(ultimo, New ProfessorSumario())
        End Function

        Private Function Sumarios(pkMatrizModuloVocacional As Integer, pkTurma As Integer, turno As Integer) As SubSonic.SqlQuery
            Dim q = DB.Select(Tables.ProfessorSumario & ".*").From(ProfessorSumario.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                    .Where(ProfessorSumario.Fk_MatrizModuloVocacionalColumn).IsEqualTo(pkMatrizModuloVocacional) _
                    .And(ProfessorSumario.Fk_TurmaColumn).IsEqualTo(pkTurma) _
                    .AndExpression(ProfessorSumario.Columns.SemNumeracao).IsNull().Or(ProfessorSumario.Columns.SemNumeracao).IsEqualTo(0).CloseExpression()
            If turno > 0 Then q = q.And(OfertaTurno.NumeroColumn).IsEqualTo(turno)
            Return q
        End Function

    End Class
End Namespace
