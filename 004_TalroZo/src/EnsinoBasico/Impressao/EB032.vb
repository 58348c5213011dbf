Imports System.Linq
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.Impressao.LivroDePonto
Imports MilaLia.Core.Extensions
Imports Relatorios.Alunos

Namespace EnsinoBasico.Impressao
    ''' <summary>
    ''' Lesson logbook for one class, covering the requested subjects over a date range.
    ''' </summary>
    Public Class EB032
        Inherits GLOBAL_.Impressao.TelerikHelper

        ''' <summary>
        ''' Parameters for Listar. Config must be set, because Listar reads both of its flags for
        ''' every summary row.
        ''' </summary>
        Public Class Input
            Public Property Id() As String
            Public Property Begin() As DateTime
            Public Property Finish() As DateTime
            Public Property ClassId() As Integer
            Public Property SchoolYear() As String

            Public Property Disciplines() As IEnumerable(Of Integer)
            Public Property Config() As Configs
            Public Property ContentType() As MilaLia.Core.Shared.DownloadContentType

            ''' <summary>
            ''' Defaults to True and is copied as-is to the report builder, so callers that leave it
            ''' unset get the print date shown.
            ''' </summary>
            Public Property MostraDataImpressao As Boolean = True

            ''' <summary>
            ''' Per-call switches that decide which absence count and which time format each row
            ''' uses.
            ''' </summary>
            Public Class Configs
                Public Property ShowProcess() As Boolean
                Public Property ShowIntervalClock() As Boolean
            End Class
        End Class


        ''' <summary>
        ''' Fills the report header (school year, school, report id, class name with year) through
        ''' the builder, then adds one row per summary of each requested subject in the Begin–Finish
        ''' range.
        ''' </summary>
        Public Function Listar(data As Input) As Relatorios.Alunos.EB032
            Dim TurmaService As New TurmaService
            Dim EscolaService As New EscolaService
            Dim HasSome As Boolean
            Dim Construtor As New Relatorios.Alunos.EB032.Construtor
            Dim nomeEscola As String = EscolaService.DaNomeEscolaPelaTurma(data.ClassId)
            Dim nomeTurma As String = TurmaService.DaNomeTurmaComAno(data.ClassId, True)
            Dim _Ser As LivroDePonto.SumariosBase = New LivroDePonto.SumariosBase
            Construtor.AnoLetivo = data.SchoolYear
            Construtor.Escola = nomeEscola
            Construtor.IDRelatorio = data.Id
            Construtor.NomeTurma = nomeTurma
            Construtor.MostraDataImpressao = data.MostraDataImpressao

            ' The class's POPH funding check goes to the report constructor together with the
            ' header builder.
            Dim IsPoph As Boolean = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(data.ClassId)
            ' Built once for the class and reused for every row whose time is not shown as a clock
            ' interval.
            Dim TempoLectivoService As New TempoLectivoService(data.ClassId)
            Dim report As New Relatorios.Alunos.EB032(Construtor, IsPoph)


            ' Distinct stops a subject that is listed twice from printing its summaries twice.
            For Each discId As Integer In data.Disciplines.Distinct
                For Each item In _Ser.SumariosEscritosOuDeSubtituicaoDoProfessor(data.Begin,
                                                                                data.Finish, discId, data.ClassId)
                    ' Marks that at least one summary exists. SetToReport is called only in that
                    ' case, so with no summaries the report comes back without it.
                    HasSome = True
                    ' With ShowIntervalClock on, Tempo joins the start and end hours with " - ",
                    ' so 08:30 and 09:20 become "08:30 - 09:20". Otherwise it is the text of what
                    ' DaTempo returns for those hours. ProfessorFaltou is true when the summary
                    ' was not given by the original teacher.
                    report.AddSource(New Relatorios.Alunos.EB032.Formula() With {
                         .Data = item.DataSumario.To_ddmmyyyy_ZeroPadded,
                         .Disciplina = item.Disciplina,
                         .Docente = item.Professor,
                         .Turno = item.Turno,
                         .FaltasAluno = If(data.Config.ShowProcess, item.FaltasProcesso, item.Faltas),
                         .NumSumario = item.NumeroSumario.ToString,
                         .TextoSumario = item.Descricao,
                         .Tempo = If(data.Config.ShowIntervalClock, item.HoraInicio + " - " + item.HoraTermo, TempoLectivoService.DaTempo(data.ClassId, item.HoraInicio, item.HoraTermo).ToString),
                         .ProfessorFaltou = Not item.DaDaPeloProfessorOriginal
                    })
                Next
            Next


            If HasSome Then
                report.SetToReport()
            End If

            ' Returned in every case, including when no summary matched.
            Return report
        End Function

    End Class

End Namespace
