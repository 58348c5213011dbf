Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Collections.Lists
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.DocLibrary
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico
Imports Newtonsoft.Json
Namespace EnsinoBasico
Partial Public Class FaltasService

    Partial Public Class DTOTipoFalta
        ''' <summary>
        ''' Set together with FK_TipoFalta by the two-argument constructor;
        ''' FK_MatrizModuloVocacional is not set there and stays 0 unless assigned separately.
        ''' </summary>
        Public Property PK_MatriculaFalta As Integer
        Public Property FK_TipoFalta As Integer
        Public Property FK_MatrizModuloVocacional As Integer
    End Class

    ''' <summary>
    ''' Absence amounts for one enrolment, one property per kind. They are Double so non-whole
    ''' amounts fit; the derived classes add subject or module keys to the same amounts.
    ''' </summary>
    Public Class DTOFaltaAluno
        Public Property PK_Matricula As Integer
        Public Property FaltaI As Double
        Public Property FaltaJ As Double
        Public Property FaltaD As Double
        Public Property FaltaM As Double
        Public Property FaltaP As Double
        Public Property FaltaMi As Double
        Public Property FaltaMx As Double
        Public Property FaltaTPC As Double
        Public Property Faltas_RecuperaI As Double
        Public Property Faltas_RecuperaJ As Double
    End Class

    ''' <summary>
    ''' Extends the per-enrolment amounts with the subject, its option group and the enrolment line,
    ''' so the same enrolment can appear once per subject.
    ''' </summary>
    Public Class DTOFaltaAlunoDisciplinaVocacional
        Inherits DTOFaltaAluno

        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property GrupoOpcaoDisciplinar As String
        Public Property PK_LinhaMatricula As Integer
    End Class

    ''' <summary>
    ''' Friend, so it is visible only inside this assembly. It ties an enrolment to a vocational
    ''' matrix module, its curricular matrix and the class, with the module's name in Modulo.
    ''' </summary>
    Friend Class AlunoMatrizEModulo
        Public Property MatrizModuloVocacionalId As Integer
        Public Property Modulo As String
        Public Property MatriculaId As Integer
        Public Property MatrizCurricularId As Integer
        Public Property TurmaId As Integer
    End Class

    ''' <summary>
    ''' Per-module variant of the enrolment amounts, keyed by the vocational matrix module and the
    ''' curricular matrix it belongs to.
    ''' </summary>
    Public Class DTOFaltaAlunoDisciplinaModuloVocacional
        Inherits DTOFaltaAluno

        Public Property PK_MatrizModuloVocacional As Integer
        Public Property PK_MatrizCurricular As Integer
        Public Property Modulo As String
    End Class

    ''' <summary>
    ''' TotalFaltas is a whole count while TotalHoras is a Double, so the two can hold different
    ''' measures for the same enrolment, module and absence type.
    ''' </summary>
    Public Class FaltasMatriculaEMatrizCurricular
        Public Property TotalFaltas As Integer
        Public Property FK_MatrizModuloVocacional As Integer
        Public Property FK_TipoFalta As Integer
        Public Property FK_Matricula As Integer
        Public Property TotalHoras As Double
    End Class

    ''' <summary>
    ''' Takes enrolment line ids and returns one absence summary per enrolment for regular
    ''' enrolments.
    ''' </summary>
    Private Shared Function GetTotaisFaltasMatriculaOfertaAlunos(ByVal idLM As List(Of Integer),
                                               ByVal inicio As DateTime,
                                               ByVal fim As DateTime) As List(Of ContagemDeFaltasAluno)
        ' An empty id list returns an empty result without querying, which also keeps an empty IN
        ' list out of the SQL.
        If Not idLM.Any Then
            Return New List(Of ContagemDeFaltasAluno)
        End If

        ' Rows are grouped per enrolment, absence type and day, so three type 5 rows on one day
        ' arrive as one row with NFaltas = 3. Only enrolment situations 1, 6 and 8, absences dated
        ' on or after the enrolment date, and types 2 and 5 are counted.
        Dim faltasmat = MilaLia.Core.SQL.Q(BdItem.Secundaria, "select Pk_Matricula, FK_TipoFalta, DataFalta, COUNT(*) NFaltas" & vbCrLf &
                                                                "from M_Matricula" & vbCrLf &
                                                                "join m_linhamatricula on PK_Matricula = FK_Matricula" & vbCrLf &
                                                                "join M_MatriculaFalta on PK_LinhaMatricula = FK_LinhaMatricula" & vbCrLf &
                                                                "where pk_linhamatricula in (" & idLM.ToCsv & ") and FK_SituacaoMatricula in (1, 6, 8) and DataFalta >= DataMatricula and fk_tipofalta in (2, 5)" & vbCrLf &
                                                                "group by Pk_Matricula, FK_TipoFalta, DataFalta", MilaLia.Core.SQL.EmptyParam).ToTypedList(Of FaltaPorTipoEData)()
        ' One entry is added per distinct enrolment found in the query result, never per requested
        ' enrolment line.
        Dim lista As New List(Of ContagemDeFaltasAluno)
        ' Only enrolments with at least one matching absence get a summary; enrolments with none
        ' are left out rather than returned with zeros.
        For Each idM In faltasmat.Select(Function(x) x.Pk_Matricula).Distinct
            ' FindAll scans the whole result once per enrolment, so the work grows with enrolments
            ' times rows.
            Dim matorigin = faltasmat.FindAll(Function(x) x.Pk_Matricula = idM)
            ' For example, enrolment 7 might have type 5 rows of 3 on 3 March and 1 on 20 March,
            ' plus type 2 with 2 on 10 March. For a period from 1 to 15 March this gives
            ' Periodo_Pontualidade 3, Periodo_Material 2, Total_Pontualidade 4 and Total_Material
            ' 2. The totals ignore inicio and fim but still respect the enrolment-date filter in
            ' the SQL.
            Dim falmat As New ContagemDeFaltasAluno With {
                    .IdMatricula = idM,
                    .NumFaltasPeriodo_Pontualidade = matorigin.FindAll(Function(x) x.FK_TipoFalta = 5 And x.DataFalta >= inicio And x.DataFalta <= fim).Sum(Function(x) x.NFaltas),
                    .NumFaltasPeriodo_Material = matorigin.FindAll(Function(x) x.FK_TipoFalta = 2 And x.DataFalta >= inicio And x.DataFalta <= fim).Sum(Function(x) x.NFaltas),
                    .NumFaltasTotal_Pontualidade = matorigin.FindAll(Function(x) x.FK_TipoFalta = 5).Sum(Function(x) x.NFaltas),
                    .NumFaltasTotal_Material = matorigin.FindAll(Function(x) x.FK_TipoFalta = 2).Sum(Function(x) x.NFaltas)
                }
            ' The list follows the order of first appearance in the query result. The SQL has no
            ' ORDER BY, so callers should not rely on any ordering.
            lista.Add(falmat)
        Next
        ' The result may be empty even for a non-empty idLM when no matching absences exist, so
        ' callers cannot tell that case from an empty input.
        Return lista
    End Function

    ''' <summary>
    ''' Same summary as the regular version, but it reads the Profissional database and only
    ''' enrolment situation 1.
    ''' </summary>
    Private Shared Function GetTotaisFaltasMatriculaOfertaProfissional(ByVal idLM As List(Of Integer),
                                               ByVal inicio As DateTime,
                                               ByVal fim As DateTime) As List(Of ContagemDeFaltasAluno)
        ' Same guard as the regular version: no query runs and no empty IN list is built.
        If Not idLM.Any Then
            Return New List(Of ContagemDeFaltasAluno)
        End If

        ' Each m_tempotipofalta row counts as one, grouped per enrolment, type and day before the
        ' sums below.
        Dim faltasmat = MilaLia.Core.SQL.Q(BdItem.Profissional, "select Pk_Matricula, Fk_TipoFalta, DataFalta, COUNT(*) NFaltas" & vbCrLf &
                                                                "from m_tempotipofalta" & vbCrLf &
                                                                "join M_LinhaMatriculaFalta on FK_LinhaMatriculaFalta = PK_LinhaMatriculaFalta" & vbCrLf &
                                                                "join M_LinhaMatricula on FK_LinhaMatricula = PK_LinhaMatricula" & vbCrLf &
                                                                "join M_Matricula on FK_Matricula = pk_matricula" & vbCrLf &
                                                                "where fk_tipofalta in (2, 5) and DataFalta >= DataMatricula and FK_LinhaMatricula in (" & idLM.ToCsv & ") and FK_SituacaoMatricula = 1" & vbCrLf &
                                                                "group by Pk_Matricula, Fk_TipoFalta, DataFalta", MilaLia.Core.SQL.EmptyParam).ToTypedList(Of FaltaPorTipoEData)()
        ' Built the same way as in the regular version, one entry per enrolment that has rows.
        Dim lista As New List(Of ContagemDeFaltasAluno)
        ' Only enrolments with at least one matching absence get a summary.
        For Each idM In faltasmat.Select(Function(x) x.Pk_Matricula).Distinct
            ' Rows here carry the count of m_tempotipofalta records per enrolment, type and day.
            ' NFaltas is therefore a count of those records, not of M_MatriculaFalta rows.
            Dim matorigin = faltasmat.FindAll(Function(x) x.Pk_Matricula = idM)
            ' The type mapping matches the regular version: 5 is summed into the Pontualidade
            ' fields and 2 into the Material fields. Period sums keep only days from inicio to
            ' fim, both included.
            Dim falmat As New ContagemDeFaltasAluno With {
                    .IdMatricula = idM,
                    .NumFaltasPeriodo_Pontualidade = matorigin.FindAll(Function(x) x.FK_TipoFalta = 5 And x.DataFalta >= inicio And x.DataFalta <= fim).Sum(Function(x) x.NFaltas),
                    .NumFaltasPeriodo_Material = matorigin.FindAll(Function(x) x.FK_TipoFalta = 2 And x.DataFalta >= inicio And x.DataFalta <= fim).Sum(Function(x) x.NFaltas),
                    .NumFaltasTotal_Pontualidade = matorigin.FindAll(Function(x) x.FK_TipoFalta = 5).Sum(Function(x) x.NFaltas),
                    .NumFaltasTotal_Material = matorigin.FindAll(Function(x) x.FK_TipoFalta = 2).Sum(Function(x) x.NFaltas)
                }
            ' Enrolments in situations other than 1 never reach this point, since the SQL already
            ' excluded them.
            lista.Add(falmat)
        Next
        ' The caller receives no Profissional-specific marker, so results from both versions look
        ' alike once returned.
        Return lista
    End Function
End Class
End Namespace
