' Produces a document of lesson summaries for one teacher over a date range, with one report page
' per class. For each class id, the shared Construtor is filled with the school year, class name
' and report id, a new report is built, and every summary written or signed by the teacher in that
' class and period is added as a row. A page is added only when the class had at least one
' summary. After all classes are processed, the collected pages are published in the requested
' content type.
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.Impressao.LivroDePonto
Imports MilaLia.Core.Extensions
Imports Relatorios.Alunos

Namespace EnsinoBasico.Impressao
    Public Class EB033
        Inherits GLOBAL_.Impressao.TelerikHelper

        ''' <summary>
        ''' Holds the parameters of one request, where Config chooses how absences and lesson times
        ''' are shown.
        ''' </summary>
        Public Class Input
            Public Property Id() As String
            Public Property Begin() As DateTime
            Public Property Finish() As DateTime
            Public Property ProfId() As Integer
            Public Property ClassesId() As IEnumerable(Of Integer)
            Public Property SchoolYear() As String

            Public Property Config() As Configs
            Public Property ContentType() As MilaLia.Core.Shared.DownloadContentType

            Public Class Configs
                Public Property ShowProcess() As Boolean
                Public Property ShowIntervalClock() As Boolean
            End Class
        End Class

        Public Function Listar(data As Input, Construtor As Relatorios.Alunos.EB033.Construtor) As Byte()
            Dim TurmaService As New TurmaService
            Dim TurmaServiceNovoLayout As New TurmaServiceNovoLayout
            Dim UtilService As New UtilService
            Dim report As Relatorios.Alunos.EB033
            Dim _Ser As LivroDePonto.SumariosBase = New LivroDePonto.SumariosBase
            Dim HasSome, showFooter As Boolean

            ' The same Construtor object is overwritten on each pass, just before that class's
            ' report is constructed with it.
            For Each classeId As Integer In data.ClassesId
                Dim TempoLectivoService As New TempoLectivoService(classeId)
                Dim nomeTurma As String = TurmaService.DaNomeTurmaComAno(classeId, True)
                Construtor.AnoLetivo = data.SchoolYear
                Construtor.Turma = nomeTurma
                Construtor.IDRelatorio = data.Id
                Dim IsPoph As Boolean = TurmaServiceNovoLayout.CheckTurmaFinanciadaPOPH(classeId)
                report = New Relatorios.Alunos.EB033(Construtor, IsPoph)

                For Each item In _Ser.SumariosEscritosOuAssinadosProfessor(data.Begin, data.Finish, classeId, data.ProfId)
                    HasSome = True
                    ' Absences come from FaltasProcesso when ShowProcess is set. Tempo is either
                    ' the "start - end" clock text or the lesson time that TempoLectivoService
                    ' returns for that interval.
                    report.AddSource(New Relatorios.Alunos.EB033.Formula() With {
                        .Data = item.DataSumario.To_ddmmyyyy_ZeroPadded,
                        .Disciplina = item.Disciplina,
                        .Docente = item.Professor,
                        .FaltasAluno = If(data.Config.ShowProcess, item.FaltasProcesso, item.Faltas),
                        .NumSumario = item.NumeroSumario.ToString,
                        .Turno = item.Turno,
                        .Tempo = If(data.Config.ShowIntervalClock, item.HoraInicio + " - " + item.HoraTermo, TempoLectivoService.DaTempo(classeId, item.HoraInicio, item.HoraTermo).ToString),
                        .TextoSumario = item.Descricao
                    })
                    showFooter = False
                Next

                If HasSome Then
                    report.SetToReport()
                    Me.AddPage(report, data.ContentType)
                End If
                ' Resetting the flag keeps a class with no summaries from inheriting it from the
                ' previous class and adding an empty page.
                HasSome = False
            Next

            Return Publish(data.ContentType)
        End Function

    End Class
End Namespace
