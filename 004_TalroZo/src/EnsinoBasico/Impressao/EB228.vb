' Builds a two-sheet spreadsheet listing students who joined or left the school between the
' previous school year and the current one. Imprime calls GetFolha twice, once for new students
' and once for leavers. GetFolha writes a title row, a blank row and a header row, then one row
' per student from GetAlunos. GetAlunos collects the ids of students enrolled in each year from
' the basic-education tables, and from the professional-module tables as well when temProfissional
' is set. It then takes the set difference in the requested direction and resolves the remaining
' ids to identification data. The previous year is always anoLetivoAtual - 1 on the AnoLectivo
' column.
Imports DalEB = InovarDal.DALENSINOBASICO
Imports DalProf = BriteRix.DAL

Namespace EnsinoBasico.Impressao
Public Class EB228

    ''' <summary>
    ''' Row model for one sheet line; all three values are strings, so the numeric process and tax
    ''' numbers are converted with CStr when it is filled.
    ''' </summary>
    Private Class Aluno

        Public Sub New()
        End Sub

        Public Sub New(numeroProcesso As String, nome As String, nif As String)
            Me.NumeroProcesso = numeroProcesso
            Me.Nome = nome
            Me.NIF = nif
        End Sub

        Public Property NumeroProcesso As String
        Public Property Nome As String
        Public Property NIF As String

    End Class

    ''' <summary>
    ''' Sheets are added in a fixed order, new students first and leavers second. The Using block
    ''' disposes the writer after AsByteArray has produced the returned bytes.
    ''' </summary>
    Public Shared Function Imprime(anoLetivoAtual As Integer, temProfissional As Boolean) As Byte()

        Using p As New ManageExcel.PretyXLS2007()
            p.AddShet(GetFolha(anoLetivoAtual, True, temProfissional), "Alunos novos", 10, 0)
            p.AddShet(GetFolha(anoLetivoAtual, False, temProfissional), "Alunos que deixaram a escola", 10, 0)
            Return p.AsByteArray()
        End Using

    End Function

    ''' <summary>
    ''' Both years are queried on every call whatever alunosNovos is, so one Imprime run performs
    ''' these queries twice.
    ''' </summary>
    Private Shared Function GetAlunos(anoLetivoAtual As Integer, alunosNovos As Boolean, temProfissional As Boolean) As List(Of Aluno)

        Dim resultado As New List(Of Aluno)

        'A. Para o ensino Básico regular, Secundário e Profissional (de EB, ES e EFA)

        'ano letivo atual
        Dim dtAlunosComMatriculaAnoLetivoAtual As DataTable = DalEB.DB.Select("DISTINCT " & DalEB.Matricula.Columns.Fk_Aluno & " IDAluno") _
            .From(DalEB.Matricula.Schema) _
            .InnerJoin(DalEB.Turma.Pk_TurmaColumn, DalEB.Matricula.Fk_TurmaColumn) _
            .Where(DalEB.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivoAtual) _
            .ExecuteDataSet().Tables(0)

        ' Starts as an empty table so the merge step below can test Rows.Count when
        ' temProfissional is false; in that case it adds nothing.
        Dim dtAlunosComMatriculaModuloProfAnoLetivoAtual As New DataTable()

        If temProfissional Then

            ' Professional enrolments reach the school year through Matricula, LinhaMatricula,
            ' OfertaTurno, OfertaCurricular and Turma. AndExpression and CloseExpression group the
            ' last two conditions, so a row needs the matching year and either an active enrolment
            ' or enrolment situation 6.
            dtAlunosComMatriculaModuloProfAnoLetivoAtual = DalProf.DB.Select("DISTINCT " & DalProf.Matricula.Columns.Fk_Aluno & " IDAluno") _
                .From(DalProf.Matricula.Schema) _
                .InnerJoin(DalProf.LinhaMatricula.Fk_MatriculaColumn, DalProf.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(DalProf.OfertaTurno.Pk_OfertaTurnoColumn, DalProf.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DalProf.OfertaCurricular.Pk_OfertaCurricularColumn, DalProf.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DalProf.Turma.Pk_TurmaColumn, DalProf.OfertaCurricular.Fk_TurmaColumn) _
                .Where(DalProf.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivoAtual) _
                .AndExpression(DalProf.Matricula.Columns.MatriculaActiva).IsEqualTo(1) _
                .Or(DalProf.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(6) _
                .CloseExpression() _
                .ExecuteDataSet().Tables(0)

        End If

        'ano letivo anterior
        Dim dtAlunosComMatriculaAnoLetivoAnterior As DataTable = DalEB.DB.Select("DISTINCT " & DalEB.Matricula.Columns.Fk_Aluno & " IDAluno") _
            .From(DalEB.Matricula.Schema) _
            .InnerJoin(DalEB.Turma.Pk_TurmaColumn, DalEB.Matricula.Fk_TurmaColumn) _
            .Where(DalEB.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivoAtual - 1) _
            .ExecuteDataSet().Tables(0)

        Dim dtAlunosComMatriculaModuloProfAnoLetivoAnterior As New DataTable

        If temProfissional Then

            ' Same query as the current-year one, run against anoLetivoAtual - 1; an input of 10,
            ' for example, looks up year 9.
            dtAlunosComMatriculaModuloProfAnoLetivoAnterior = DalProf.DB.Select("DISTINCT " & DalProf.Matricula.Columns.Fk_Aluno & " IDAluno") _
                .From(DalProf.Matricula.Schema) _
                .InnerJoin(DalProf.LinhaMatricula.Fk_MatriculaColumn, DalProf.Matricula.Pk_MatriculaColumn) _
                .InnerJoin(DalProf.OfertaTurno.Pk_OfertaTurnoColumn, DalProf.LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(DalProf.OfertaCurricular.Pk_OfertaCurricularColumn, DalProf.OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DalProf.Turma.Pk_TurmaColumn, DalProf.OfertaCurricular.Fk_TurmaColumn) _
                .Where(DalProf.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivoAtual - 1) _
                .AndExpression(DalProf.Matricula.Columns.MatriculaActiva).IsEqualTo(1) _
                .Or(DalProf.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(6) _
                .CloseExpression() _
                .ExecuteDataSet().Tables(0)

        End If

        'Adiciona os Pk's alunos numa lista para ano letivo atual

        Dim alunosComMatriculaAnoLetivoAtual As List(Of Integer)

        alunosComMatriculaAnoLetivoAtual = New List(Of Integer)()

        ' Only the IDAluno alias from the SELECT DISTINCT above is read.
        alunosComMatriculaAnoLetivoAtual.AddRange(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtAlunosComMatriculaAnoLetivoAtual, "IDAluno"))

        ' The row-count check skips the merge when the professional query was not run or returned
        ' no rows.
        If dtAlunosComMatriculaModuloProfAnoLetivoAtual IsNot Nothing AndAlso dtAlunosComMatriculaModuloProfAnoLetivoAtual.Rows.Count > 0 Then
            alunosComMatriculaAnoLetivoAtual.AddRange(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtAlunosComMatriculaModuloProfAnoLetivoAtual, "IDAluno"))
        End If

        ' A student with both a basic-education class and a professional module appears in both
        ' tables, so the merged list is de-duplicated here.
        alunosComMatriculaAnoLetivoAtual = alunosComMatriculaAnoLetivoAtual.Distinct.ToList()

        'Adiciona os Pk's alunos numa lista para ano letivo anterior

        Dim alunosComMatriculaAnoLetivoAnterior As List(Of Integer)

        alunosComMatriculaAnoLetivoAnterior = New List(Of Integer)()

        alunosComMatriculaAnoLetivoAnterior.AddRange(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtAlunosComMatriculaAnoLetivoAnterior, "IDAluno"))

        If dtAlunosComMatriculaModuloProfAnoLetivoAnterior IsNot Nothing AndAlso dtAlunosComMatriculaModuloProfAnoLetivoAnterior.Rows.Count > 0 Then
            alunosComMatriculaAnoLetivoAnterior.AddRange(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtAlunosComMatriculaModuloProfAnoLetivoAnterior, "IDAluno"))
        End If

        alunosComMatriculaAnoLetivoAnterior = alunosComMatriculaAnoLetivoAnterior.Distinct.ToList()

        'Obtém os PK dos alunos novos ou que deixaram a escola

        Dim pksAlunos As New List(Of Integer)
        ' Except is a set difference on ids. With current {1,2,3} and previous {2,3,4}, new
        ' students are {1} and leavers are {4}.
        If alunosNovos Then

            'Alunos matriculados no ano letivo atual que não tinham matrícula no ano letivo anterior

            pksAlunos = alunosComMatriculaAnoLetivoAtual.Except(alunosComMatriculaAnoLetivoAnterior).ToList()

        Else

            'Alunos matriculados no ano letivo anterior que não têm matrícula no ano letivo atual

            pksAlunos = alunosComMatriculaAnoLetivoAnterior.Except(alunosComMatriculaAnoLetivoAtual).ToList()

        End If

        'Com os PK's obtidos, obtém os dados dos alunos

        If pksAlunos Is Nothing OrElse Not pksAlunos.Any() Then Return resultado

        ' A single batched lookup resolves identification data for all remaining ids, keyed by
        ' student id. The empty case has already returned an empty list before this call.
        Dim identsAluno As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(pksAlunos)

        For Each pkAluno As Integer In pksAlunos

            Dim a As InovarDal.DALIDENT.IdentAluno = identsAluno(pkAluno)
            ' Ids whose dictionary entry holds Nothing are left out of the sheet.
            If a Is Nothing Then
                Continue For
            End If

            resultado.Add(New Aluno(CStr(a.NumeroProcesso), a.Nome, CStr(a.NFiscal)))

        Next

        ' Rows are sorted by name. Equal names keep their relative order because LINQ OrderBy is
        ' stable.
        Return resultado.OrderBy(Function(x) x.Nome).ToList()

    End Function

    ''' <summary>
    ''' Returns the sheet as a list of rows, each row an array of cells. Header and data rows pass
    ''' the same 2, 6 and 2 after each cell's text for the three columns.
    ''' </summary>
    Private Shared Function GetFolha(anoLetivoAtual As Integer, alunosNovos As Boolean, temProfissional As Boolean) As List(Of ManageExcel.PretyXLS2007.Cell())

        Dim folha As New List(Of ManageExcel.PretyXLS2007.Cell())

        ' These palette indices are used as cell colours: the first for the header row, the second
        ' for the title and the data rows.
        Dim COLOR_BLUE As Short = 31
        Dim COLOR_GRAY_LIGHT As Short = 64

        Dim alinhamentoCentrado As NPOI.SS.UserModel.HorizontalAlignment = NPOI.SS.UserModel.HorizontalAlignment.Left
        Dim alinhamentoJustificado As NPOI.SS.UserModel.HorizontalAlignment = NPOI.SS.UserModel.HorizontalAlignment.Justify
        Dim tamanhoLetraTítulo As Integer = 10

        ' The title wording follows the same alunosNovos direction as the set difference in
        ' GetAlunos.
        Dim titulo = If(alunosNovos,
                        "Alunos matriculados no ano letivo atual que não tinham matrícula no ano letivo anterior",
                        "Alunos matriculados no ano letivo anterior que não têm matrícula no ano letivo atual")

        Dim tituloList As New List(Of ManageExcel.PretyXLS2007.Cell)

        tituloList.Add(New ManageExcel.PretyXLS2007.Cell(titulo, tamanhoLetraTítulo, COLOR_GRAY_LIGHT, NPOI.SS.UserModel.HorizontalAlignment.Center))
        folha.Add(tituloList.ToArray)

        Dim cabecalho1 As New List(Of ManageExcel.PretyXLS2007.Cell)

        ' Adds an empty row between the title and the column headers.
        folha.Add(cabecalho1.ToArray)

        Dim cabecalho2 As New List(Of ManageExcel.PretyXLS2007.Cell)

        cabecalho2.Add(New ManageExcel.PretyXLS2007.Cell("N.º processo", 2, COLOR_BLUE, NPOI.SS.UserModel.HorizontalAlignment.Center))
        cabecalho2.Add(New ManageExcel.PretyXLS2007.Cell("Nome", 6, COLOR_BLUE, NPOI.SS.UserModel.HorizontalAlignment.Center))

        cabecalho2.Add(New ManageExcel.PretyXLS2007.Cell("NIF", 2, COLOR_BLUE, NPOI.SS.UserModel.HorizontalAlignment.Center))

        folha.Add(cabecalho2.ToArray)

        ' All database work for this sheet happens in this call.
        Dim alunos As List(Of Aluno) = GetAlunos(anoLetivoAtual, alunosNovos, temProfissional)

        For Each aluno As Aluno In alunos

            Dim l As New List(Of ManageExcel.PretyXLS2007.Cell)
            l.Add(New ManageExcel.PretyXLS2007.Cell(aluno.NumeroProcesso, 2, COLOR_GRAY_LIGHT, NPOI.SS.UserModel.HorizontalAlignment.Center))
            l.Add(New ManageExcel.PretyXLS2007.Cell(aluno.Nome, 6, COLOR_GRAY_LIGHT, alinhamentoCentrado))

            l.Add(New ManageExcel.PretyXLS2007.Cell(aluno.NIF, 2, COLOR_GRAY_LIGHT, NPOI.SS.UserModel.HorizontalAlignment.Center))

            ' Each student adds one row whose three cells line up with the three header cells.
            folha.Add(l.ToArray)

        Next

        Return folha

    End Function

End Class
End Namespace
