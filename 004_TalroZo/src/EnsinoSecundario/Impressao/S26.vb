' Builds a printable Telerik report for one class, in one of two layouts chosen through Generate.
' Each builder loads the class header data, the class's enrollments, the students' names, their
' HabilitacoesSecundario records and the Fct records linked to those. It then emits one row per
' enrollment, ordered by NumeroOrdemTurma. The FK_Ano of the class decides which year-suffixed Fct
' fields fill each row. The second layout repeats the first and adds the NH, CE and CI columns.
Imports InovarDal
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario.Impressao
Public Class S26

    ''' <summary>
    ''' Selects which of the two builders Generate runs.
    ''' </summary>
    Public Enum Tipo
        EntidadeClassificacao
        EntidadeClassificacaoHoras
    End Enum

    ''' <summary>
    ''' Dispatches on t and passes the remaining arguments through unchanged to the chosen builder.
    ''' </summary>
    Public Shared Function Generate(ByVal t As Tipo, ByVal idTurma As Int32, ByVal tipoD As DownloadContentType, ByVal cargoOrgao As String, ByVal nomeOrgao As String, ByVal observacoes As String) As Telerik.Reporting.Report
        Select Case t
            Case Tipo.EntidadeClassificacao
                Return GenerateEntidadeClassificacao(idTurma, tipoD, cargoOrgao, nomeOrgao, observacoes)
            Case Tipo.EntidadeClassificacaoHoras : Return GenerateEntidadeClassificacaoHoras(idTurma, tipoD, cargoOrgao, nomeOrgao, observacoes)
        End Select
        ' Reached only when t matches no case, for example an integer cast to Tipo outside the
        ' enum, and yields an empty report instead of throwing.
        Return New Telerik.Reporting.Report
    End Function

#Region "FCT01"

    ''' <summary>
    ''' Builds the FCT01 layout, whose rows carry number, name, value, entity and the value written
    ''' out in words.
    ''' </summary>
    Public Shared Function GenerateEntidadeClassificacao(ByVal idTurma As Int32, ByVal tipo As DownloadContentType, ByVal cargoOrgao As String, ByVal nomeOrgao As String, ByVal observacoes As String) As Telerik.Reporting.Report
        Dim dto As DTOTurmas = (New EnsinoBasico.TurmaService).DaTurma(idTurma)

        Dim DadosEscola As DALIDENT.Escola = (New GLOBAL_.EscolaService).Get_DadosEscola(1)
        Dim DirectorT As String
        ' The enrollment collection is loaded once and used twice: as the source of student IDs
        ' and as the driver of the row loop.
        Dim matriculas As DALENSINOBASICO.MatriculaCollection = (New DALENSINOBASICO.MatriculaCollection).Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma, idTurma).Load()
        ' Distinct keeps a student enrolled twice from being repeated in the IN queries and the
        ' name lookup. The loop below still emits one row per enrollment.
        Dim studentList As IEnumerable(Of Int32) = matriculas.Select(Function(x) (x.Fk_Aluno)).Distinct()
        Dim StudentsNomes As Dictionary(Of Int32, String) = EnsinoBasico.AlunoService.DaNomesPelosIDsAlunos(studentList)
        Dim habilitacoes As List(Of DALIDENT.HabilitacoesSecundario) = (New DALIDENT.HabilitacoesSecundarioCollection).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, SubSonic.Comparison.In, studentList).Load().GetList()
        Dim hablitacoesids As IEnumerable(Of Int32) = habilitacoes.Select(Function(x) x.Pk_HabilitacoesSecundario).Distinct()
        Dim fct As List(Of DALIDENT.Fct) = (New DALIDENT.FctCollection).Where(DALIDENT.Fct.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, hablitacoesids).Load().GetList()

        ' Formats the school year as the stored year, a slash, and that year plus one.
        Dim ano As String = dto.AnoLectivo & "/" & CStr(dto.AnoLectivo + 1)
        DirectorT = EnsinoBasico.TurmaService.GetDirectorTurma(idTurma).Nome


        Dim obj As New Relatorios.Alunos.FCT01("S26", ano, DadosEscola.NomeImpressao, dto.Curso, dto.AnoEscolar, dto.NomeTurma, cargoOrgao, "O(A) Diretor(a) de Turma", nomeOrgao, DirectorT, observacoes, (New EnsinoBasico.TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(idTurma))

        Dim items As New List(Of Relatorios.Alunos.FCT01.Formula.Linha)
        ' Ordering by NumeroOrdemTurma makes the rows follow the class numbering rather than load
        ' order.
        For Each matr As DALENSINOBASICO.Matricula In matriculas.OrderBy(Function(x) x.NumeroOrdemTurma)
            Dim idAluno As Int32 = matr.Fk_Aluno
            ' Find returns the first matching record. A student with several
            ' HabilitacoesSecundario rows uses only the first loaded, and a student with none gets
            ' Nothing.
            Dim hab = habilitacoes.Find(Function(x) x.Fk_Aluno = idAluno)
            ' The If guard avoids dereferencing hab when no record exists, so such a student still
            ' gets a row with only number and name.
            Dim fct_ = If(hab Is Nothing, Nothing, fct.Find(Function(x) x.Fk_HabilitacoesSecundario = hab.Pk_HabilitacoesSecundario))

            Dim it As New Relatorios.Alunos.FCT01.Formula.Linha()
            it.NumAluno = matr.NumeroOrdemTurma.ToString()
            ' The dictionary indexer throws KeyNotFoundException if the name lookup returned no
            ' entry for this ID.
            it.Nome = StudentsNomes(idAluno)

            If Not fct_ Is Nothing Then
                ' FK_Ano values 14, 15 and 16 map to the fields suffixed 10, 11 and 12. Any other
                ' value leaves the value columns empty even when an Fct record exists.
                If dto.FK_Ano = 14 Then
                    it.Valores = fct_.FCT10.ToString()
                    it.Entidade = fct_.Entidade10
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT10))

                ElseIf dto.FK_Ano = 15 Then
                    it.Valores = fct_.FCT11.ToString()
                    it.Entidade = fct_.Entidade11
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT11))

                ElseIf dto.FK_Ano = 16 Then
                    it.Valores = fct_.FCT12.ToString()
                    it.Entidade = fct_.Entidade12
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT12))

                End If
            End If

            items.Add(it)
        Next

        ' obj is itself the returned Report. The rows are added before SetToReport is called on
        ' it.
        obj.AddRows(items)
        obj.SetToReport()
        Return obj

    End Function

