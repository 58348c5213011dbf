' Builds, for each enrolment, the list of per-subject grades of the basic-education classes to be
' exported for one term, keyed by enrolment id. A single grouped SQL query fetches the term's
' grade and grade-qualifier columns for the requested classes and school year, and a second query
' fetches exam grades for the same classes. The grade rows are then filtered to the
' curricular-matrix entries configured per class and by enrolment status and status date. The
' remaining rows are grouped by enrolment into DTOClassificacoesMISI lists, each joined with its
' exam row.
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService


#Region "Ensino Basico"

    ''' <summary>
    ''' ListaTurmasMatrizBasicoExportar maps a class id to the curricular-matrix ids to export for
    ''' it; its keys restrict both queries and its values filter the grade rows. DataMaxima decides
    ''' whether an enrolment with a status other than 1 or 5 is still included.
    ''' </summary>
    Public Function ConstroiListaNotasBasico(ByVal Periodo As Integer,
                                       ByVal AnoLectivo As Integer,
                                       DataMaxima As Date,
                                       ByVal ListaTurmasMatrizBasicoExportar As Dictionary(Of Integer, List(Of Integer))) As Dictionary(Of Integer, List(Of DTOClassificacoesMISI))

        Dim RecMatrizBasico As New Dictionary(Of Integer, List(Of DTOClassificacoesMISI))

        Dim SQLDISC As String = ""
        Dim SQLANOS As String = "-1"
        Dim CampoAlinea As String = ""
        Dim CampoNota As String = ""


        Dim genutil As New UtilService()
        Dim serviceMISI As New MISIService()

        ' The year list always starts with the seed -1, so the IN clause stays valid even if no
        ' CEF years are returned. For example, CEF years 20 and 21 give "(5, 6, 7, 8, 9, 10, 11,
        ' 12, 13, -1, 20, 21)".
        Dim ListaAnosCEF As List(Of Integer) = UtilService.DaListaAnosCursosCEF()
        For i As Integer = 0 To ListaAnosCEF.Count - 1
            SQLANOS = SQLANOS & ", " & ListaAnosCEF(i)
        Next
        SQLANOS = "(5, 6, 7, 8, 9, 10, 11, 12, 13, " & SQLANOS & ")"

        ' Seeding with -1 keeps the IN list well formed when the dictionary is empty; keys 3 and 8
        ' give "(-1, 3, 8)".
        Dim SQLTURMASCONF As String = "(-1"
        For Each KeyValue As Integer In ListaTurmasMatrizBasicoExportar.Keys
            SQLTURMASCONF &= ", " & KeyValue
        Next
        SQLTURMASCONF &= ")"

        ' The term picks which grade column and which qualifier column of LinhaMatriculaNota are
        ' read. Only terms 1, 2 and 3 have a case.
        Select Case Periodo
            Case 1
                CampoAlinea = LinhaMatriculaNota.Columns.Fk_Alinea1Periodo
                CampoNota = LinhaMatriculaNota.Columns.Nota1P
            Case 2
                CampoAlinea = LinhaMatriculaNota.Columns.Fk_Alinea2Periodo
                CampoNota = LinhaMatriculaNota.Columns.Nota2P
            Case 3
                CampoAlinea = LinhaMatriculaNota.Columns.Fk_Alinea3Periodo
                CampoNota = LinhaMatriculaNota.Columns.Nota3P
        End Select

        ' The grade and qualifier columns are aliased Nota and IDAlinea so the rest of the method
        ' reads them under fixed names whatever the term.
        SQLDISC = "SELECT " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ", " &
                                Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & ", " &
                                Tables.Disciplina & "." & Disciplina.Columns.NomeExtenso & ", " &
                                Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI & " AS PkDisciplinaTurmaMISI, " &
                                Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.CodigoMISI & " AS Cod_MISI, " &
                                Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI & ", " &
                                Tables.TabelaAvaliacaoAlinea & "." & TabelaAvaliacaoAlinea.Columns.Descricao & " AS Alinea, " &
                                Tables.LinhaMatriculaNota & "." & CampoNota & " AS Nota, " &
                                Tables.LinhaMatriculaNota & "." & CampoAlinea & " AS IDAlinea, " &
                                Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz, " &
                                Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS IDGrupoOpcaoDisciplinar, " &
                                Tables.Turma & "." & Turma.Columns.Pk_Turma & " AS IDTurma, " &
                                Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & " AS IDSituacaoMatricula, " &
                                Tables.LinhaMatricula & "." & LinhaMatricula.Columns.DataSituacao & " "
        SQLDISC &= "FROM " & Tables.Matricula & " INNER JOIN "
        SQLDISC &= Tables.LinhaMatricula & " ON " & Tables.Matricula & "." & Matricula.Columns.Pk_Matricula & " = " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & " INNER JOIN "
        SQLDISC &= Tables.Turma & " ON " & Tables.Matricula & "." & Matricula.Columns.Fk_Turma & " = " & Tables.Turma & "." & Turma.Columns.Pk_Turma & " INNER JOIN "
        SQLDISC &= Tables.DisciplinaTurmaMISI & " ON " & Tables.Turma & "." & Turma.Columns.Pk_Turma & " = " & Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.Fk_Turma & " INNER JOIN "
        SQLDISC &= Tables.MatrizCurricular & " ON " & Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.Fk_MatrizCurricular & " = " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN "
        SQLDISC &= Tables.OfertaTurno & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & " INNER JOIN "
        ' OfertaCurricular must match the enrolment's shift offer, the class and the matrix entry
        ' at once. This ties each enrolment only to the subjects actually offered to it in its
        ' class.
        SQLDISC &= Tables.OfertaCurricular & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & " AND " &
                                            Tables.Turma & "." & Turma.Columns.Pk_Turma & " = " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " AND " &
                                            Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_MatrizCurricular & " LEFT OUTER JOIN "
        ' Discipline, grade and qualifier use left joins, so a row can come back with null
        ' Pk_Disciplina, Nota or Alinea. These nulls are handled further down.
        SQLDISC &= Tables.Disciplina & " ON " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & " = " & Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & " LEFT OUTER JOIN "
        SQLDISC &= Tables.LinhaMatriculaNota & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & Tables.LinhaMatriculaNota & "." & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " LEFT OUTER JOIN "
        SQLDISC &= Tables.TabelaAvaliacaoAlinea & " ON " & Tables.LinhaMatriculaNota & "." & CampoAlinea & " = " & Tables.TabelaAvaliacaoAlinea & "." & TabelaAvaliacaoAlinea.Columns.Pk_TabelaAvaliacaoAlinea & " "
        ' Only AnoLectivo is passed as a parameter. The year and class lists are integer lists
        ' built above and are concatenated into the text.
        SQLDISC &= "WHERE (" & Tables.Turma & "." & Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & Tables.Turma & "." & Turma.Columns.Fk_Ano & " IN " & SQLANOS & ") AND (" & Tables.Turma & "." & Turma.Columns.Pk_Turma & " IN " & SQLTURMASCONF & ") "
        ' Grouping by every selected column collapses duplicate rows produced by the joins into
        ' one row per distinct combination.
        SQLDISC &= "GROUP BY " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & ", " & Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & ", " & Tables.Disciplina & "." & Disciplina.Columns.NomeExtenso & ", " & Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.Pk_DisciplinaTurmaMISI & ", " & Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.CodigoMISI & ", " & Tables.DisciplinaTurmaMISI & "." & DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI & ", " & CampoNota & ", " & Tables.TabelaAvaliacaoAlinea & "." & TabelaAvaliacaoAlinea.Columns.Descricao & ", " & Tables.LinhaMatriculaNota & "." & CampoNota & ", " & Tables.LinhaMatriculaNota & "." & CampoAlinea & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & ", " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & Tables.Turma & "." & Turma.Columns.Pk_Turma & ", " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & ", " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.DataSituacao & " "

        ' Issued against the basic-education provider connection.
        Dim TabClassAluno As DataTable = Q(ConnString.SubsonicProviderHelpers.Basico, SQLDISC, Parameter("AnoLectivo", AnoLectivo))

        'EXAMES
        Dim Tab_Exame As DataTable = DALENSINOBASICO.DB.
                            Select("DISTINCT " & RegistoExame.Columns.NotaExame1Fase & " Fk_NotaExame",
                                   RegistoExame.Columns.Fk_Disciplina & " Fk_Disciplina",
                                   Matricula.Columns.Pk_Matricula & " Pk_Matricula",
                                   RegistoExame.Columns.AlunoExterno & " Externo",
                                   RegistoExame.Columns.NotaExame2Fase & " NotaExame2Fase").
                            From(RegistoExame.Schema).
                            InnerJoin(Matricula.Fk_AlunoColumn, RegistoExame.Fk_AlunoColumn).
                            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                            Where(Turma.Columns.Pk_Turma).In(ListaTurmasMatrizBasicoExportar.Keys).
                            And(RegistoExame.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet().Tables(0)

        ' Rows are removed while walking the array returned by Select, not the Rows collection
        ' itself, so the loop is not disturbed by the removals.
        For Each iturma As Integer In ListaTurmasMatrizBasicoExportar.Keys
            Dim dranosturmas As DataRow() = TabClassAluno.Select("IDTurma = " & iturma & "")
            For Each dr As DataRow In dranosturmas
                ' Drops grade rows whose matrix entry is not among those configured for this
                ' class.
                If Not ListaTurmasMatrizBasicoExportar(iturma).Contains(CInt(dr("IDMatriz"))) Then
                    TabClassAluno.Rows.Remove(dr)
                Else

                    If Not dr("IDSituacaoMatricula") Is DBNull.Value Then
                        ' Status 1 keeps the row here, and status 5 is handled just below. For any
                        ' other status the row survives only if it has a status date no earlier
                        ' than DataMaxima. For example, a date of 10 March with a maximum of 15
                        ' March removes the row, and a row with no date is removed outright.
                        If Not {1, 5}.Contains(dr.Try("IDSituacaoMatricula", 0)) Then
                            If Not dr("DataSituacao") Is DBNull.Value Then
                                Dim DtSituacao As Date = UtilService.CDateMinha(dr("DataSituacao"))
                                If DataMaxima > DtSituacao Then
                                    TabClassAluno.Rows.Remove(dr)
                                    Continue For
                                End If
                            Else
                                TabClassAluno.Rows.Remove(dr)
                                Continue For
                            End If
                        End If

                        ' Status 5 is always excluded, whatever its date.
                        If dr.Try("IDSituacaoMatricula", 0) = 5 Then
                            TabClassAluno.Rows.Remove(dr)
                        End If

                    End If
                End If

            Next
            ' Commits the removals for this class before the next class is filtered.
            TabClassAluno.AcceptChanges()
        Next

        ' Each enrolment is processed on the first row seen for it: all its rows are selected at
        ' once and the later rows for the same enrolment are skipped by the key check.
        For Each row As DataRow In TabClassAluno.Rows

            If Not RecMatrizBasico.ContainsKey(row(LinhaMatricula.Columns.Fk_Matricula)) Then

                Dim dto As New List(Of DTOClassificacoesMISI)
                Dim PkMatricula As Integer = row(LinhaMatricula.Columns.Fk_Matricula)
                Dim DrDadosAlunos As DataRow() = TabClassAluno.Select(LinhaMatricula.Columns.Fk_Matricula & " = " & PkMatricula & "")

                For Each DrDadosAluno As DataRow In DrDadosAlunos

                    ' The defaults apply when the corresponding column is null; Cod_Misi starts at
                    ' "0" so the CInt below always has a number.
                    Dim Cod_Misi As String = "0"
                    Dim Fk_ParametroMISI As String = ""
                    Dim NotaFinal As String = ""
                    Dim Fk_AlineaPeriodo As Integer = 0
                    Dim Descricao As String = ""
                    Dim Fk_NotaExame As String = ""
                    Dim NotaExame2Fase As String = ""

                    If Not DrDadosAluno("Cod_Misi") Is DBNull.Value Then Cod_Misi = DrDadosAluno("Cod_Misi")
                    If Not DrDadosAluno(DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI) Is DBNull.Value Then Fk_ParametroMISI = DrDadosAluno(DisciplinaTurmaMISI.Columns.ParametroDisciplinaMISI)
                    ' When the row has a DisciplinaTurmaMISI id, the parameter is replaced by what
                    ' MISIService returns for this enrolment. That call receives the value read
                    ' from the column, or an empty string, as its fallback.
                    If Not DrDadosAluno("PkDisciplinaTurmaMISI") Is DBNull.Value Then Fk_ParametroMISI = serviceMISI.DaParametroDisciplinaTurmaMISIAluno(PkMatricula, DrDadosAluno.Try("PkDisciplinaTurmaMISI", 0), CInt(Cod_Misi), Fk_ParametroMISI)

                    If Not DrDadosAluno("Nota") Is DBNull.Value Then NotaFinal = DrDadosAluno("Nota")
                    If Not DrDadosAluno("IDAlinea") Is DBNull.Value Then Fk_AlineaPeriodo = DrDadosAluno.Try("IDAlinea", 0)
                    If Not DrDadosAluno("Alinea") Is DBNull.Value Then Descricao = DrDadosAluno("Alinea")

                    Dim IdDisciplina As Integer = DrDadosAluno.Try(Disciplina.Columns.Pk_Disciplina, 0)
                    ' A 0 id comes from the left join finding no discipline. Such rows add no
                    ' entry to the enrolment's list.
                    If IdDisciplina = Nothing Then
                        Continue For
                    End If
                    ' Exam rows are matched by enrolment and discipline. When several distinct
                    ' rows match, only the first is used.
                    Dim DrExame As DataRow() = Tab_Exame.Select("Pk_Matricula = " & PkMatricula & _
                                        " AND Fk_Disciplina = " & IdDisciplina)

                    Dim Externo = False
                    If DrExame.Length > 0 Then
                        Fk_NotaExame = DrExame(0).Try(Of String)("Fk_NotaExame", "")
                        NotaExame2Fase = DrExame(0).Try(Of String)("NotaExame2Fase", "")
                        Externo = DrExame(0).Try(Of Boolean)("Externo", False)
                    End If

                    ' Values beginning with "-" are exported as empty strings, for the period
                    ' grade and for both exam grades alike.
                    If NotaFinal.StartsWith("-") Then NotaFinal = ""
                    If Fk_NotaExame.StartsWith("-") Then Fk_NotaExame = ""
                    If NotaExame2Fase.StartsWith("-") Then NotaExame2Fase = ""

                    ' The period grade is passed in two argument positions, and the qualifier id
                    ' and description travel with it.
                    dto.Add(New DTOClassificacoesMISI(DrDadosAluno("IDTurma"), True, IdDisciplina, DrDadosAluno("IDMatriz"),
                                                      DrDadosAluno(Disciplina.Columns.NomeExtenso), Cod_Misi, Fk_ParametroMISI, NotaFinal,
                                                      Fk_AlineaPeriodo, Descricao, NotaFinal, Fk_NotaExame, True, Externo, NotaExame2Fase,
                                                      DrDadosAluno.Try("IDGrupoOpcaoDisciplinar", 0)))

                Next


                ' An enrolment whose rows were all skipped still gets a key, with an empty list.
                RecMatrizBasico.Add(row(LinhaMatricula.Columns.Fk_Matricula), dto)

            End If

        Next

        Return RecMatrizBasico


    End Function


#End Region


End Class
End Namespace
