Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.ProvasEquivFreq
    ''' <summary>
    ''' Registrations of students for the equivalence-to-attendance exams.
    ''' </summary>
    Public Class ProvasEquivFreqService

        ''' <summary>
        ''' Whether the student has a live (not deleted) registration for the level and school year
        ''' with a record marked as registered in the given phase.
        ''' </summary>
        Public Shared Function VerificaSeAlunoEstaInscrito(fkAluno As Integer, fkNivelEnsino As Integer, anoLectivo As Integer, fase As Integer) As Boolean
            Return DB.Select(RegistoProvasEquivFreq.Columns.Pk_RegistoProvasEquivFreq).From(RegistoProvasEquivFreq.Schema).
                InnerJoin(InscricaoProvasEquivFreq.Pk_InscricaoProvasEquivFreqColumn, RegistoProvasEquivFreq.Fk_InscricaoProvasEquivFreqColumn).
                Where(InscricaoProvasEquivFreq.Columns.Fk_Aluno).IsEqualTo(fkAluno).
                And(InscricaoProvasEquivFreq.Columns.Fk_NivelEnsino).IsEqualTo(fkNivelEnsino).
                And(InscricaoProvasEquivFreq.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(InscricaoProvasEquivFreq.Columns.Apagada).IsEqualTo(False).
                And(RegistoProvasEquivFreq.Columns.Fase).IsEqualTo(fase).
                And(RegistoProvasEquivFreq.Columns.Inscrito).IsEqualTo(True).ExecuteScalar(Of Integer)() > 0
        End Function

    End Class
End Namespace
