Imports InovarDal

Namespace SASE
    ''' <summary>
    ''' The merit grants (DALSASE.BolsaMerito) of the SASE applications.
    ''' </summary>
    Partial Public Class BolsaMeritoService

        ''' <summary>
        ''' Whether the student's application in that school and school year has a merit grant
        ''' awarded (AtribuirBolsa set).
        ''' </summary>
        Public Function JaTemBolsaMerito(ByVal IDAluno As Integer, ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As Boolean
            Return DALSASE.DB.Select(DALSASE.BolsaMerito.Columns.Pk_BolsaMerito).From(DALSASE.BolsaMerito.Schema) _
                .InnerJoin(DALSASE.Candidatura.Pk_CandidaturaColumn, DALSASE.BolsaMerito.Fk_CandidaturaColumn) _
                .Where(DALSASE.Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                .And(DALSASE.Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(DALSASE.Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .And(DALSASE.BolsaMerito.Columns.AtribuirBolsa).IsNotEqualTo(0) _
                .ExecuteDataSet().Tables(0).Rows.Count > 0
        End Function

    End Class
End Namespace
