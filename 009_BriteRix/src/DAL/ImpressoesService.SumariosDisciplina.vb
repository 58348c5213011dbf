' Builds report-ready DataTables for two printouts of the ImpressoesService partial class: lesson
' summaries of a class over a date range, and student behaviour records. Each method creates a
' table with fixed columns, builds a SELECT with SubSonic's query builder, appends a hand-written
' WHERE clause, and runs it through ServicoUtil.GetDataSet on the SubSonicProvider connection
' string. It then walks the result rows, resolving teachers from one batch load, plus students and
' extra text, and adds one output row per source row. Both tables are returned with changes
' accepted, so no row is left pending.
Imports SubSonic
Imports SubSonic.utilities
Imports MilaLia.Core
Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALIDENT


Namespace DAL
Partial Public Class ImpressoesService

#Region "Sumários"

    ''' <summary>
    ''' Returns one row per summary of class IDTurma dated from DataInicio to DataFim, in one
    ''' discipline or in all of them when IDDisciplina is 0. FaltasAlunos holds the process numbers
    ''' of the students absent from that lesson. NumModulo holds the module code, or the
    ''' distribution's Ordem when OrdemNaturalModulos is False.
    ''' </summary>
    Public Function ImprimirSumariosDisciplina(IDTurma As Integer, DataInicio As Date, DataFim As Date, IDDisciplina As Integer, OrdemNaturalModulos As Boolean) As DataTable

        ' Column order matters because the Rows.Add call in the row loop passes its values by
        ' position.
        Dim TabelaImpressao As New DataTable
        TabelaImpressao.Columns.Add("Docente", GetType(String))
        TabelaImpressao.Columns.Add("Disciplina", GetType(String))
        TabelaImpressao.Columns.Add("Turma", GetType(String))
        TabelaImpressao.Columns.Add("Data", GetType(DateTime))
        TabelaImpressao.Columns.Add("NumSumario", GetType(Integer))
        TabelaImpressao.Columns.Add("NumTempo", GetType(Integer))
        TabelaImpressao.Columns.Add("NumModulo", GetType(String))
        TabelaImpressao.Columns.Add("TextoSumario", GetType(String))
        TabelaImpressao.Columns.Add("FaltasAlunos", GetType(String))

        TabelaImpressao.AcceptChanges()

        Dim DataSet As New DataSet
        Dim strSQL As String

        ' The aliases NomeDisciplina, Ano and Turma, and the plain column names, are the keys the
        ' later loops read from each row by name.
        Dim colColumnList As String() = {ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.DataSumario, AnoLectivoTempoLectivo.Columns.Pk_AnoLectivoTempoLectivo, AnoLectivoTempoLectivo.Columns.Tempo,
                                         AnoLectivoTempoLectivo.Columns.HoraInicio, AnoLectivoTempoLectivo.Columns.HoraTermo, ProfessorSumario.Columns.NumeroSumario, ProfessorSumario.Columns.DescricaoSumario,
                                         ProfessorSumario.Columns.DataGravacao, ModuloCurricular.Columns.Codigo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, ProfessorSumario.Columns.Fk_Professor,
                                         Tables.Disciplina & "." & Disciplina.Columns.NomeExtenso & " AS NomeDisciplina",
                                         Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Disciplina & " AS IDDisciplina", Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao & " AS Ano",
                                         Tables.Turma & "." & Turma.Columns.Designacao & " AS Turma", ProfessorSumario.Columns.Fk_OfertaTurno}
        ' Inner joins drop summaries with no class, discipline, school year or time slot. The left
        ' joins keep summaries without a module distribution, leaving Codigo and
        ' Fk_DistribuicaoModulo null for them.
        strSQL = DB.Select(colColumnList).
            From(ProfessorSumario.Schema).
            InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).
            InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorSumario.Fk_DisciplinaColumn).
            InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).
            InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn).
            LeftOuterJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).
            LeftOuterJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).
            BuildSqlStatement

        ' The WHERE text is appended straight after the built statement. Dates are written as
        ' dd-MM-yyyy and converted with SQL Server style 105, which reads that day-month-year
        ' form. BETWEEN includes both ends.
        If IDDisciplina <> 0 Then
            strSQL = strSQL & "WHERE (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & IDDisciplina &
            ") AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" &
            ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "
        Else
            strSQL = strSQL & "WHERE (" &
            ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" &
            ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") "
        End If

        ' Output rows are copied in this order, so the report lists the newest date first and,
        ' within a day, the highest time slot first.
        strSQL = strSQL & "ORDER BY " & ProfessorSumario.Columns.DataSumario & " DESC, " & AnoLectivoTempoLectivo.Columns.Tempo & " DESC"

        DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        'Obter os IDProfessor
        Dim DataView As DataView = DataSet.Tables(0).DefaultView
        ' Sorting by FK_Professor puts equal ids next to each other, so comparing each row with
        ' the previous id collects each id once. For example, ids 5, 3, 5 sort to 3, 5, 5 and give
        ' {3, 5}. Because the previous id starts at 0, an id of 0 is never added.
        DataView.Sort = "FK_Professor"
        Dim IDProfessorAntes As Integer
        Dim ListaIDProfessor As New List(Of Integer)
        IDProfessorAntes = 0
        For Each DataRowView As DataRowView In DataView
            If IDProfessorAntes <> CInt(DataRowView("FK_Professor")) Then
                ListaIDProfessor.Add(DataRowView("FK_Professor"))
            End If
            IDProfessorAntes = DataRowView("FK_Professor")
        Next

        ' When no rows come back, {0} is passed instead of an empty list so the In filter still
        ' has a value.
        Dim ListaIDProfessor2 As List(Of Integer) = DataTables.Distinct(DataSet.Tables(0), ProfessorSumario.Columns.Fk_Professor).ToList
        ' All the teachers are loaded in one query here, and each row later finds its teacher in
        ' this list with Find.
        Dim ListaProfessores As List(Of Professor) = New ProfessorCollection().Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaIDProfessor2.Count = 0, New Integer() {0}.ToList, ListaIDProfessor2)).Load.GetList

        Dim Professor As Professor
        Dim DataRowDataSet As DataRow
        Dim IDProfessor As Integer
        Dim NumSumarios As Integer
        ' Goes through the rows one teacher at a time and rewrites the school year label. Years
        ' 10, 11 and 12 become "1(10)", "2(11)" and "3(12)", and any other value is kept. Select
        ' returns the table's own rows, so the new labels are what the output loop reads.
        For IDProfessor = 0 To ListaIDProfessor.Count - 1
            NumSumarios = DataSet.Tables(0).Select("FK_Professor = " & ListaIDProfessor(IDProfessor) & "").Length
            'Processar um Docente de cada vez
            For Each DataRowDataSet In DataSet.Tables(0).Select("FK_Professor = " & ListaIDProfessor(IDProfessor) & "")
                Select Case CStr(DataRowDataSet("Ano"))
                    Case "10"
                        DataRowDataSet("Ano") = "1(10)"
                    Case "11"
                        DataRowDataSet("Ano") = "2(11)"
                    Case "12"
                        DataRowDataSet("Ano") = "3(12)"
                End Select
                NumSumarios -= 1
                ' Commits the edited Ano value on the row itself.
                DataRowDataSet.AcceptChanges()
            Next
        Next

        For Each DataRowDataSet In DataSet.Tables(0).Rows

            'Calcular Faltas
            Dim ListaOfertaTurno As New List(Of Integer)
            ' The absence lookup takes a list of shifts; here it holds only this summary's shift.
            ListaOfertaTurno.Add(DataRowDataSet("FK_OfertaTurno"))
            Dim ListaPKAlunosComFalta As New List(Of Integer)
            ' Gets the students marked absent on the summary's date, in its time slot and shift.
            ListaPKAlunosComFalta = ServicoFaltas.DaListaPKAlunosFaltaramDiaTempoLectivoDisciplina(UtilService.CDateMinha(DataRowDataSet("DataSumario")), DataRowDataSet("Pk_AnoLectivoTempoLectivo"), ListaOfertaTurno)

            Dim NumerosProcesso As String = ""
            ' Joins the process numbers with ", ", for example "123, 456". The string stays empty
            ' when nobody was absent. The Trim check keeps the first number from getting a leading
            ' separator.
            For NumProcesso As Integer = 0 To ListaPKAlunosComFalta.Count - 1
                Dim Aluno As New IdentAluno(ListaPKAlunosComFalta(NumProcesso))
                If Trim(NumerosProcesso) = "" Then
                    NumerosProcesso = Aluno.NumeroProcesso
                Else
                    NumerosProcesso = NumerosProcesso & ", " & Aluno.NumeroProcesso
                End If
            Next

            Dim NomeDisciplina As String = DataRowDataSet("NomeDisciplina")

            ' Disciplines split into shifts get a shift suffix. Shift 0 becomes " (T0)" without
            ' loading an OfertaTurno; otherwise shift number 2 gives "Name (T2)".
            If ServicoCurso.VerificaDisciplinaTemTurno(DataRowDataSet("FK_OfertaTurno")) Then
                If CInt(DataRowDataSet("FK_OfertaTurno")) = 0 Then
                    NomeDisciplina &= " (T0)"
                Else
                    Dim Turno As New OfertaTurno(CInt(DataRowDataSet("FK_OfertaTurno")))
                    NomeDisciplina &= " (T" & Turno.Numero & ")"
                End If
            End If

            Dim IDModulo As String
            ' Codigo is null when the left join found no module, so the fallback is "".
            IDModulo = DataRowDataSet.Try(Of String)("Codigo", "")
            ' When OrdemNaturalModulos is False and the summary has a distribution, the code is
            ' replaced by that distribution's Ordem value.
            If Not OrdemNaturalModulos AndAlso Not IsDBNull(DataRowDataSet("Fk_DistribuicaoModulo")) Then
                Dim DM As New DistribuicaoModulo(CInt(DataRowDataSet("Fk_DistribuicaoModulo")))
                IDModulo = DM.Ordem
            End If

            ' A null teacher key falls back to 0.
            Dim IDDocente As Integer = DataRowDataSet.Try(ProfessorSumario.Columns.Fk_Professor, 0)
            Professor = ListaProfessores.Find(Function(x) x.Pk_Professor = IDDocente)

            With DataRowDataSet
                ' The Turma column joins the rewritten year and the class name, for example "1(10)
                ' A".
                TabelaImpressao.Rows.Add(Professor.Nome, NomeDisciplina, CStr(.Item("Ano")) & " " & CStr(.Item("Turma")), .Item("DataSumario"), .Item("NumeroSumario"), .Item("Tempo"), IDModulo, .Item("DescricaoSumario"), NumerosProcesso)
            End With
        Next
        ' Marks every added row as unchanged before returning the table.
        TabelaImpressao.AcceptChanges()

        Return TabelaImpressao

    End Function

