' Data-access helpers for enrolment (Matricula) records in one part of the partial
' MatriculaService class. One method fills in missing LinhaMatriculaModulo grade rows for the
' lines of an OfertaTurno. Another collects enrolments from MatriculasRecuperadasLOG that may be
' deleted. A third finds enrolment lines with non-zero module grades for a ProfessorSumario. The
' remaining methods read or write single fields after loading a record by primary key. The methods
' share no state; each runs its own queries, through raw SQL with the "SubSonicProvider"
' connection or the SubSonic query builder.
Imports MilaLia.Core.ext
Imports SubSonic
Imports BriteRix.Utils

Namespace DAL
Partial Public Class MatriculaService

#Region "Matriculas"

    ''' <summary>
    ''' Gets every DistribuicaoModulo key of the curricular offer, then walks each LinhaMatricula of
    ''' the turno. A line that has no LinhaMatriculaModulo row for that offer gets one new row per
    ''' module. A line with at least one such row is left as is, even if other modules are missing.
    ''' Example: with 3 modules and 2 lines, one empty and one holding a row, 3 rows are inserted,
    ''' all for the empty line.
    ''' </summary>
    Private Sub AuxilioDiscSemAlgunsModulosLinhaMatriculaModulo(ByVal IDOfertaCurricular As Integer, ByVal IDOfertaTurno As Integer)
        Dim msql As String = ""
        Dim dtDistModulo As DataSet
        Dim ListaModulosOfertaCurr As New List(Of Integer)
        Dim dr As DataRow

        ' The join plus both WHERE terms give an empty list when the turno does not belong to the
        ' offer, so the insert loop below then runs zero times.
        msql = "SELECT " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & " "
        msql += "FROM " & Tables.OfertaTurno & " INNER JOIN  " & Tables.DistribuicaoModulo & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " = "
        msql += Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " INNER JOIN "
        msql += Tables.ModuloCurricular & " ON " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_ModuloCurricular & " = "
        msql += Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Pk_ModuloCurricular & " "
        msql += "WHERE (" & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & IDOfertaCurricular & ") AND ("
        msql += Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & IDOfertaTurno & ") "
        ' The integer ids are concatenated straight into the SQL text; the first result table
        ' holds the module keys.
        dtDistModulo = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, msql)
        For Each dr In dtDistModulo.Tables(0).Rows
            ListaModulosOfertaCurr.Add(CInt(dr("PK_DistribuicaoModulo")))
        Next

        Dim dtMatriculas As DataSet


        ' GROUP BY leaves each line key once, so no line is processed twice.
        msql = "SELECT " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " "
        msql += "FROM " & Tables.OfertaTurno & " INNER JOIN " & Tables.LinhaMatricula & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = "
        msql += Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " "
        msql += "WHERE(" & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & IDOfertaTurno & ") "
        msql += "GROUP BY " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & ""
        dtMatriculas = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, msql)
        Dim drm As DataRow
        Dim msqlModulos As String
        Dim dsModulosFaltam As DataSet
        Dim i As Integer
        Dim linhamodulo As LinhaMatriculaModulo
        For Each drm In dtMatriculas.Tables(0).Rows
            ' Lines whose key column is null are skipped before the CInt conversions below.
            If drm("PK_LinhaMatricula") IsNot DBNull.Value Then
                msqlModulos = "SELECT " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " "
                msqlModulos += "FROM " & Tables.LinhaMatriculaModulo & " INNER JOIN "
                msqlModulos += Tables.DistribuicaoModulo & " ON " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = "
                msqlModulos += Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Pk_DistribuicaoModulo & " INNER JOIN "
                msqlModulos += Tables.OfertaTurno & " ON " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " = "
                msqlModulos += Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " "
                ' OfertaTurno is joined through the shared Fk_OfertaCurricular rather than the
                ' line's own turno, so the turno filter here only narrows the join and does not
                ' check which turno the line belongs to.
                msqlModulos += "WHERE (" & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.Fk_LinhaMatricula & " = " & CInt(drm("PK_LinhaMatricula")) & ") AND ("
                msqlModulos += Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " = " & IDOfertaCurricular & ")  AND ("
                msqlModulos += Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " = " & IDOfertaTurno & ")"
                dsModulosFaltam = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, msqlModulos)
                ' Zero rows means the line has no module record for this offer, which is the only
                ' case that gets filled.
                If dsModulosFaltam.Tables(0).Rows.Count = 0 Then
                    For i = 0 To ListaModulosOfertaCurr.Count - 1
                        ' Each new row starts with grade 0, no grade date, and both the recovery
                        ' and equivalence flags off.
                        linhamodulo = New LinhaMatriculaModulo(0)
                        linhamodulo.Fk_LinhaMatricula = CInt(drm("PK_LinhaMatricula"))
                        linhamodulo.Fk_DistribuicaoModulo = ListaModulosOfertaCurr.Item(i)
                        linhamodulo.Nota = 0.0
                        linhamodulo.DataNotaHasValue = False
                        linhamodulo.ProvaRecuperacao = False
                        linhamodulo.NotaPorEquivalencia = False
                        linhamodulo.Save()
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the Matricula ids, without repeats, that may be deleted. It covers every turma with
    ''' the same NumeroOfertaCurso as IDTurma and reads each log row whose first, second or third
    ''' new turma is in that set. For each of the three slots, an enrolment that exists is checked
    ''' with the AnoLectivo of that slot's turma. If that turma's Fk_Ano is lower than the target's,
    ''' VerificaPodeApagarMatriculaAlunoRecupNotas decides; otherwise
    ''' VerificaPodeApagarMatriculaAluno does. Example: target Fk_Ano 3, slot turma Fk_Ano 2 →
    ''' recovery check.
    ''' </summary>
    Public Function DaListaMatriculasComRecuperacaoNotas_ParaApagar(ByVal IDMatricula As Integer, ByVal IDTurma As Integer) As List(Of Integer)
        Dim Lista As New List(Of Integer)
        Dim dt As DataSet
        Dim ListaTurmas As New List(Of Integer)
        Dim TurmaAlvo As New Turma(IDTurma)

        Dim dr As DataRow
        ' The result includes the target turma itself, since it matches its own NumeroOfertaCurso.
        dt = DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema).Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(TurmaAlvo.NumeroOfertaCurso).ExecuteDataSet()
        For Each dr In dt.Tables(0).Rows
            ListaTurmas.Add(CInt(dr("PK_Turma")))
        Next

        Dim dtMatriculasNovas As DataSet
        dtMatriculasNovas = DB.Select(MatriculasRecuperadasLOG.Columns.Fk_Matricula1Nova, MatriculasRecuperadasLOG.Columns.Fk_Matricula2Nova, _
                           MatriculasRecuperadasLOG.Columns.Fk_Matricula3Nova, MatriculasRecuperadasLOG.Columns.Fk_Turma1Nova, _
                           MatriculasRecuperadasLOG.Columns.Fk_Turma2Nova, MatriculasRecuperadasLOG.Columns.Fk_Turma3Nova).From(MatriculasRecuperadasLOG.Schema) _
                           .Where(MatriculasRecuperadasLOG.Columns.Fk_Turma1Nova).In(ListaTurmas) _
                            .Or(MatriculasRecuperadasLOG.Columns.Fk_Turma2Nova).In(ListaTurmas) _
                            .Or(MatriculasRecuperadasLOG.Columns.Fk_Turma3Nova).In(ListaTurmas).ExecuteDataSet()
        Dim drr As DataRow
        Dim AlunoMatriculado As Matricula
        Dim TurmaMatriculada As Turma
        For Each drr In dtMatriculasNovas.Tables(0).Rows
            ' A zero id marks an empty slot and is skipped.
            If CInt(drr("Fk_Matricula1Nova")) <> 0 Then
                ' Lista.Contains keeps an enrolment found in several rows or slots from being
                ' checked or added twice.
                If Not Lista.Contains(CInt(drr("Fk_Matricula1Nova"))) Then
                    AlunoMatriculado = New Matricula(CInt(drr("Fk_Matricula1Nova")))
                    ' IsNew filters out ids logged for enrolments that can no longer be loaded.
                    If Not AlunoMatriculado.IsNew Then
                        TurmaMatriculada = New Turma(CInt(drr("Fk_Turma1Nova")))
                        If TurmaMatriculada.Fk_Ano < TurmaAlvo.Fk_Ano Then
                            If Me.VerificaPodeApagarMatriculaAlunoRecupNotas(CInt(drr("Fk_Matricula1Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula1Nova")))
                            End If
                        Else
                            If Me.VerificaPodeApagarMatriculaAluno(CInt(drr("Fk_Matricula1Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula1Nova")))
                            End If
                        End If
                    End If
                End If
            End If

            ' Same rules as the first slot, applied to the second new enrolment and its turma.
            If CInt(drr("Fk_Matricula2Nova")) <> 0 Then
                If Not Lista.Contains(CInt(drr("Fk_Matricula2Nova"))) Then
                    AlunoMatriculado = New Matricula(CInt(drr("Fk_Matricula2Nova")))
                    If Not AlunoMatriculado.IsNew Then
                        TurmaMatriculada = New Turma(CInt(drr("Fk_Turma2Nova")))
                        If TurmaMatriculada.Fk_Ano < TurmaAlvo.Fk_Ano Then
                            If Me.VerificaPodeApagarMatriculaAlunoRecupNotas(CInt(drr("Fk_Matricula2Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula2Nova")))
                            End If
                        Else
                            If Me.VerificaPodeApagarMatriculaAluno(CInt(drr("Fk_Matricula2Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula2Nova")))
                            End If
                        End If
                    End If
                End If
            End If

            ' Same rules again for the third slot.
            If CInt(drr("Fk_Matricula3Nova")) <> 0 Then
                If Not Lista.Contains(CInt(drr("Fk_Matricula3Nova"))) Then
                    AlunoMatriculado = New Matricula(CInt(drr("Fk_Matricula3Nova")))
                    If Not AlunoMatriculado.IsNew Then
                        TurmaMatriculada = New Turma(CInt(drr("Fk_Turma3Nova")))
                        If TurmaMatriculada.Fk_Ano < TurmaAlvo.Fk_Ano Then
                            If Me.VerificaPodeApagarMatriculaAlunoRecupNotas(CInt(drr("Fk_Matricula3Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula3Nova")))
                            End If
                        Else
                            If Me.VerificaPodeApagarMatriculaAluno(CInt(drr("Fk_Matricula3Nova")), TurmaMatriculada.AnoLectivo) Then
                                Lista.Add(CInt(drr("Fk_Matricula3Nova")))
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The list keeps the order in which enrolments were first accepted.
        Return Lista
    End Function

    ''' <summary>
    ''' Returns an empty string instead of Nothing when the enrolment has no EscalaoAse value.
    ''' </summary>
    Public Function GetEscalaoAseDoAluno(ByVal IDMatricula As Integer) As String
        Dim matric As New Matricula(IDMatricula)

        If matric.EscalaoAse IsNot Nothing Then
            Return matric.EscalaoAse
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds the module list from the summary's own DistribuicaoModulo. When AulasConjuntas is
    ''' set, it also adds every summary with the same SumarioAulasConjuntas value, which includes
    ''' this summary and can repeat its module id; repeats only make the IN list longer. It then
    ''' returns the Fk_LinhaMatricula of each module row with a non-zero Nota. A line graded in
    ''' several of these modules appears once per graded module.
    ''' </summary>
    Public Function GetLinhaMatriculasModulosComNotas(ByVal IDSumario As Integer, ByVal AulasConjuntas As Boolean) As List(Of Integer)
        Dim ListaLinhas As New List(Of Integer)
        Dim dt As DataSet
        Dim dtSumariosConjuntos As DataSet
        Dim ListaIDModulos As New List(Of Integer)
        Dim prof As New ProfessorSumario(IDSumario)
        If prof.Fk_DistribuicaoModuloHasValue Then
            ListaIDModulos.Add(prof.Fk_DistribuicaoModulo)
        End If
        Dim dr As DataRow
        If AulasConjuntas Then
            dtSumariosConjuntos = DB.Select(ProfessorSumario.Columns.Fk_DistribuicaoModulo).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(prof.SumarioAulasConjuntas).ExecuteDataSet()
            For Each dr In dtSumariosConjuntos.Tables(0).Rows
                If dr("Fk_DistribuicaoModulo") IsNot DBNull.Value Then
                    ListaIDModulos.Add(CInt(dr("Fk_DistribuicaoModulo")))
                End If
            Next
        End If

        ' Returning early avoids building an IN clause from an empty list.
        If ListaIDModulos.Count = 0 Then
            Return ListaLinhas
        End If
        dt = DB.Select(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).From(LinhaMatriculaModulo.Schema).Where(LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo).In(ListaIDModulos) _
            .And(LinhaMatriculaModulo.Columns.Nota).IsNotEqualTo(0).ExecuteDataSet()
        Dim drr As DataRow
        For Each drr In dt.Tables(0).Rows
            If drr("FK_LinhaMatricula") IsNot DBNull.Value Then
                ListaLinhas.Add(CInt(drr("FK_LinhaMatricula")))
            End If
        Next
        Return ListaLinhas
    End Function

    ''' <summary>
    ''' Stores the averbamento key on an existing enrolment and saves it under the given user name;
    ''' an unknown key is ignored without an error.
    ''' </summary>
    Public Sub SaveAverbamentoMatricula(ByVal PKMatricula As Integer, ByVal FKAverbamento As Integer, ByVal UtilizadorLOG As String)
        Dim matric As New Matricula(PKMatricula)
        If matric.IsNew Then
            Exit Sub
        End If
        matric.Fk_Averbamento = FKAverbamento
        matric.Save(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Returns 0 when the enrolment has no averbamento key set.
    ''' </summary>
    Public Function GetAverbamentoMatricula(ByVal PKMatricula As Integer) As Integer
        Dim mat As New Matricula(PKMatricula)
        If mat.Fk_AverbamentoHasValue Then
            Return mat.Fk_Averbamento
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Parses the text with UtilService.CDateMinha and keeps only the date part, dropping any time
    ''' of day. The save is always labelled with the fixed string below, whatever the caller.
    ''' </summary>
    Public Sub UpdateDataNotaModulo(ByVal PKLinhaMatricModulo As Integer, ByVal DataNota As String)
        Dim linha As New LinhaMatriculaModulo(PKLinhaMatricModulo)
        If linha.IsNew Then
            Exit Sub
        End If
        linha.DataNota = UtilService.CDateMinha(DataNota).Date
        linha.Save("VALIDADOR NOTAS NODULOS")
    End Sub

    ''' <summary>
    ''' Returns 0 when the line has no situation set.
    ''' </summary>
    Public Function GetSituacaoLinhaMatricula(ByVal IDLinhaMatricula As Integer) As Integer
        Dim pl As New LinhaMatricula(IDLinhaMatricula)
        If pl.Fk_SituacaoMatriculaHasValue Then
            Return pl.Fk_SituacaoMatricula
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' No existence check here: the result is whatever Fk_Aluno the loaded Matricula object holds.
    ''' </summary>
    Public Function GetIDAlunoPelaMatricula(ByVal IDMatricula As Integer) As Integer
        Dim matricula As New Matricula(IDMatricula)
        Return matricula.Fk_Aluno
    End Function

#End Region

End Class
End Namespace
