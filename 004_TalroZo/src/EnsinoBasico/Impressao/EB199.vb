' Builds the minutes of a meeting with parents or guardians of a class as a Telerik report.
' Imprime fills the header Info with the meeting date spelled out in words, the time and the room,
' then calls GetDados for the body data and passes both to the Relatorio constructor. GetDados is
' shared and keeps no state: it numbers the agenda items, optionally lists the attachments, and
' builds the ordered student table by querying TurmaServiceNovoLayout. Each report that Imprime
' produces is also appended to the instance's ReportBook.
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Reporting
Imports Telerik.Reporting
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports Relatorios.Alunos.EB199_AtaReuniaoComEE

Namespace EnsinoBasico.Impressao
    Public Class EB199

        ''' <summary>
        ''' Belongs to one EB199 instance, so every Imprime call on that instance adds one more page
        ''' to the same book.
        ''' </summary>
        Private book As New ReportBook()

        ''' <summary>
        ''' Carries the print options for Imprime. Most of its fields go straight into Info, into
        ''' GetDados or into the Relatorio constructor.
        ''' </summary>
        Public Class Input
            ''' <summary>
            ''' DTO com os dados da Reuniao com todos os dados necessarios para criar a acta
            ''' </summary>
            Public Property dtoReuniao As DTOReuniaoEncarregadoEducacao

            ''' <summary>
            ''' PK da Turma em que se deve imprimir a acta.
            ''' </summary>
            Public Property fkTurma As Integer

            Public Property AnoLectivo As String
            Public Property Periodo As String
            Public Property Turma As String
            Public Property Curso As String
            Public Property CargoDireccao As String
            Public Property DiretorTurma As String

            ''' <summary>
            ''' Indica se a numeração deve Ser representada no documento
            ''' </summary>
            Public Property SemNumeracao As Boolean

            ''' <summary>
            ''' Passed unchanged as the third argument of the Relatorio constructor.
            ''' </summary>
            Public Property Com_pag_antes_assuntos_deliberados As Boolean
            ''' <summary>
            ''' Indica Se devem ser mostrados os anexos no documento
            ''' </summary>
            Public Property ComAnexos As Boolean

            ''' <summary>
            ''' Add Data de Impressao
            ''' </summary>
            Public Property ComDataImpressao As Boolean
            Public Property MostraRodape As Boolean
            Public Property Formato As DownloadContentType

            Public Property app As AppItem
            Public Property usaNumeroProcesso As Boolean
            Public Property ordenarAlfab As Boolean

            ''' <summary>
            ''' Mostrar nome reduzido dos aluno 
            ''' </summary>
            ''' <remarks>ECO-512</remarks>
            Public Property NomeReduzidoAlunos As Boolean

        End Class
        ''' <summary>
        ''' Returns the body data of the minutes. The student table comes from
        ''' DaListaAlunosTurmaComHistoricoReunioesEncEdc, called with the meeting key and fkTurma;
        ''' the AlunosTurma list that is passed in is not read here.
        ''' </summary>
        Public Shared Function GetDados(SemNumeracao As Boolean, AnoLetivo As String, Periodo As String, NAta As String, Turma As String, NomeCurso As String, AssuntosDeliberadosTratados As String,
                                        ComAnexos As Boolean, dtoReuniao As DTOReuniaoEncarregadoEducacao, Ordens As List(Of DTOReuniaoEncEdcOrdemTrabalho), AlunosTurma As List(Of DTOAlunoReuniaoEncEdc), _
                                        fromSubEB199 As Boolean, ordenarAlfab As Boolean, usaNumeroProcesso As Boolean, fkTurma As Integer, Optional nomeReduzidoAlunos As Boolean = False) As Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula

            Dim result As New Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula
            result.SemNumeracao = SemNumeracao
            result.AnoLetivo = AnoLetivo
            result.Periodo = Periodo
            result.NAta = NAta
            result.Turma = Turma
            result.NomeCurso = NomeCurso
            result.AssuntosDeliberadosTratados = AssuntosDeliberadosTratados
            ' When ComAnexos is false, Anexos keeps whatever value a new Formula gives it. When it
            ' is true, each file becomes one line, so files 1 and 2 give "1 - desc" and "2 - desc"
            ' separated by a newline.
            If (ComAnexos) Then
                result.Anexos = String.Join(Environment.NewLine, dtoReuniao.Ficheiros.Select(Function(x) String.Format("{0} - {1}", x.Num, x.Descricao)))
            End If
            result.OrdemTrabalhos = New List(Of Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula.OrdemT)
            ' Agenda items are numbered by position, starting at 1. Three items become 1, 2 and 3
            ' whatever their stored order values are.
            Dim count As Integer = 1
            For Each ordem In Ordens
                Dim obj As New Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula.OrdemT
                obj.Numeracao = count
                obj.Ordens = ordem.OrdemTrabalho
                result.OrdemTrabalhos.Add(obj)
                count += 1
            Next
            result.TabelaAlunos = New List(Of Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula.Aluno)
            Dim turmadal As New TurmaServiceNovoLayout()
            Dim serv As New UtilService
            Dim alunosTurmaComHist = turmadal.DaListaAlunosTurmaComHistoricoReunioesEncEdc(dtoReuniao.PK_ReuniaoEncarregadoDeEducacao, fkTurma)

            ' Alphabetical order wins over both numbering schemes. Otherwise students are sorted
            ' by process number or by class order number, matching the number shown in Numeracao
            ' below.
            If ordenarAlfab Then
                alunosTurmaComHist = alunosTurmaComHist.OrderBy(Function(x) x.Nome).ToList()
            Else
                alunosTurmaComHist = alunosTurmaComHist.OrderBy(Function(x) If(usaNumeroProcesso, x.Processo, x.NumOrdemTurma)).ToList
            End If

            ' Each student gets a Numeracao taken from the same field that was used for sorting
            ' (unless sorting was alphabetical), so the column reads in ascending order.
            For Each Aluno In alunosTurmaComHist
                Dim obj As New Relatorios.Alunos.EB199_AtaReuniaoComEE.Formula.Aluno
                If usaNumeroProcesso Then
                    obj.Numeracao = Aluno.Processo.ToString()
                Else
                    obj.Numeracao = Aluno.NumOrdemTurma.ToString()
                End If

                obj.NomeAluno = If(nomeReduzidoAlunos, serv.ReduzNomeEColocaPriLetraMaiuscula(Aluno.Nome), Aluno.Nome)
                ' The guardian name is filled only when fromSubEB199 is true; otherwise it is an
                ' empty string.
                obj.NomeEE = If(fromSubEB199, Aluno.NomeEncEdc, "")
                result.TabelaAlunos.Add(obj)
            Next
            Return result
        End Function
        ''' <summary>
        ''' Returns the report built here and also keeps it in book. The input's dtoReuniao must be
        ''' set, because its date, room, minute number and key are read without checks.
        ''' </summary>
        Public Function Imprime(input As Input) As Telerik.Reporting.Report
            Dim turmaDal As New TurmaServiceNovoLayout()

            Dim serv As New UtilService
            Dim info = New Relatorios.Alunos.EB199_AtaReuniaoComEE.Info()
            info.CargoDireccao = input.CargoDireccao
            info.DiretorTurma = input.DiretorTurma
            ' Year and day are written out in words and lowercased, and the month is given by
            ' name, so the date reads as text rather than digits.
            info.Ano = serv.PorExtenso2(input.dtoReuniao.Data.Year).ToLower
            info.Mes = serv.DaNomeMes(input.dtoReuniao.Data.Month, False)
            info.DiaDoMes = serv.PorExtenso2(input.dtoReuniao.Data.Day).ToLower
            info.HoraActa = Helper.GetHoraEMinutosPorExtenso(input.dtoReuniao.Data.Hour, input.dtoReuniao.Data.Minute)

            ' A room is looked up only for a positive FK_Sala. The lookup falls back to "" when
            ' the key is missing, and then nothing is appended.
            If (input.dtoReuniao.FK_Sala > 0) Then
                Dim nomeSala As String = SalasService.HashSalasSimples({input.dtoReuniao.FK_Sala}).[Try](input.dtoReuniao.FK_Sala, "")
                If Not String.IsNullOrWhiteSpace(nomeSala) Then
                    ' Adds a comma only if a time text already exists. For example, "dez horas"
                    ' becomes "dez horas, na sala X", while an empty time becomes " na sala X".
                    info.HoraActa += If(info.HoraActa = "", "", ",") + " na sala " + nomeSala
                End If
            End If

            ' Passes False for fromSubEB199, so the guardian column stays blank in this report.
            Dim dados = GetDados(input.SemNumeracao, input.AnoLectivo, input.Periodo, input.dtoReuniao.NumAta.ToString(), input.Turma, input.Curso, input.dtoReuniao.TextoAta, _
                                  input.ComAnexos, input.dtoReuniao, turmaDal.DaListaOrdemTrabalhoReuniaoEncEdc(input.dtoReuniao.PK_ReuniaoEncarregadoDeEducacao), _
                                  turmaDal.DaListaAlunosTurmaComHistoricoReunioesEncEdc(input.dtoReuniao.PK_ReuniaoEncarregadoDeEducacao, input.fkTurma), _
                                  False, input.ordenarAlfab, input.usaNumeroProcesso, input.fkTurma, input.NomeReduzidoAlunos)
            ' Only meetings whose Aplicacao is AEC get the FEDER funding logo as the footer image.
            If (input.dtoReuniao.Aplicacao = AppItem.AEC) Then
                info.ImagemRodape = New ImagensService().DaLogotiposRelatoriosProfissionalByte(FonteFinanciamento.FEDER).Logotipo_FundoSocialEuropeu.ToImage()
            End If
            Dim report = New Relatorios.Alunos.EB199_AtaReuniaoComEE.Relatorio(dados, info, input.Com_pag_antes_assuntos_deliberados, input.MostraRodape, input.ComDataImpressao)
            book.AddPage(report)

            Return report
        End Function

    End Class
End Namespace
