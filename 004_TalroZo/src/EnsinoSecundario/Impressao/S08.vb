' Builds the PDF for a student's request to annul an enrolment (the request text is fixed), plus
' helpers that write dates out in Portuguese words. GetReport reads the enrolment, guardian,
' student, birthplace and year/class data and copies them, with the caller's rows, into a
' SEC008_RequerimentoV2 Formula. It then renders that Formula, stores it as a consultation
' request, and exports the result. GetReportWithValues renders a Formula that is already filled,
' with no reads or saving. In both, the export happens inside the Using block, before the report
' object is disposed.
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports MilaLia.Reporting
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Imports System.Data.SqlClient

Imports Telerik.Reporting.Drawing

Imports InovarDal
Imports MilaLia.Core.Extensions
Imports Relatorios.Alunos


Namespace EnsinoSecundario.Impressao
Public Class S08

#Region "Formulas"
    ''' <summary>
    ''' Index 0 is domingo and 6 is sábado, the same order as DayOfWeek, so a DayOfWeek value can be
    ''' passed in directly. Any value outside 0–6 returns an empty string. When numerico is True,
    ''' weekdays use short forms: 1 gives "2ª-feira" instead of "segunda-feira". Both lists keep
    ''' domingo and sábado in full.
    ''' </summary>
    Public Shared Function DaDiaSemana(ByVal diaSemana As Integer, Optional ByVal numerico As Boolean = False) As String
        If (diaSemana < 0 OrElse diaSemana > 6) Then
            Return ""
        End If
        If (numerico = True) Then
            Dim dias As String() = {"domingo", "2ª-feira", "3ª-feira", "4ª-feira", "5ª-feira", "6ª-feira", "sábado"}
            Return dias(diaSemana)
        End If
        Dim diasExt As String() = {"domingo", "segunda-feira", "terça-feira", "quarta-feira", "quinta-feira", "sexta-feira", "sábado"}
        Return diasExt(diaSemana)
    End Function


    ''' <summary>
    ''' The result has the shape "[weekday, ]day de month de year". The day is a plain Integer, so
    ''' there is no zero padding: day 5 gives "5 de …". The month name comes from
    ''' UtilService.DaNomeMes.
    ''' </summary>
    Public Shared Function ConstroiDataExtenso(ByVal data As DateTime, ByVal colocaDiaSemana As Boolean) As String
        Dim diaSemana As String = ""
        If (colocaDiaSemana = True) Then
            diaSemana = DaDiaSemana(data.DayOfWeek, False) & ", "
        End If
        Dim uService As GLOBAL_.UtilService = New GLOBAL_.UtilService()
        Dim mesExt As String = uService.DaNomeMes(data.Month, False)
        Return diaSemana & data.Day & " de " & mesExt & " de " & data.Year
    End Function

    'função que retorna as disciplinas do aluno
    Public Function GetDisciplinas(ByVal IDMatricula As Integer) As DataTable
        Dim s As New ImpressoesService
        Return s.ImprimirMapa008(IDMatricula)
    End Function

    ''' <summary>
    ''' The report short name is fixed to "CS21" here, while GetReport takes it from the caller.
    ''' </summary>
    Public Function GetReportWithValues(formula As Relatorios.Alunos.SEC008_RequerimentoV2.Formula, fromConsulta As Boolean, pedidoConsulta As Relatorios.Alunos.EB020.PedidoConsulta) As Byte()
        Dim reportBook As New Telerik.Reporting.ReportBook

        Using rp As New Relatorios.Alunos.SEC008_RequerimentoV2.Relatorio(fromConsulta, pedidoConsulta, "CS21")
            rp.SetToReport(formula)
            reportBook.AddPage(rp)
            Return reportBook.Export(DownloadContentType.PDF)
        End Using
    End Function


    ''' <summary>
    ''' Each row of dt becomes one entry of Formula.ListaDados. Nothing is stored until the Formula
    ''' is complete, and the save runs before the export. If the save throws, the caller gets no
    ''' PDF.
    ''' </summary>
    Public Function GetReport(ByVal dt As DataTable, ByVal incluirMotivo As Boolean,
                              ByVal fkMatricula As Integer, ByVal nomeReduzidoRelatorio As String,
                              ByVal fkAluno As Integer, ByVal anoLetivoInteiro As Integer, ByVal nomeImpressao As String,
                              ByVal tipoOrgaoGestao As String, ByVal localidadeEscola As String,
                              ByVal dataString As String, ByVal user As String, ByVal data As DateTime,
                              ByVal textoMotivo As String,
                              ByVal enviaMensagemPessoalAdministrativo As Boolean,
                              ByVal fromConsulta As Boolean) As Byte()


        Dim mService As New EnsinoBasico.MatriculaService
        Dim uService As GLOBAL_.UtilService = New GLOBAL_.UtilService()
        Dim sAlu As GLOBAL_.AlunoService = New GLOBAL_.AlunoService()
        Dim sEsc As GLOBAL_.EscolaService = New GLOBAL_.EscolaService()

        Dim encEducacao As String = ""
        Dim anoEscolarActual As String = ""
        Dim turma As String = ""
        Dim anoEscolar As String = ""
        Dim tipoEncEducacao As Integer = 0
        Dim emailEncEducacao As String = ""


        Dim reportBook As New Telerik.Reporting.ReportBook

        Dim dadosMatricula = New InovarDal.DALENSINOBASICO.Matricula(fkMatricula)


        ' When the enrolment has no guardian, the guardian name and email stay empty and the type
        ' stays 0. That empty email then goes into both the PedidoConsulta and the saved request.
        If dadosMatricula.Fk_EncarregadoEducacaoHasValue Then
            Dim dadosEE As DALDTOs.DTOEncEducacao = mService.DaDadosEncarregadoEducacao(dadosMatricula.Fk_EncarregadoEducacao)
            encEducacao = dadosEE.Nome
            tipoEncEducacao = dadosEE.Tipo
            emailEncEducacao = dadosEE.Email
        End If
        ' The request date and guardian email are passed to the report constructor, so they must
        ' be known before the report is created.
        Dim pedidoConsulta As Relatorios.Alunos.EB020.PedidoConsulta = New Relatorios.Alunos.EB020.PedidoConsulta(data, emailEncEducacao)

        Using rp As New Relatorios.Alunos.SEC008_RequerimentoV2.Relatorio(fromConsulta, pedidoConsulta, nomeReduzidoRelatorio)

            '' informações do aluno
            Dim dadosAluno As New InovarDal.DALIDENT.IdentAluno(fkAluno)
            Dim outroDocIdent As String = dadosAluno.OutroDocIdent

            Dim tipoDocApresentado As String = ""
            Dim UtilService As GLOBAL_.UtilService = New GLOBAL_.UtilService()
            tipoDocApresentado = UtilService.DaTipoIdentificacao(dadosAluno.Id_TipoDocIdent, False)
            ' The document type is lowercased, and null or blank becomes "".
            tipoDocApresentado = If(Not String.IsNullOrWhiteSpace(tipoDocApresentado), tipoDocApresentado.ToLower(), "")

            Dim dadosMoradaNaturalidade As DALDTOs.DTOMoradaNaturalidadeAluno = New EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(fkAluno)

            'CEF-3952 - Correção do ano e turma
            Dim anosTurmas As List(Of String) = sAlu.DaAnoTurmaAluno(fkAluno, anoLetivoInteiro)
            ' Each entry is split on "#". Field 0 is the school year, field 1 is the class, and
            ' field 3 must parse as an integer. Entries with fewer than four fields, or a
            ' non-numeric field 3, throw an exception. Years and classes are joined with " / ":
            ' for example, "10#A#x#10" and "11#B#x#11" give "10 / 11" and "A / B". anoEscolar
            ' keeps only the last entry's field 3.
            For iAT As Integer = 0 To anosTurmas.Count - 1
                Dim tSplit() As String = Split(anosTurmas(iAT), "#")
                If Trim(anoEscolarActual) = "" Then
                    anoEscolarActual = tSplit(0)
                Else
                    anoEscolarActual = anoEscolarActual & " / " & tSplit(0)
                End If
                If Trim(turma) = "" Then
                    turma = tSplit(1)
                Else
                    turma = turma & " / " & tSplit(1)
                End If
                anoEscolar = CInt(tSplit(3)).ToString()
            Next
            ' The suffix is added once, to the whole joined string: "10 / 11" becomes "10 / 11º
            ' ano". An empty list gives just "º ano".
            If Not anoEscolarActual.Contains("º ano") Then
                anoEscolarActual = anoEscolarActual & "º ano"
            End If
            'FIM - CEF-3952 - Correção do ano e turma

            Dim formula As New SEC008_RequerimentoV2.Formula()

            formula.ListaDados = dt.ToTypedList(Of Relatorios.Alunos.SEC008_RequerimentoV2.Formula.Dados)()
            formula.TipoEE = tipoEncEducacao.ToString()
            formula.Escola = nomeImpressao
            formula.NomeEE = encEducacao


            formula.NomeAluno = dadosAluno.Nome
            formula.DataNascimento = dadosAluno.Nascimento
            formula.Freguesia = dadosMoradaNaturalidade.Naturalidade.Freguesia
            formula.Concelho = dadosMoradaNaturalidade.Naturalidade.Concelho
            formula.AnoEscolarActual = anoEscolarActual
            formula.Turma = turma
            ' This request text is fixed and does not depend on any parameter.
            formula.Requerimento = "a anulação de matrícula" 'FIXO
            formula.NProcesso = dadosAluno.NumeroProcesso
            formula.Local = localidadeEscola
            formula.Data = dataString
            formula.CargoDireccao = tipoOrgaoGestao

            formula.Estrangeiro = dadosMoradaNaturalidade.Naturalidade.Estrangeiro
            formula.Naturalidade = dadosMoradaNaturalidade.Naturalidade.NaturalidadePais
            formula.TipoDocID = tipoDocApresentado
            formula.NumDocID = outroDocIdent

            formula.ImprimeMotivoPedido = incluirMotivo
            formula.TextoMotivo = textoMotivo

            ' SetToReport reads the Formula as it is now, so every field must be set before this
            ' call.
            rp.SetToReport(formula)

            reportBook.AddPage(rp)

            ' Item1 and Item2 of the returned tuple are passed to the save in that order, after
            ' the Formula.
            Dim assuntoEMensagem = PedidosConsultaService.GetAssuntoEMensagem(Tipo.ENSINO_SECUNDARIO)

            PedidosConsultaService.SavePedidoConsulta(Of SEC008_RequerimentoV2.Formula)(emailEncEducacao, fkAluno, fkMatricula, formula, user, data, Tipo.ENSINO_SECUNDARIO, assuntoEMensagem.Item1, assuntoEMensagem.Item2, enviaMensagemPessoalAdministrativo)

            ' This is exported while rp is still inside its Using block. Once the block ends, the
            ' report is disposed.
            Return reportBook.Export(DownloadContentType.PDF)
        End Using
    End Function
#End Region
End Class
End Namespace
