' Imports kit loan records from the first sheet of an Excel stream, and builds a template sheet
' for filling them in. Import reads the sheet into a DataTable and checks that every column from
' GetColumns is present. It then validates the rows one at a time and saves each accepted row
' through EmprestimoRecursosService. Each rejected row adds one line to an error buffer, and the
' number of those lines decides the summary message. GetColumns feeds both the column check and
' GetTemplate, so the template carries the columns the import demands.
Imports ManageExcel, PrettyXLSX = ManageExcel.PretyXLS2007

Imports InovarDal.IdentOrmModel

Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Imports TalroZo.EnsinoBasico

Namespace EmprestimosRecursos
    Public Class KitEscolaDigitalImportService
        Const ERRO_Format As String = "{0} - {1}."
        Const ERRO_EstadoInvalido As String = "Estado inválido"
        Const ERRO_AlunoNaoEncontrado As String = "Aluno não encontrado"
        Const ERRO_AlunoTemRegisto As String = "Aluno já tem registo"
        Const ERRO_DataRececaoInvalida As String = "Data de receção inválida"


        Public Shared Function [Import](ByVal excelFile As IO.Stream, ByVal user As String, ByVal ip As String) As ValidationResult

            ' This value is passed as the author of every saved record, which marks the record as
            ' imported.
            Dim importBy = user + " (importacao)"

            Dim erros As New Text.StringBuilder

            Dim dt As DataTable
            Try
                ' Every read failure, whatever its cause, becomes the same message, and the
                ' exception detail is dropped.
                dt = excelFile.ExportFirstSheetToDataTable(True)
            Catch ex As Exception
                Return ValidationResult.NotValidResult("Não foi possível ler o ficheiro Excel. Confirme que é um ficheiro válido.")
            End Try

            Dim fileCols = GetColumns().Select(Function(x) x.ColumnName)
            Dim dtCols = dt.Columns.Cast(Of DataColumn).Select(Function(x) x.ColumnName)

            ' Only columns missing from the sheet fail the import; extra columns are ignored.
            ' Except uses the default string comparer, so the case of column names matters here.
            Dim missingCols = fileCols.Except(dtCols).ToList

            If missingCols.Any Then
                Dim msgCols = "O ficheiro não contém as seguintes colunas: " + String.Join(";", missingCols)
                Return ValidationResult.NotValidResult(msgCols)
            End If

            dt.UnNullify()


            ' Rows are checked in a fixed order: student, state, reception date, then existing
            ' record. Each failing check logs exactly one line and skips the row, and the summary
            ' count below relies on that.
            For Each r As DataRow In dt.Rows

                Dim strProcesso = r.Try("Processo")
                Dim strNif = r.Try("Nif")

                Dim processo = UtilService.CInteger(strProcesso)
                Dim nif = UtilService.CInteger(strNif)

                Dim estado = r.Try("Estado").ToUpper
                Dim dataRececao = TryGetDate(r("Data receção"))
                Dim dataDevolucao = TryGetDate(r("Data devolução"))

                Dim idAluno As Integer = 0
                Dim cabecalho = ""
                ' Processo wins over NIF when both are positive. With neither, idAluno stays 0 and
                ' the header is empty, so the error line starts with " - ".
                If processo > 0 Then
                    idAluno = New AlunoService().DaIDPeloProcesso(processo)
                    cabecalho = "N.º de processo: " & processo
                ElseIf nif > 0 Then
                    idAluno = New AlunoService().DaIDAlunoSeNIFAlunoJaExiste(CStr(nif))
                    cabecalho = "NIF: " & nif
                End If

                If idAluno = 0 Then

                    erros.AppendFormat(ERRO_Format, cabecalho, ERRO_AlunoNaoEncontrado).AppendLine()
                    Continue For
                End If

                If Not estado.IsIn({"S", "N", "P"}) Then
                    erros.AppendFormat(ERRO_Format, cabecalho, ERRO_EstadoInvalido).AppendLine()
                    Continue For
                End If

                ' Each of the three allowed letters sets its own id below, so this default value
                ' is never the one saved.
                Dim idEstado = 3


                If estado = "S" Then
                    idEstado = 2
                    If Not dataRececao.HasValue Then
                        erros.AppendFormat(ERRO_Format, cabecalho, ERRO_DataRececaoInvalida).AppendLine()
                        Continue For
                    End If
                ElseIf estado = "P" Then
                    idEstado = 1
                    If Not dataRececao.HasValue Then
                        erros.AppendFormat(ERRO_Format, cabecalho, ERRO_DataRececaoInvalida).AppendLine()
                        Continue For
                    End If
                    dataDevolucao = Nothing
                ElseIf estado = "N" Then
                    idEstado = 3
                    dataRececao = Nothing
                    dataDevolucao = Nothing
                End If

                ' This check runs after the other rules, so a row with both a bad state and an
                ' existing record reports only the state error.
                If EmprestimoRecursosService.TemRegistoKitEscolaDigital(idAluno) Then
                    erros.AppendFormat(ERRO_Format, cabecalho, ERRO_AlunoTemRegisto).AppendLine()
                    Continue For
                End If

                Dim DtoER As New DTOEmprestimoRecurso(0, idAluno, Nothing, Iniciativa.EscolaDigitalKit, idEstado, dataRececao, dataDevolucao, Nothing)
                ' Each row is saved as soon as it passes, so accepted rows stay saved even when
                ' the import returns a not-valid result.
                EmprestimoRecursosService.SaveRegistoKitEscolaDigital(DtoER, 0, importBy, ip, False)

            Next

            If erros.Length > 0 Then
                Dim msgInicio = ""
                ' Compares error lines with data rows. With 3 rows and 3 error lines nothing was
                ' saved. With 3 rows and 2 lines, one row was saved and the message lists the two
                ' rejected rows.
                If erros.ToString().Split({System.Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length = dt.Rows.Count Then
                    msgInicio = "Nenhum registo foi importado: "

                Else
                    msgInicio = "Não foram importados os seguintes registos: "
                End If

                Return ValidationResult.NotValidResult(msgInicio + System.Environment.NewLine + System.Environment.NewLine + erros.ToString())
            End If

            Return ValidationResult.ValidResult()
        End Function

        Private Shared Function TryGetDate(ByVal value As Object) As Date?

            ' Empty and DBNull cells yield no date instead of reaching the parser.
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return Nothing
            End If

            Return GLOBAL_.UtilService.CDateMinhaNullable(value.ToString())
        End Function

        Public Shared Function GetTemplate() As Byte()
            Dim dt = New DataTable
            dt.Columns.AddRange(GetColumns())

            ' There is one sample row per state. Rows given fewer values than there are columns
            ' leave the rest empty, which shows which dates each state needs.
            dt.Rows.Add(9999999, "", "S", "01-01-2021", "01-08-2021")
            dt.Rows.Add("", 222222222, "N")
            dt.Rows.Add(9999997, "", "P", "01-01-2021")

            Using xlsx = New PrettyXLSX
                xlsx.AddShet(dt, 31, 9, "kit", False)

                Return xlsx.AsByteArray
            End Using
        End Function
        Private Shared Function GetColumns() As DataColumn()
            Return {
                New DataColumn("Processo"),
                New DataColumn("NIF"),
                New DataColumn("Estado"),
                New DataColumn("Data receção"),
                New DataColumn("Data devolução")
            }
        End Function

    End Class
End Namespace
