' Builds the list of assessment activities for one enrolment in two queries. The first reads that
' enrolment's assessment entries with their subject name. The second fetches the names of all
' professors those entries reference, in one pass. Each entry row is then paired with its
' professor's name in memory and turned into a DTOConsultas.Actividade.
Imports SubSonic
Imports System.Data
Imports InovarDal
Imports TalroZo.GLOBAL_.UtilService

Namespace Consulta
Public Class ActividadeLoader

    Public Function LoadActividades(ByVal pkmatricula As Integer) As List(Of DTOConsultas.Actividade)

        ' The inner join on Pk_Disciplina drops any assessment entry whose subject key has no
        ' matching Disciplina row, so those entries never reach the result.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.DataAvaliacao, DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.TipoAvaliacao, _
                                               DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Comentarios, DALENSINOBASICO.Disciplina.Columns.NomeExtenso, DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Fk_Professor).From(DALENSINOBASICO.MatriculaRegistoAvaliacao.Schema).InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatriculaRegistoAvaliacao.Fk_DisciplinaColumn).Where(DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Fk_Matricula).IsEqualTo(pkmatricula).ExecuteDataSet.Tables(0)

        ' The distinct Fk_Professor values from the first query feed a single IN filter, so each
        ' professor is fetched once even when many entries share them.
        Dim dtProfessor As DataTable = DALIDENT.DB.Select(GalmelioDal.DALIDENT.Professor.Columns.Nome _
                                                            , GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor).From(GalmelioDal.DALIDENT.Professor.Schema).Where(GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor).In(MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Integer)(dt, GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Fk_Professor)).ExecuteDataSet.Tables(0)

        Dim ret As New List(Of DTOConsultas.Actividade)

        For Each dr As DataRow In dt.Rows

            ' Stays empty when no fetched professor matches this entry's key.
            Dim professor As String = ""

            ' CInt throws on a DBNull professor key. If several rows matched, the last one's name
            ' would win.
            For Each drProfessor In dtProfessor.Select(GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor & " = " & CInt(dr(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Fk_Professor)))
                professor = CStr(drProfessor(GalmelioDal.DALIDENT.Professor.Columns.Nome))
            Next

            ret.Add(New DTOConsultas.Actividade(CDateMinha(CStr(dr(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.DataAvaliacao))), _
                                    CStr(dr(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.TipoAvaliacao)), _
                                     Convert.ToString(dr(GalmelioDal.DALENSINOBASICO.MatriculaRegistoAvaliacao.Columns.Comentarios)), _
                                     CStr(dr(GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso)), _
                                     professor))
        Next


        Return ret
    End Function

End Class
End Namespace