#End Region

#Region "FCT03"

    ''' <summary>
    ''' Builds the FCT03 layout. It loads the data, orders the rows and looks up records exactly as
    ''' GenerateEntidadeClassificacao does, but each row also carries NH, CE and CI.
    ''' </summary>
    Public Shared Function GenerateEntidadeClassificacaoHoras(ByVal idTurma As Int32, ByVal tipo As DownloadContentType, ByVal cargoOrgao As String, ByVal nomeOrgao As String, ByVal observacoes As String) As Telerik.Reporting.Report

        Dim dto As DTOTurmas = (New EnsinoBasico.TurmaService).DaTurma(idTurma)

        Dim DadosEscola As DALIDENT.Escola = (New GLOBAL_.EscolaService).Get_DadosEscola(1)
        Dim DirectorT As String
        Dim matriculas As DALENSINOBASICO.MatriculaCollection = (New DALENSINOBASICO.MatriculaCollection).Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma, idTurma).Load()
        Dim studentList As IEnumerable(Of Int32) = matriculas.Select(Function(x) (x.Fk_Aluno)).Distinct()
        Dim StudentsNomes As Dictionary(Of Int32, String) = EnsinoBasico.AlunoService.DaNomesPelosIDsAlunos(studentList)
        Dim habilitacoes As List(Of DALIDENT.HabilitacoesSecundario) = (New DALIDENT.HabilitacoesSecundarioCollection).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno, SubSonic.Comparison.In, studentList).Load().GetList()
        Dim hablitacoesids As IEnumerable(Of Int32) = habilitacoes.Select(Function(x) x.Pk_HabilitacoesSecundario).Distinct()
        Dim fct As List(Of DALIDENT.Fct) = (New DALIDENT.FctCollection).Where(DALIDENT.Fct.Columns.Fk_HabilitacoesSecundario, SubSonic.Comparison.In, hablitacoesids).Load().GetList()

        Dim ano As String = dto.AnoLectivo & "/" & CStr(dto.AnoLectivo + 1)
        DirectorT = EnsinoBasico.TurmaService.GetDirectorTurma(idTurma).Nome


        Dim obj As New Relatorios.Alunos.FCT03("S26", ano, DadosEscola.NomeImpressao, dto.Curso, dto.AnoEscolar, dto.NomeTurma, cargoOrgao, "O(A) Diretor(a) de Turma", nomeOrgao, DirectorT, observacoes, (New EnsinoBasico.TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(idTurma))

        Dim items As New List(Of Relatorios.Alunos.FCT03.Formula.Linha)
        ' Same rule as the FCT01 builder: one row per enrollment, in NumeroOrdemTurma order, even
        ' when no Fct record is found.
        For Each matr As DALENSINOBASICO.Matricula In matriculas.OrderBy(Function(x) x.NumeroOrdemTurma)
            Dim idAluno As Int32 = matr.Fk_Aluno
            Dim hab = habilitacoes.Find(Function(x) x.Fk_Aluno = idAluno)
            Dim fct_ = If(hab Is Nothing, Nothing, fct.Find(Function(x) x.Fk_HabilitacoesSecundario = hab.Pk_HabilitacoesSecundario))

            Dim it As New Relatorios.Alunos.FCT03.Formula.Linha()
            it.NumAluno = matr.NumeroOrdemTurma.ToString()
            ' Throws KeyNotFoundException if the name lookup returned no entry for this student
            ' ID.
            it.Nome = StudentsNomes(idAluno)

            If Not fct_ Is Nothing Then
                ' FK_Ano 14, 15 and 16 select the fields suffixed 10, 11 and 12, now including
                ' HorasNN, CENN and CINN. Any other FK_Ano leaves all six value columns unset.
                If dto.FK_Ano = 14 Then
                    it.Valores = fct_.FCT10.ToString()
                    it.Entidade = fct_.Entidade10
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT10))
                    it.NH = fct_.Horas10.ToString()
                    it.CE = fct_.CE10.ToString()
                    it.CI = fct_.CI10.ToString()

                ElseIf dto.FK_Ano = 15 Then
                    it.Valores = fct_.FCT11.ToString()
                    it.Entidade = fct_.Entidade11
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT11))
                    it.NH = fct_.Horas11.ToString()
                    it.CE = fct_.CE11.ToString()
                    it.CI = fct_.CI11.ToString()

                ElseIf dto.FK_Ano = 16 Then
                    it.Valores = fct_.FCT12.ToString()
                    it.Entidade = fct_.Entidade12
                    it.Extenso = (New GLOBAL_.UtilService).PorExtenso2(CInt(fct_.FCT12))
                    it.NH = fct_.Horas12.ToString()
                    it.CE = fct_.CE12.ToString()
                    it.CI = fct_.CI12.ToString()

                End If
            End If

            items.Add(it)
        Next

        obj.AddRows(items)
        obj.SetToReport()
        Return obj

    End Function

#End Region

End Class
End Namespace
