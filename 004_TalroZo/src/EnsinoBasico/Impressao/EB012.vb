' Builds the EB012 student report data and exports it through the report class Relatorio to bytes
' in the requested content type. Print and PrintSeTemRegistos both run GetDadosFinais, which calls
' GetDadosAluno once per student, and then Exportar. GetDadosAluno loads identity data with
' GetStudentData and, for each teaching level, asks GetDadosAlunoNivelEnsinoEmTabelasCom4Colunas
' for a table with eight year slots, which SplitDataSource cuts into blocks of four slots. Each
' non-empty block becomes one Formula, and first-cycle blocks also get absence totals. The legend
' list is shared by reference across all levels, and the enrolment keys gathered from every table
' feed the transfer and observation lookups at the end.
Imports Relatorios.Alunos.EB012
Imports Telerik.Reporting
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Namespace EnsinoBasico.Impressao
Public Class EB012
    ''' <summary>
    ''' Options for one print run, read by every step from student lookup to export.
    ''' </summary>
    Public Class Input
        Property IdRelatorio As String
        Property ContentType As DownloadContentType
        Property Landscape As Boolean = False
        Property AnoLetivo As Integer
        Property Periodo As Integer
        Property IsAzores As Boolean
        Property TipoChefeServicosAdministrativos As String
        Property IdsAlunos As List(Of Integer)
        Property PriCicloSeparado As Boolean
        ''' <summary>
        ''' When False, first-cycle blocks take the absence day totals from FaltasServiceNovoLayout
        ''' instead of per-discipline absences, and the first-cycle sub-report receives True.
        ''' </summary>
        Property PriCicloPDAsPorDisciplina As Boolean
        ''' <summary>
        ''' When this list is empty, GetDadosAluno uses NiveisEnsinoPossiveis instead.
        ''' </summary>
        Property NiveisEnsino As List(Of NivelEnsino)
        Property ComAcoesDisciplinares As Boolean
        ''' <summary>
        ''' Makes PrintSeTemRegistos return Nothing when there are no rows, and is passed negated to
        ''' the table fill service.
        ''' </summary>
        Property EsconderRegistosVazios As Boolean
        Property TodasDisciplinasDoAluno As Boolean
        Property NiveisEnsinoPossiveis As List(Of NivelEnsino)
    End Class

    ''' <summary>
    ''' Exports even when no student produced any row.
    ''' </summary>
    Public Function Print(idsAlunos As List(Of Integer), conf As Input, textocoordenadorescola As String) As Byte()
        Return Exportar(GetDadosFinais(idsAlunos, conf), conf, textocoordenadorescola)
    End Function

    Public Function PrintSeTemRegistos(idsAlunos As List(Of Integer), conf As Input, textocoordenadorescola As String) As Byte()
        Dim dadosFinais = GetDadosFinais(idsAlunos, conf)
        ' Returns Nothing only when the flag is set and the list is empty; with the flag off, an
        ' empty list is still exported.
        If conf.EsconderRegistosVazios AndAlso Not dadosFinais.Any() Then Return Nothing

        Return Exportar(dadosFinais, conf, textocoordenadorescola)
    End Function

    ''' <summary>
    ''' Concatenates each student's formulas in the order of idsAlunos; a student with no rows adds
    ''' nothing.
    ''' </summary>
    Private Function GetDadosFinais(idsAlunos As List(Of Integer), conf As Input) As List(Of Relatorios.Alunos.EB012.Formula)
        Dim dadosFinais = New List(Of Relatorios.Alunos.EB012.Formula)
        For Each idAluno In idsAlunos
            dadosFinais.AddRange(GetDadosAluno(idAluno, conf))
        Next
        Return dadosFinais
    End Function

    Private Function Exportar(dadosFinais As List(Of Relatorios.Alunos.EB012.Formula), conf As Input, textocoordenadorescola As String) As Byte()
        Dim rep = New Relatorios.Alunos.EB012.Relatorio(conf.TipoChefeServicosAdministrativos, conf.Landscape, conf.IdRelatorio, textocoordenadorescola)
        rep.SetToReport(dadosFinais)
        Return rep.Export(conf.ContentType)
    End Function

    ''' <summary>
    ''' Returns one Formula per non-empty block across all levels, each pointing at the same
    ''' dadosAluno, or a single assessment-only Formula when no block had rows but the first-cycle
    ''' sub-report did.
    ''' </summary>
    Private Function GetDadosAluno(idAluno As Integer, conf As Input) As List(Of Relatorios.Alunos.EB012.Formula)

        Dim legenda As New List(Of String)
        Dim awnsers = New List(Of Relatorios.Alunos.EB012.Formula)()

        Dim dadosAluno = GetStudentData(idAluno)

        Dim avaliacoes = New List(Of Relatorios.Alunos.EB012.Formula.Avaliacao)
        Dim pksMatricula = New List(Of Integer)

        ' The separate first-cycle sub-report is loaded once per student, and its enrolment keys
        ' join the ones used for transfer and observations.
        If conf.PriCicloSeparado Then
            Dim _part = New ImpressoesService
            Dim dtSubRelatorio = _part.ImprimeSubRelatorioEB012(idAluno, conf.Periodo, conf.AnoLetivo, Not conf.PriCicloPDAsPorDisciplina)
            avaliacoes = dtSubRelatorio.ToTypedList(Of Relatorios.Alunos.EB012.Formula.Avaliacao)()
            pksMatricula.AddRange(GetPKsMatricula(dtSubRelatorio))
        End If

        Dim niveisEnsino = If(Not conf.NiveisEnsino.Any(), conf.NiveisEnsinoPossiveis, conf.NiveisEnsino)

        ' Numbers the blocks across all levels of this student starting at 1, so only the first
        ' block carries the sub-report assessments. Example: one level with two blocks and another
        ' with one gives groups "1", "2", "3", and only "1" has Avaliacoes.
        Dim groupAvaliacoes = 1
        For Each level In niveisEnsino

            ' True only for the first cycle when disciplines are not used; such blocks skip
            ' per-discipline absences (the last argument is False) and get day totals further
            ' down.
            Dim conteudo4pcolunas As Boolean = level = NivelEnsino.PriCiclo AndAlso Not conf.PriCicloPDAsPorDisciplina

            Dim Ds = GetDadosAlunoNivelEnsinoEmTabelasCom4Colunas(idAluno, level, conf, legenda, Not conteudo4pcolunas)
            For Each dt As DataTable In Ds.Tables
                ' Empty blocks make no Formula and do not advance the group number.
                If Not dt.HasRows() Then Continue For

                Dim pksMatr = GetPKsMatricula(dt)
                pksMatricula.AddRange(pksMatr)

                Dim awnser = New Relatorios.Alunos.EB012.Formula
                awnser.Aluno = dadosAluno
                If groupAvaliacoes = 1 Then awnser.Avaliacoes = avaliacoes
                awnser.GrupoAvaliacoes = groupAvaliacoes.ToString

                Dim avaliacoesAnuais As List(Of Relatorios.Alunos.EB012.Formula.AvaliacaoAnual) = dt.ToTypedList(Of Relatorios.Alunos.EB012.Formula.AvaliacaoAnual)()
                awnser.AvaliacoesAnuais = avaliacoesAnuais
                ' The final results are read from the first row only.
                Dim dr = dt.Rows(0)
                awnser.ResultadoFinal1 = dr.Try("ResultadoFinal1")
                awnser.ResultadoFinal2 = dr.Try("ResultadoFinal2")
                awnser.ResultadoFinal3 = dr.Try("ResultadoFinal3")
                awnser.ResultadoFinal4 = dr.Try("ResultadoFinal4")

                If conteudo4pcolunas Then

                    ' Totals come back keyed by enrolment key, for the keys found in this block.
                    Dim totais = New FaltasServiceNovoLayout().DaTotaisFaltasDiasFJFI(pksMatr)

                    ' Slot n reads PK_Matricula n from the first row; a key with no entry in
                    ' totais yields zero totals, so "0" is shown.
                    Dim totalMatricula = GetTotaisFaltasMatriculaFromRow(1, dr, totais)
                    awnser.TotalFaltas1 = totalMatricula.Total.ToString()
                    awnser.Injustificadas1 = totalMatricula.FI.ToString()

                    Dim totalMatricula2 = GetTotaisFaltasMatriculaFromRow(2, dr, totais)
                    awnser.TotalFaltas2 = totalMatricula2.Total.ToString()
                    awnser.Injustificadas2 = totalMatricula2.FI.ToString()

                    Dim totalMatricula3 = GetTotaisFaltasMatriculaFromRow(3, dr, totais)
                    awnser.TotalFaltas3 = totalMatricula3.Total.ToString()
                    awnser.Injustificadas3 = totalMatricula3.FI.ToString()

                    Dim totalMatricula4 = GetTotaisFaltasMatriculaFromRow(4, dr, totais)
                    awnser.TotalFaltas4 = totalMatricula4.Total.ToString()
                    awnser.Injustificadas4 = totalMatricula4.FI.ToString()

                    awnser.TemFaltasDias = True
                End If

                awnsers.Add(awnser)
                groupAvaliacoes += 1

            Next
        Next

        ' Keeps a student whose only data is the sub-report. This Formula has no GrupoAvaliacoes
        ' set.
        If Not awnsers.Any() AndAlso avaliacoes.Any() Then
            Dim awnser = New Relatorios.Alunos.EB012.Formula
            awnser.Aluno = dadosAluno
            awnser.Avaliacoes = avaliacoes

            awnsers.Add(awnser)
        End If

        ' Set after the loop so that the legend entries and keys from every level are included;
        ' repeated legend entries appear once.
        dadosAluno.Legenda = String.Join("; ", legenda.Distinct())
        dadosAluno.Transferencia = GetUltimaTransferencia(pksMatricula)
        dadosAluno.Observacoes = GetObservacoesMatriculas(pksMatricula, conf.ComAcoesDisciplinares)

        Return awnsers
    End Function

    ''' <summary>
    ''' Joins the enrolment observations with the CEF course text. When asked, it appends the
    ''' disciplinary actions as "Ação Discp: date (reason)" items separated by commas. A line break
    ''' goes before them only if the existing text is not blank.
    ''' </summary>
    Private Function GetObservacoesMatriculas(pksMatricula As List(Of Integer), comAcoesDisciplinares As Boolean) As String
        Dim serviceTextoDownload As New MatriculasNovoLayoutService()
        Dim observacoes = serviceTextoDownload.DaObservacoesMatricula(pksMatricula) & New MatriculaService().Get_CursosCEFAluno(pksMatricula)
        If comAcoesDisciplinares Then
            Dim _GLOBAL As New TalroZo.GLOBAL_.AccoesDisciplinaresService()
            Dim acoes = _GLOBAL.GetRegistosDisciplinares_Matriculas(pksMatricula, AppItem.Matriculas)
            If acoes.Any() Then
                Dim obs = String.Join(", ", acoes.Select(Function(x) "Ação Discp: {0} ({1})".FormatWith(x.DataOcorrencia.To_ddmmyyyy_ZeroPadded(), x.DescricaoMotivo)))
                observacoes &= If(String.IsNullOrWhiteSpace(Trim(observacoes)), String.Empty, Environment.NewLine) & obs
            End If
        End If
        Return observacoes
    End Function

    ''' <summary>
    ''' Looks up the schools before and after the transfer for the last enrolment key in the list;
    ''' an empty first entry means no transfer and gives an empty string.
    ''' </summary>
    Private Function GetUltimaTransferencia(pksMatricula As List(Of Integer)) As String
        Dim serviceTextoDownload As New MatriculasNovoLayoutService()
        Dim log = serviceTextoDownload.DaEscolaAntesEDepoisDaTransferencia(serviceTextoDownload.GetLastIdMatriculaFromList(pksMatricula))
        If log(0) <> "" Then
            Return "Transferido da " + log(0) + " para " + log(1)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Picks column PK_Matricula1 to PK_Matricula4 by index, with 0 when the value is missing, and
    ''' falls back to a zero record for keys absent from the dictionary.
    ''' </summary>
    Private Function GetTotaisFaltasMatriculaFromRow(index As Integer, row As DataRow, faltasPorMatricula As Dictionary(Of Integer, FaltasServiceNovoLayout.TotaisFaltasFIFJMatricula)) As FaltasServiceNovoLayout.TotaisFaltasFIFJMatricula
        Dim PKMatricula = row.Try("PK_Matricula" & index.ToString(), 0)
        If faltasPorMatricula.ContainsKey(PKMatricula) Then
            Return faltasPorMatricula(PKMatricula)
        Else
            Return New FaltasServiceNovoLayout.TotaisFaltasFIFJMatricula(PKMatricula, 0, 0)
        End If
    End Function

    ''' <summary>
    ''' Fills an eight-slot table for every school year of the level. Slots 1-4 are always returned
    ''' as the first table. Slots 5-8 are added as a second table only when the first row's Turma1
    ''' is still non-empty after ReplaceMany with the dash and space arguments.
    ''' </summary>
    Private Function GetDadosAlunoNivelEnsinoEmTabelasCom4Colunas(idAluno As Integer, level As NivelEnsino, conf As Input, ByRef legenda As List(Of String), preencheFaltasDisciplina As Boolean) As DataSet
        Dim data As DataTable = BuildDefaultDataSource()
        Dim utilService = New UtilService
        Dim curriculosServiceNovoLayout As CurriculosServiceNovoLayout = New CurriculosServiceNovoLayout
        Dim serviceEB015 = New ImpressoesService
        Dim pksNiveisEnsino As Integer() = utilService.GetPKsNiveisEnsino(level)
        ' Collects the school-year keys of every level key that GetPKsNiveisEnsino returns for
        ' this level.
        Dim listaAnos = pksNiveisEnsino.SelectMany(Function(pk) curriculosServiceNovoLayout.DaListaAnosNivelEnsino(pk, 0)).Select(Function(x) x.PK_NomeAnoEscolar).ToList()
        data = serviceEB015.PreencheTabelasImpressaoRegistoBiografico_EB015(data, idAluno, listaAnos, legenda, conf.IsAzores, conf.AnoLetivo, conf.Periodo, Not conf.EsconderRegistosVazios, conf.TodasDisciplinasDoAluno, preencheFaltasDisciplina)
        Dim resultado As DataSet = New DataSet()
        Dim dtWithTreeColumns = SplitDataSource(data, 1, 4)
        ' Gives each block its own GUID in the ID column, so the two blocks of one level stay
        ' distinct.
        dtWithTreeColumns.SetValue("ID", Guid.NewGuid().ToString)
        resultado.Tables.Add(dtWithTreeColumns)
        Dim dtWithAnoseguinte = SplitDataSource(data, 5, 8)
        If dtWithAnoseguinte.HasRows AndAlso dtWithAnoseguinte.Rows(0).Try(Of String)("Turma1", "").ReplaceMany("", "-", " ") <> "" Then
            dtWithAnoseguinte.SetValue("ID", Guid.NewGuid().ToString)
            resultado.Tables.Add(dtWithAnoseguinte)
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Copies each source row into the four-slot structure. Only columns whose name ends in a digit
    ''' from startPart to endPart are copied, so Disciplina goes in through Rows.Add and ID is
    ''' skipped.
    ''' </summary>
    Private Function SplitDataSource(ds As DataTable, startPart As Integer, endPart As Integer) As DataTable
        Dim dsSplitted = BuildFinalDataSourceStructure()
        For Each dr As DataRow In ds.Rows
            Dim disciplina = dr.Try(Of String)("Disciplina", "")
            dsSplitted.Rows.Add(disciplina)
            For Each dc As DataColumn In ds.Columns
                Dim lastChar As String = dc.ColumnName.Last()
                If Not IsNumeric(lastChar) Then Continue For
                For col = startPart To endPart
                    If CInt(lastChar) = col Then
                        Dim targetname = dc.ColumnName
                        ' Slots 5-8 are renumbered to 1-4, for example "Turma6" to "Turma2".
                        ' Replace swaps every occurrence of the digit, which is correct only
                        ' because the base names contain no digits.
                        If col > 4 Then targetname = Replace(targetname, lastChar, CStr(col - 4))
                        dsSplitted.GetLastRow()(targetname) = dr(dc.ColumnName)
                    End If
                Next
            Next
        Next
        Return dsSplitted
    End Function

    ''' <summary>
    ''' Removes the slot 5-8 columns from a fresh default table while enumerating a separate
    ''' template. This avoids changing the collection that is being looped over.
    ''' </summary>
    Private Function BuildFinalDataSourceStructure() As DataTable
        Dim result = BuildDefaultDataSource()
        Using template = BuildDefaultDataSource()
            For col2rem = 5 To 8
                For Each dc As DataColumn In template.Columns
                    Dim lastChar As String = dc.ColumnName.Last()
                    If Not IsNumeric(lastChar) Then Continue For
                    If CInt(lastChar) = col2rem Then
                        result.Columns.Remove(dc.ColumnName)
                    End If
                Next
            Next
        End Using
        result.AcceptChanges()
        Return result
    End Function

    ''' <summary>
    ''' Holds Disciplina, eight slots of fourteen columns each suffixed 1 to 8, and ID: 114 columns
    ''' in all. The two key columns are integers and the rest are strings. The single-digit suffix
    ''' is what SplitDataSource and BuildFinalDataSourceStructure rely on.
    ''' </summary>
    Private Function BuildDefaultDataSource() As DataTable
        Dim data As DataTable = New DataTable
        data.Columns.Add("Disciplina", GetType(String))
        For i = 1 To 8
            data.Columns.Add("AnoEscolar" & i, GetType(String))
            data.Columns.Add("Ano" & i, GetType(String))
            data.Columns.Add("Turma" & i, GetType(String))
            data.Columns.Add("NumeroOrdem" & i, GetType(String))
            data.Columns.Add("PrimeiroPeriodo" & i, GetType(String))
            data.Columns.Add("SegundoPeriodo" & i, GetType(String))
            data.Columns.Add("TerceiroPeriodo" & i, GetType(String))
            data.Columns.Add("CE" & i, GetType(String))
            data.Columns.Add("CI" & i, GetType(String))
            data.Columns.Add("FT" & i, GetType(String))
            data.Columns.Add("FI" & i, GetType(String))
            data.Columns.Add("ResultadoFinal" & i, GetType(String))
            data.Columns.Add("PK_Matricula" & i, GetType(Integer))
            data.Columns.Add("PK_Ano" & i, GetType(Integer))

        Next
        data.Columns.Add("ID", GetType(String))

        data.AcceptChanges()
        Return data
    End Function

    ''' <summary>
    ''' Fills the report's identity block. The document shown is OutroDocIdent if present, then Bi,
    ''' Cedula and Passaporte, with type abbreviations read from rows 1, 2 and 3 of the
    ''' identification types.
    ''' </summary>
    Private Function GetStudentData(pkAluno As Integer) As Relatorios.Alunos.EB012.Formula.DadosAluno
        Dim reportData As Relatorios.Alunos.EB012.Formula.DadosAluno = New Relatorios.Alunos.EB012.Formula.DadosAluno()
        Dim ident = New InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim _GLOBAL As New ImpressoesService()

        Dim NasStr As String = ""
        Dim NumDoc As String = ""
        Dim TipoDoc As String = ""

        If ident.NascimentoHasValue Then
            NasStr = ident.Nascimento.To_ddmmyyyy_ZeroPadded()
        End If

        Dim utlSvc As New TalroZo.GLOBAL_.UtilService
        Dim TiposIdent = utlSvc.DaTipoIdentificacao(False)

        If ident.OutroDocIdent IsNot DBNull.Value Then
            ' A missing type (0) on another document is treated as type 1.
            If ident.Id_TipoDocIdent = 0 Then ident.Id_TipoDocIdent = 1
            NumDoc = ident.OutroDocIdent
            TipoDoc = TiposIdent.Select("PKTipoIdent = " & ident.Id_TipoDocIdent)(0).Try("Abrev")
        ElseIf ident.BiHasValue Then
            NumDoc = ident.Bi
            TipoDoc = TiposIdent.Select("PKTipoIdent = 1")(0).Try("Abrev")
        ElseIf ident.Cedula IsNot DBNull.Value Then
            NumDoc = ident.Cedula
            TipoDoc = TiposIdent.Select("PKTipoIdent = 2")(0).Try("Abrev")
        ElseIf ident.Passaporte IsNot DBNull.Value Then
            NumDoc = ident.Passaporte
            TipoDoc = TiposIdent.Select("PKTipoIdent = 3")(0).Try("Abrev")
        End If

        Dim paisNaturalidade = New InovarDal.DALMISI.Nacionalidade_Misi(ident.Id_NaturalidadePais)
        Dim naturalidade As String = paisNaturalidade.Nacionalidade

        reportData.FotografiaAluno = _GLOBAL.DaFotoAluno(pkAluno).ToImage()

        Dim dto = New AlunoService().Get_DadosMoradaNaturalidade(pkAluno)
        reportData.NomeAluno = ident.Nome
        reportData.NumProcesso = ident.NumeroProcesso.ToString
        reportData.NumDocID = NumDoc
        reportData.TipoDocID = TipoDoc
        reportData.DataNascimento = NasStr
        reportData.NomePai = ident.Pai
        reportData.NomeMae = ident.Mae
        reportData.Naturalidade = naturalidade
        reportData.Concelho = dto.Naturalidade.Concelho
        reportData.Freguesia = dto.Naturalidade.Freguesia

        Return reportData
    End Function

    ''' <summary>
    ''' Adds the distinct values of each column whose name contains PK_Matricula, so a key can
    ''' repeat across columns. Example: PK_Matricula1 {10} and PK_Matricula2 {10, 11} give 10, 10,
    ''' 11.
    ''' </summary>
    Private Function GetPKsMatricula(dt As DataTable) As List(Of Integer)
        Dim result As List(Of Integer) = New List(Of Integer)
        If Not dt.HasRows() Then Return result
        For Each dc As DataColumn In dt.Columns
            If dc.ColumnName.Contains("PK_Matricula") Then
                result.AddRange(dt.Distinct(dc.ColumnName))
            End If
        Next
        Return result
    End Function

End Class
End Namespace
