Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007

Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Utils

Imports ManageExcel.Extensions
Imports MilaLia.Reporting

Imports InovarDal
Imports TalroZo.EnsinoBasico.Importacao.QUALATIA.DTO


Namespace EnsinoBasico.Importacao.QUALATIA.Identificacao

  Public Class ImportadorDadosAlunosExcel
    Implements IImportadorDadosAlunos

    Public Const ExcelBasePassword As String = "EXCEL_BASE_PASSWORD_PLACEHOLDER"
    Const __NOMEPAGINA__ As String = "Atualização dados"

    Dim _path As String
    Dim _erro As String
    Dim _aImportar As List(Of RegistoImportacao)

    ''' <summary>
    ''' Inicializa uma nova instância de ficheiro com os dados dos ALUNOS
    ''' </summary>
    ''' <param name="pathFicheiroExcel">Caminho Físico para o ficheiro Excel</param>
    Public Sub New(pathFicheiroExcel As String)
      _path = pathFicheiroExcel
      _erro = ""
      _aImportar = New List(Of RegistoImportacao)
    End Sub

    ''' <summary>
    ''' Carrega em memória do dados do ficheiro Excel
    ''' </summary>
    ''' <param name="actualizarPor">Actualizar por ID do Processo ou nome = nome civil, Data de Nascimento</param>
    Public Sub CarregaDados(actualizarPor As ActualizacaoPor) Implements IImportadorDadosAlunos.CarregaDados
      ' State is reset on each load, so calling it again never accumulates rows or a stale error.
      _aImportar = New List(Of RegistoImportacao)()
      _erro = ""

      Try
        Using fileStream = IO.File.OpenRead(_path)

          Dim res = ReadExcel(fileStream, actualizarPor)
          If Not res.IsValid Then
            _erro = res.Message
            Return
          End If
          _aImportar = res.ResultObject
        End Using

      Catch ex As Exception
        ' Any failure, including a missing file, is reported as a file that is not Excel.
        _erro = "O ficheiro escolhido não é um ficheiro Excel (XLS, XLSX)!"
      End Try

    End Sub

    Public Function ReadExcel(stream As IO.Stream, actualizarPor As ActualizacaoPor) As ValidationResult(Of List(Of RegistoImportacao))
      Dim aImportar As New List(Of RegistoImportacao)()
      Try
        ' Reading starts from position 0, so the stream must be seekable. A failure here is
        ' reported as a file that is not Excel.
        stream.Position = 0
        Dim dts = stream.ExportToDataTables(firstRowHasHeaders:=False)

        ' sé importa do separador com o nome __NOMEPAGINA__
        ' senão importa da primeira página
        Dim dt = dts.FirstOrDefault(Function(x) x.TableName.Equals(__NOMEPAGINA__, StringComparison.OrdinalIgnoreCase))
        If (dt Is Nothing) Then dt = dts.FirstOrDefault() ' primeiro separador
        If (dt Is Nothing) Then ' primeiro separador nem nenhuma separador
          Return ValidationResult(Of List(Of RegistoImportacao)).NotValidResult("Não existem dados a importar", aImportar)
        End If

        Dim dcols = Aluno.DaListaColunas(False)
        ' Only columns up to the highest OrdemColuna are checked for emptiness. For example, with
        ' 40 sheet columns and a highest OrdemColuna of 29, columns 0 to 29 are checked; a
        ' narrower sheet checks only the columns it has.
        Dim ncols = Math.Min(dt.Columns.Count, dcols.Max(Function(x) x.OrdemColuna) + 1) ' Só uma parte das colunas (as colunas vazias no final da tabela não são incluidas)
        Dim nl As Integer = 0 ' row number
        For Each row As DataRow In dt.Rows
          ' nl counts every sheet row, including empty and header rows, so reported row numbers
          ' match the spreadsheet.
          nl += 1
          Dim ri As New RegistoImportacao(nl, Nothing)

          ' 1o verifica se a linha não está vazia
          Dim isEmpty As Boolean = True
          For c As Integer = 0 To ncols - 1
            Dim str As String = row.[Try](c, "")
            If (Not String.IsNullOrWhiteSpace(str)) Then
              isEmpty = False
              Exit For
            End If
          Next

          If (isEmpty) Then
            ri.Estado = Status.NaoImportado
            ri.Erro = "Linha ignorada: linha vazia"

          ElseIf row.[Try](0, "") = dcols(0).Coluna Then ' 2.a verifica se é a linha de cabeçalho de colunas
            ri.Estado = Status.NaoImportado
            ri.Erro = "Linha ignorada: linha de cabeçalhos"

          ElseIf actualizarPor.IsIn(ActualizacaoPor.Arquivo, ActualizacaoPor.Processo) AndAlso Not IsNumeric(row.[Try](dcols.FirstOrDefault(Function(x) x.Coluna = "Nº de Processo").OrdemColuna, "")) Then 'verifica o número de processo
            ri.Estado = Status.Erro
            ri.Erro = "Número de processo inválido"

          Else

            Try

              ' Cria o aluno a partir dos dados da linha
              Dim ls As New List(Of String)
              ' This reads every position up to the highest OrdemColuna. If the sheet is narrower,
              ' row(i) throws and the row is recorded as an error with the exception text.
              For i = 0 To dcols.Select(Function(x) x.OrdemColuna).Max()
                Dim typ = row(i).GetType()
                ' Dates become dd/mm/yyyy hh:mm:ss text so CriaAlunoAPartirDaLinha always receives
                ' strings. An unset date becomes "".
                If typ Is GetType(Date) OrElse typ Is GetType(Date?) Then
                  Dim d = row.[Try](Of Date)(i, Nothing)
                  ls.Add(If(d = Nothing, "", d.To_ddmmyyyyhhmmss))
                Else
                  ls.Add(row.[Try](i, ""))
                End If
              Next
              Dim alunoLinha = Aluno.CriaAlunoAPartirDaLinha(ls.ToArray())
              ri.Dados = alunoLinha

            Catch ex As Exception
              ri.Estado = Status.Erro
              ri.Erro = ex.ToString()

            End Try
          End If

          ' só adiciona à lista de registos a importar aqueles que não são para ignorar
          If (ri.Estado <> Status.NaoImportado) Then
            aImportar.Add(ri)
          End If

        Next

        Return ValidationResult(Of List(Of RegistoImportacao)).ValidResult(aImportar)

      Catch ex As Exception
        ' Any failure while reading returns not-valid along with the rows gathered so far.
        Return ValidationResult(Of List(Of RegistoImportacao)).NotValidResult("O ficheiro escolhido não é um ficheiro Excel (XLS, XLSX)!", aImportar)
      End Try
    End Function

    Public Sub CarregaDados(pw As String, p As String, actualizarPor As ActualizacaoPor) Implements IImportadorDadosAlunos.CarregaDados

      _aImportar = New List(Of RegistoImportacao)()
      _erro = ""

      Try
        ' The zip password is ExcelBasePassword followed by the user's part, in that order. Only
        ' the first entry of the archive is read as the workbook.
        Using s = Zip.DeCompressFirstEntry(_path, p, ExcelBasePassword & pw)
          Dim res = ReadExcel(s, actualizarPor)
          If Not res.IsValid Then
            _erro = res.Message
            Return
          End If
          _aImportar = res.ResultObject
        End Using

      Catch ex As Exception
        ' A wrong password and an unreadable file land here alike, so the message names both
        ' causes.
        _erro = "A senha ou o ficheiro escolhido não é valido!"
        Return
      End Try

      Using s = Zip.DeCompressFirstEntry(_path, p, ExcelBasePassword & pw)
        Dim lst = ReadExcel(s, actualizarPor).ResultObject
      End Using

    End Sub

    Public Function GetErrosCarregamento() As String Implements IImportadorDadosAlunos.GetErrosCarregamento
      ' A file-level error takes precedence; row errors are listed only when the whole file
      ' loaded.
      If Not String.IsNullOrWhiteSpace(_erro) Then
        Return "Não foi possível carregar os dados do ficheiro: " & _erro
      Else
        Dim e As String = GetErrosRegistosImportados(_aImportar, False)
        If Not String.IsNullOrWhiteSpace(e) Then
          Return "Ocorreu um erro ao carregar as seguintes linhas:" & Environment.NewLine & Environment.NewLine & e
        Else
          Return ""
        End If
      End If
    End Function

    ''' <summary>
    ''' Passing comDescricao False omits the heading, so a caller can add its own.
    ''' </summary>
    Public Function GetErrosRegistosImportados(registos As IEnumerable(Of RegistoImportacao), Optional comDescricao As Boolean = True) As String Implements IImportadorDadosAlunos.GetErrosRegistosImportados
      Dim s As String = ImportacaoService.GetErrosRegistosPrettyPrint(registos)
      If Not String.IsNullOrWhiteSpace(s) AndAlso comDescricao Then
        s = "Ocorreu um erro ao tentar importar as seguintes linhas:" & Environment.NewLine & Environment.NewLine & s
      End If

      Return s
    End Function

    ''' <summary>
    ''' The whole retained list is passed, including records already marked as errors.
    ''' </summary>
    Public Function IniciaImportacao(actualizarPeloCampo As ActualizacaoPor, criarSeNaoExistir As Boolean, AnoLectivo As Integer, UserID As Integer, UserName As String, IP As String) As IEnumerable(Of RegistoImportacao) Implements IImportadorDadosAlunos.IniciaImportacao
      Dim s As New ImportacaoService
      Return s.ImportaRegistos(_aImportar, actualizarPeloCampo, criarSeNaoExistir, AnoLectivo, UserID, UserName, IP)
    End Function

    Public Shared Function GetTemplate(incluirDadosAuxiliares As Boolean) As Byte()
      Using ppt As New PrettyXLSX

        Const __Width As Short = 64

        ' Add dados aluno/encarregado/Escola
        ppt.CreatSingleShet(__NOMEPAGINA__)
        Dim dcols = Aluno.DaListaColunas(False)
        ' Headers follow OrdemColuna order, which matches the positions ReadExcel and the CSV
        ' reader index by.
        ppt.AddRow(
            dcols.OrderBy(Function(col) col.OrdemColuna).Select(Function(col) New PrettyXLSX.Cell(col.Coluna, width:=__Width, HAlign:=HorizontalAlignment.General)).ToArray(), _
            rowIndex:=10, _
            startColumnIndex:=0
        )

        ' Add dados auxiliares: colunas + tipologias de identificação + categorias dos dados + valores para campos de tabelas de apoio
        If (incluirDadosAuxiliares) Then
          ' Only the dictionary values are written, one per row; the keys are dropped.
          Dim f = Function(d As Dictionary(Of Integer, String))
                    Dim dt = New DataTable()
                    dt.Columns.Add("Valores permitidos", GetType(String))
                    dt.AcceptChanges()
                    For Each v As String In d.Values
                      dt.Rows.Add(v.ToString())
                    Next

                    Return dt
                  End Function
          Dim u As New GLOBAL_.UtilService

          'Informação das colunas (posição + categoria)
          Dim dcolsAux As New DataTable()
          dcolsAux.Columns.Add("Número", GetType(Integer))
          dcolsAux.Columns.Add("Categoria", GetType(String))
          dcolsAux.Columns.Add("Coluna", GetType(String))
          dcolsAux.Columns.Add("Observações", GetType(String))
          dcolsAux.AcceptChanges()
          For Each c In Aluno.DaListaColunas(True).OrderBy(Function(x) x.OrdemColuna)
            dcolsAux.Rows.Add(c.OrdemColuna, c.Categoria, c.Coluna, c.Exemplo)
          Next

          ' Tipos de identificação
          Dim dtipoID = u.DaTipoIdentificacao(True)
          ' The key columns are removed so only the readable fields appear in the sheet.
          dtipoID.Columns.Remove("PKTipoIdent")
          dtipoID.Columns.Remove("TipoIdent")
          dtipoID.AcceptChanges()

          ' Tabelas de apoio
          ppt.AddShet(dcolsAux, 23, 31, "Categorias dos dados")
          ppt.AddShet(dtipoID, 23, 31, "Tipos de identificação")
          ppt.AddShet(f(u.Get_Nacionalidade()), 23, 31, "Nacionalidades, Naturalidades")
          ppt.AddShet(f(u.Get_FormacaoAcademica()), 23, 31, "Formações académicas")
          ppt.AddShet(f(u.Get_Profissao()), 23, 31, "Profissões")
          ppt.AddShet(f(u.GetParentescosAsDictionary()), 23, 31, "Parentescos")

          ' Concelho, distritos e freguesias
          Dim q As String =
             "SELECT " & String.Join(", ", {
                                             DALMISI.Distritos_Misi.Columns.Distrito,
                                             DALMISI.Concelhos_Misi.Columns.Concelho,
                                             DALMISI.Freguesias_Misi.Columns.Freguesia
                                         }) &
             " FROM " & DALMISI.Tables.Distritos_Misi &
             " INNER JOIN " & DALMISI.Tables.Concelhos_Misi &
             " ON " & DALMISI.Distritos_Misi.Columns.CodDist & " = LEFT(" & DALMISI.Concelhos_Misi.Columns.CodConc & ", 2)" &
             " INNER JOIN " & DALMISI.Tables.Freguesias_Misi &
             " ON " & DALMISI.Concelhos_Misi.Columns.CodConc & " = LEFT(" & DALMISI.Freguesias_Misi.Columns.CodFreg & ",4)"

          ' The query above joins districts to councils on the first 2 characters of the council
          ' code, and councils to parishes on the first 4 of the parish code. For example, council
          ' code 1106 joins district 11.
          ppt.AddShet(SQL.Q(BdItem.SISO, q, SQL.EmptyParam), 23, 31, "Concelhos, distritos, freguesias")
        End If

        Return ppt.AsByteArray()
      End Using
    End Function

  End Class

  Public Class ImportadorDadosAlunosCSV
    Implements IImportadorDadosAlunos

    Dim _path As String
    Dim _erro As String
    Dim _encoding As Text.Encoding
    Dim _aImportar As List(Of RegistoImportacao)

    ''' <summary>
    ''' Inicializa uma nova instância de ficheiro CSV com os dados dos ALUNOS
    ''' </summary>
    ''' <param name="pathFicheiroCSV">Caminho Físico para o ficheiro CSV</param>
    Public Sub New(pathFicheiroCSV As String, Optional encoding As Text.Encoding = Nothing)
      _path = pathFicheiroCSV
      _erro = ""
      _aImportar = New List(Of RegistoImportacao)
      ' With no encoding given, UTF-8 is used. Auto-detection is off below, so a byte-order mark
      ' does not change it.
      _encoding = If(encoding Is Nothing, Text.Encoding.UTF8, encoding)
    End Sub

    ''' <summary>
    ''' Carrega em memória do dados do ficheiro CSV
    ''' </summary>
    Public Sub CarregaDados(actualizarPor As ActualizacaoPor) Implements IImportadorDadosAlunos.CarregaDados
      _aImportar = New List(Of RegistoImportacao)()
      _erro = ""

      ' Quebra o texto em linhas
      Using sr As New Microsoft.VisualBasic.FileIO.TextFieldParser(_path, _encoding, False) ' sem detectar o encoding automático

        sr.TextFieldType = FileIO.FieldType.Delimited
        ' PeekChars looks at the first 80 characters without consuming them. Any quote or comma
        ' there selects quoted comma-delimited parsing; otherwise it uses plain semicolons.
        Dim all = sr.PeekChars(80) ' ver se é Com Aspas ou sem Aspas
        If all IsNot Nothing AndAlso (all.Contains("""") OrElse all.Contains(",")) Then
          sr.Delimiters = New String() {","}
          sr.HasFieldsEnclosedInQuotes = True
        Else
          sr.Delimiters = New String() {";"}
          sr.HasFieldsEnclosedInQuotes = False
        End If

        ' interpreta o nome das colunas e a ordem (a ordem é guardada no campo "OrdemColuna")
        Dim dcols = Aluno.DaListaColunas(False)
        While Not sr.EndOfData

          ' Se o número de registos for superior ao máximo no infinitivo.
          If sr.LineNumber > Int32.MaxValue Then Exit While

          ' LineNumber is taken before ReadFields, so it is the line where this record starts.
          Dim ri As New RegistoImportacao(CInt(sr.LineNumber), Nothing)
          Try
            Dim p As String() = sr.ReadFields()
            ' A row with fewer fields than the column list is not ignored; reading a missing field
            ' throws and the row is recorded as an error.
            If p Is Nothing OrElse p(0).ToString() = dcols(0).Coluna Then ' a linha deve estar vazia, ou se o número for menor, então é inválido ou
              ri.Estado = Status.NaoImportado
              ri.Erro = "Linha de cabeçalho. Ignorada"

            ElseIf actualizarPor.IsIn(ActualizacaoPor.Arquivo, ActualizacaoPor.Processo) AndAlso Not IsNumeric(p(dcols.FirstOrDefault(Function(x) x.Coluna = "Nº de Processo").OrdemColuna)) Then ' verifica o número de processo
              ri.Estado = Status.Erro
              ri.Erro = "Número de processo inválido"

            Else
              ' Cria o aluno a partir dos dados da linha
              Dim ls As New List(Of String)
              ' Reaching an OrdemColuna beyond the fields read throws; the catch below records the
              ' row as an error.
              For i = 0 To dcols.Select(Function(x) x.OrdemColuna).Max()
                ls.Add(p(i))
              Next
              Dim alunoLinha = Aluno.CriaAlunoAPartirDaLinha(ls.ToArray())
              ri.Dados = alunoLinha
            End If

          Catch ex As Exception
            ri.Estado = Status.Erro
            ri.Erro = ex.ToString()
          End Try

          ' só adiciona à lista de registos a importar aqueles que não são para ignorar
          If (ri.Estado <> Status.NaoImportado) Then
            _aImportar.Add(ri)
          End If

        End While
      End Using

    End Sub

    Public Function GetErrosCarregamento() As String Implements IImportadorDadosAlunos.GetErrosCarregamento
      If Not String.IsNullOrWhiteSpace(_erro) Then
        Return "Não foi possível carregar os dados do ficheiro: " & _erro
      Else
        Dim e As String = GetErrosRegistosImportados(_aImportar, False)
        If Not String.IsNullOrWhiteSpace(e) Then
          Return "Ocorreu um erro ao carregar as seguintes linhas:" & Environment.NewLine & Environment.NewLine & e
        Else
          Return ""
        End If
      End If
    End Function

    Public Function GetErrosRegistosImportados(registos As IEnumerable(Of RegistoImportacao), Optional comDescricao As Boolean = True) As String Implements IImportadorDadosAlunos.GetErrosRegistosImportados
      Dim s As String = ImportacaoService.GetErrosRegistosPrettyPrint(registos)
      If Not String.IsNullOrWhiteSpace(s) AndAlso comDescricao Then
        s = "Ocorreu um erro ao tentar importar as seguintes linhas:" & Environment.NewLine & Environment.NewLine & s
      End If

      Return s
    End Function

    Public Function IniciaImportacao(actualizarPor As ActualizacaoPor, criarSeNaoExistir As Boolean, AnoLectivo As Integer, UserID As Integer, UserName As String, IP As String) As IEnumerable(Of RegistoImportacao) Implements IImportadorDadosAlunos.IniciaImportacao
      Dim s As New ImportacaoService
      Return s.ImportaRegistos(_aImportar, actualizarPor, criarSeNaoExistir, AnoLectivo, UserID, UserName, IP)
    End Function

    Public Sub CarregaDados(pw As String, p As String, actualizarPor As ActualizacaoPor) Implements IImportadorDadosAlunos.CarregaDados
      ' The CSV importer has no password-protected variant.
      Throw New NotSupportedException()
    End Sub
  End Class


End Namespace