#End Region

#Region "Comportamento"

    ''' <summary>
    ''' Returns behaviour records between DataInicio and DataFim for one enrolment when IDMatricula
    ''' is not 0, and IDTurma is then ignored. When IDMatricula is 0, it returns the records of the
    ''' whole class IDTurma.
    ''' </summary>
    Public Function ImprimirComportamentoAluno(IDMatricula As Integer, IDTurma As Integer, DataInicio As Date, DataFim As Date) As DataTable

        Dim ServUtil As New UtilService

        Dim TabelaImpressao As New DataTable
        TabelaImpressao.Columns.Add("Aluno", GetType(String))
        TabelaImpressao.Columns.Add("Data", GetType(DateTime))
        TabelaImpressao.Columns.Add("Docente", GetType(String))
        TabelaImpressao.Columns.Add("Disciplina", GetType(String))
        TabelaImpressao.Columns.Add("TextoComportamento", GetType(String))
        TabelaImpressao.Columns.Add("NumProcesso", GetType(Integer))

        TabelaImpressao.AcceptChanges()

        Dim DataSet As New DataSet
        Dim DataRowDataSet As DataRow
        Dim strSQL As String = ""

        '"Tempo", "HoraInicio", "HoraTermo" não são necessários nesta vista
        If IDMatricula <> 0 Then
            ' Both branches build the same SELECT and joins; only the WHERE key differs.
            strSQL = DB.Select(Matricula.Columns.Fk_Aluno, MatriculaComportamentoAluno.Columns.Data, Disciplina.Columns.NomeExtenso, MatriculaComportamentoAluno.Columns.Comportamento, MatriculaComportamentoAluno.Columns.Fk_Professor, MatriculaComportamentoAluno.Columns.Grau).
           From(Matricula.Schema).
           InnerJoin(MatriculaComportamentoAluno.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
           InnerJoin(Disciplina.Pk_DisciplinaColumn, MatriculaComportamentoAluno.Fk_DisciplinaColumn).
           BuildSqlStatement
            strSQL = strSQL & "WHERE (" & MatriculaComportamentoAluno.Columns.Fk_Matricula _
                    & " = " & IDMatricula & ") "
            ' The date-range condition comes from UtilService.SQLIsBetweenComHoras, applied to the
            ' table-qualified Data column.
            strSQL = strSQL & "AND " & UtilService.SQLIsBetweenComHoras(MatriculaComportamentoAluno.DataColumn.QualifiedName, DataInicio, DataFim) & " "
        Else
            strSQL = DB.Select(Matricula.Columns.Fk_Aluno, MatriculaComportamentoAluno.Columns.Data, Disciplina.Columns.NomeExtenso, MatriculaComportamentoAluno.Columns.Comportamento, MatriculaComportamentoAluno.Columns.Fk_Professor, MatriculaComportamentoAluno.Columns.Grau).
               From(Matricula.Schema).
               InnerJoin(MatriculaComportamentoAluno.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
               InnerJoin(Disciplina.Pk_DisciplinaColumn, MatriculaComportamentoAluno.Fk_DisciplinaColumn).
               BuildSqlStatement
            strSQL = strSQL & "WHERE (" & MatriculaComportamentoAluno.Columns.Fk_Turma _
                    & " = " & IDTurma & ") "
            strSQL = strSQL & "AND " & UtilService.SQLIsBetweenComHoras(MatriculaComportamentoAluno.DataColumn.QualifiedName, DataInicio, DataFim) & " "
        End If

        DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        ' Teachers are batch-loaded as in the summaries report, with the same {0} fallback for an
        ' empty list.
        Dim ListaIDProfessor As List(Of Integer) = DataTables.Distinct(DataSet.Tables(0), MatriculaComportamentoAluno.Columns.Fk_Professor).ToList
        Dim ListaProfessores As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaIDProfessor.Count = 0, New Integer() {0}.ToList, ListaIDProfessor)).Load.GetList
        For Each DataRowDataSet In DataSet.Tables(0).Rows

            ' The student is loaded by key for each row, to get the name and process number.
            Dim Aluno As New IdentAluno(CInt(DataRowDataSet("FK_Aluno")))
            Dim Grau As String
            ' Null Grau or Comportamento values become "".
            Grau = ServUtil.TryGetValue(Of String)(DataRowDataSet("Grau"), "")
            Dim Comp As String
            Comp = ServUtil.TryGetValue(Of String)(DataRowDataSet("Comportamento"), "")
            Dim TextoSuperiorRTB As String = Comp
            ' A non-blank grade is added after a blank line, for example "Late to class" + CRLF
            ' CRLF + "Grau do Comportamento: 2".
            If Trim(Grau) <> "" Then
                TextoSuperiorRTB &= vbCrLf & vbCrLf & "Grau do Comportamento: " & Grau
            End If

            Dim IDDocente As Integer = DataRowDataSet.Try(MatriculaComportamentoAluno.Columns.Fk_Professor, 0)
            Dim Professor As Professor = ListaProfessores.Find(Function(x) x.Pk_Professor = IDDocente)
            Dim StrNomeReduzidoProfessor As String = ""
            ' When the teacher is not found in the batch, an empty name is passed on to
            ' DaNomeReduzido.
            If Professor IsNot Nothing Then
                StrNomeReduzidoProfessor = Professor.Nome
            End If

            With DataRowDataSet
                ' Values are given by position to match the column order, and a missing discipline
                ' name becomes "".
                TabelaImpressao.Rows.Add(Aluno.Nome, .Item("Data"), ServicoUtil.DaNomeReduzido(StrNomeReduzidoProfessor), .Try(Of String)("NomeExtenso", ""), TextoSuperiorRTB, Aluno.NumeroProcesso)
            End With


        Next
        ' Accepts the added rows so the returned table has no pending changes.
        TabelaImpressao.AcceptChanges()

        Return TabelaImpressao
    End Function

#End Region


End Class
End Namespace
