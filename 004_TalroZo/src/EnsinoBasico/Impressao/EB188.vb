' Builds a class agenda or timetable report as a Telerik ReportBook and exports it to bytes in the
' requested format. GenerateReport adds one page per distinct class id. GenerateReportEscola walks
' the active schools and adds one page per school, covering all of that school's classes for a
' school year. Both methods resolve a date range, list the days found for each class, fetch each
' day's entries and fold entries that share a start and end time into one formula row. Either
' method returns Nothing as soon as the config service or a class's config is missing.
Imports System.Net.Mime.MediaTypeNames
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting

Namespace EnsinoBasico.Impressao
    Public Class EB188
        Inherits TalroZo.GLOBAL_.Impressao.TelerikHelper

#Region "Variáveis do serviço"
#End Region
#Region "Construtor do serviço"
#End Region

        ''' <summary>
        ''' mesNumero above zero selects month mode using anoCivilMes; otherwise inicio and termo
        ''' give the range. comHorario picks the timetable source over the agenda and enables
        ''' colouring. HoraIniHoraFim replaces the period label with "start - end".
        ''' </summary>
        Public Function GenerateReport(idsTurmas As List(Of Integer),
                                       app As Integer,
                                       mesNumero As Integer,
                                       mes As String,
                                       anoCivilMes As Integer,
                                       inicio As DateTime,
                                       termo As DateTime,
                                       comHorario As Boolean,
                                       HoraIniHoraFim As Boolean,
                                       formato As DownloadContentType) As Byte()

            ' An empty class list returns Nothing instead of an empty exported book.
            If idsTurmas.Count = 0 Then Return Nothing

            Dim IDRelatorio As String = "EB188"

            Dim diaIni As DateTime, diaFim As DateTime
            Dim entreDatas As Boolean = False
            ' For example, mesNumero 4 gives day 1 through day 30 of that month, because
            ' DaysInMonth supplies the last day.
            If mesNumero > 0 Then
                diaIni = New Date(anoCivilMes, mesNumero, 1)
                diaFim = New Date(anoCivilMes, mesNumero, Date.DaysInMonth(anoCivilMes, mesNumero))
            Else
                ' entreDatas is copied into every row so the report can tell an explicit range
                ' from a whole month.
                entreDatas = True
                diaIni = inicio
                diaFim = termo
            End If

            Dim reportBook As New Telerik.Reporting.ReportBook()

            ' Distinct keeps a repeated class id from producing a duplicate page.
            For Each idTurma In idsTurmas.Distinct()
                Dim PKTurma As Integer = idTurma
                Dim TS As New TurmaService()
                Dim PS As New ProfessorServiceNovoLayout()
                Dim PS_Old As New ProfessorService()
                Dim LF = New List(Of Relatorios.Alunos.EB188_AgendaTurma.Formula)
                Dim Turma As String = TS.DaDesignacaoTurma(PKTurma)
                Dim AnoTurma As String = TS.DaNomeAnoTurma(PKTurma)
                Dim ConfigService = DadosExtraTurmaFactory.GetService(CType(app, AppItem))
                ' Returning here abandons the whole report, including pages already added for
                ' earlier classes.
                If ConfigService Is Nothing Then : Return Nothing : End If

                Dim Config = ConfigService.Get(Of GalmelioDal.DataStructRegular.ConfigTurmaAvaliacao)(PKTurma)
                If Config Is Nothing Then : Return Nothing : End If

                ' The range text is built in both modes and passed to every row of this class.
                Dim Datas_ As String = "de " & diaIni.To_ddmmyyyy_ZeroPadded & " a " & diaFim.To_ddmmyyyy_ZeroPadded

                ' Only the selected query runs, because If() evaluates just one branch. Its rows
                ' supply the "Dia" column read below.
                Dim TAB_A_Data_Professor = If(comHorario, PS_Old.DalistaDiasMesHorarioProfessor(diaIni, diaFim, PKTurma).Rows, PS_Old.DalistaDiasMesAgendaProfessor(diaIni, diaFim, PKTurma).Rows)

                Dim pkAnoLectivo As Integer = New AnoLectivoService().DaPKAnoLectivoActivo(1)
                'Agenda de Professor + Aula Especial
                For Each Linha As DataRow In TAB_A_Data_Professor
                    Dim Data As Date = DataRows.Try(Linha, "Dia")
                    Dim TDia As List(Of DALDTOs.DTOAgendaProfessor) = PS.DaDadosAgendaEHorarioProfessorDia(Data, PKTurma, pkAnoLectivo, Config.Inicio1P, Config.Fim3P, comHorario)
                    'obter os tempos sem atividade, em determinado caso
                    Dim ListaTempos = (From x In TDia Where x.ActividadeHorario <> "" Select New With {Key .HoraInicio = x.HoraInicio, Key .HoraTermo = x.HoraTermo} Distinct).ToList()
                    For Each _time In ListaTempos

                        ' This reselects every entry in the slot, including ones with an empty
                        ' activity, which the loop below skips.
                        Dim DSTurma = (From x In TDia Where (x.HoraInicio = _time.HoraInicio And x.HoraTermo = _time.HoraTermo))

                        Dim ListaAtividades As New List(Of String)
                        Dim Pintar = False
                        Dim Tempo = ""
                        ' When several entries share a slot, their activities are joined. Pintar
                        ' and Tempo keep the values of the last non-empty entry.
                        For Each TP In DSTurma

                            If TP.ActividadeHorario = "" Then : Continue For : End If

                            Pintar = TP.Agenda
                            ListaAtividades.Add(TP.ActividadeHorario)
                            Tempo = TP.Tempo
                            If HoraIniHoraFim = True Then
                                Tempo = TP.HoraInicio & " - " & TP.HoraTermo
                            End If
                        Next

                        ' Colorir can be true only when comHorario is set; agenda mode is never
                        ' coloured.
                        LF.Add(New Relatorios.Alunos.EB188_AgendaTurma.Formula With {
                            .Ano = anoCivilMes,
                            .AnoTurma = AnoTurma,
                            .Atividade = String.Join(" | ", ListaAtividades),
                            .Colorir = If(comHorario = False, False, Pintar),
                            .Data = Data,
                            .IDRelatorio = IDRelatorio,
                            .Mes = mes,
                            .Tempo = Tempo,
                            .Turma = Turma,
                            .EntreDatas = entreDatas,
                            .Datas = Datas_
                        })
                    Next
                Next

                ' If any one class yields no rows, the whole report is Nothing, not just that
                ' page.
                If LF.Count = 0 Then
                    Return Nothing
                End If

                ' The boolean passed in is true for every country except Angola.
                Dim rpt = New Relatorios.Alunos.EB188_AgendaTurma.RelatorioEB188(Culture.GetCountry() <> Culture.Country.Angola)
                rpt.SetToReport(LF)


                reportBook.AddPage(rpt)

            Next
            ' Pages are exported in the order the distinct class ids were visited.
            Return reportBook.Export(formato)

        End Function


        ''' <summary>
        ''' This variant selects classes by school and anoLetivo rather than by id list. It sets no
        ''' EntreDatas or Datas text, and labels each row with the year name and class designation
        ''' together.
        ''' </summary>
        Public Function GenerateReportEscola(anoLetivo As Integer,
                                             app As Integer,
                                             mesNumero As Integer,
                                             mes As String,
                                             anoCivilMes As Integer,
                                             inicio As DateTime,
                                             fim As DateTime,
                                             comHorario As Boolean,
                                             horaIniHoraFim As Boolean,
                                             formato As DownloadContentType) As Byte()

            Dim IDRelatorio As String = "EB188"

            Dim TS As New TurmaService()
            Dim PS As New ProfessorServiceNovoLayout()
            Dim PS_Old As New ProfessorService()
            Dim ES As New TalroZo.GLOBAL_.EscolaService()
            ' Each active school returned here becomes a candidate page; its classes are looked up
            ' per school below.
            Dim ListaEscolas = ES.DaEscolasAtivasAgrpCombo()
            '
            Dim diaIni As DateTime, diaFim As DateTime
            ' The range is resolved the same way as in GenerateReport, once for all schools.
            If mesNumero > 0 Then
                diaIni = New Date(anoCivilMes, mesNumero, 1)
                diaFim = New Date(anoCivilMes, mesNumero, Date.DaysInMonth(anoCivilMes, mesNumero))
            Else
                diaIni = inicio
                diaFim = fim
            End If
            Dim reportBook As New Telerik.Reporting.ReportBook()

            For Each Esc In ListaEscolas

                Dim pkEscola = Esc.PK_EscolaAgrupamento
                Dim ListaT As List(Of DALDTOs.DTOTurmas) = New TurmaService().ListaTurmasDaEscola(pkEscola, anoLetivo)
                '
                Dim LF = New List(Of Relatorios.Alunos.EB188_AgendaEscola_3.Formula)
                '
                For Each T In ListaT
                    Dim PKTurma As Integer = T.PK_Turma
                    Dim Turma As String = TS.DaDesignacaoTurma(PKTurma)
                    Dim AnoTurma As String = TS.DaNomeAnoTurma(PKTurma)
                    Dim ConfigService = DadosExtraTurmaFactory.GetService(CType(app, AppItem))
                    ' A missing config service or class config still aborts the whole export, even
                    ' though empty schools are tolerated.
                    If ConfigService Is Nothing Then : Return Nothing : End If

                    Dim Config = ConfigService.Get(Of GalmelioDal.DataStructRegular.ConfigTurmaAvaliacao)(PKTurma)
                    If Config Is Nothing Then
                        Return Nothing
                    End If

                    Dim TAB_A_Data_Professor = If(comHorario, PS_Old.DalistaDiasMesHorarioProfessor(diaIni, diaFim, PKTurma).Rows, PS_Old.DalistaDiasMesAgendaProfessor(diaIni, diaFim, PKTurma).Rows)

                    ' The active school-year key is resolved again for each class and used for
                    ' every day's lookup of that class.
                    Dim pkAnoLectivo As Integer = New AnoLectivoService().DaPKAnoLectivoActivo(1)
                    'Agenda de Professor + Aula Especial
                    For Each Linha As DataRow In TAB_A_Data_Professor
                        Dim Data As Date = DataRows.Try(Linha, "Dia")
                        Dim TDia As List(Of DALDTOs.DTOAgendaProfessor) = PS.DaDadosAgendaEHorarioProfessorDia(Data, PKTurma, pkAnoLectivo, Config.Inicio1P, Config.Fim3P, comHorario)
                        'obter os tempos sem atividade, em determinado caso
                        Dim ListaTempos = (From x In TDia Where x.ActividadeHorario <> "" Select New With {Key .HoraInicio = x.HoraInicio, Key .HoraTermo = x.HoraTermo} Distinct).ToList()
                        For Each _time In ListaTempos

                            Dim DSTurma = (From x In TDia Where (x.HoraInicio = _time.HoraInicio And x.HoraTermo = _time.HoraTermo))

                            Dim ListaAtividades As New List(Of String)
                            Dim Pintar = False
                            Dim Tempo = ""
                            ' The last non-empty entry in the slot decides the colour flag and the
                            ' period label.
                            For Each TP In DSTurma

                                If TP.ActividadeHorario = "" Then : Continue For : End If

                                Pintar = TP.Agenda
                                ListaAtividades.Add(TP.ActividadeHorario)
                                Tempo = TP.Tempo
                                If horaIniHoraFim = True Then
                                    Tempo = TP.HoraInicio & " - " & TP.HoraTermo
                                End If
                            Next

                            ' Rows from every class of the school accumulate in one list, so a
                            ' school page mixes all its classes, told apart by the Turma text.
                            LF.Add(New Relatorios.Alunos.EB188_AgendaEscola_3.Formula With {
                                   .Ano = anoCivilMes,
                                   .Atividade = String.Join(" | ", ListaAtividades),
                                   .Colorir = If(comHorario = False, False, Pintar),
                                   .Data = Data,
                                   .IDRelatorio = IDRelatorio,
                                   .Mes = mes,
                                   .Tempo = Tempo,
                                   .Turma = AnoTurma & " " & Turma
                       })
                        Next
                    Next
                Next

                ' A school with no rows adds no page instead of returning Nothing, unlike the
                ' per-class method.
                If LF.Count > 0 Then
                    Dim rpt = New Relatorios.Alunos.EB188_AgendaEscola_3.RelatorioEB188(Culture.GetCountry() <> Culture.Country.Angola)
                    rpt.SetToReport(LF)

                    reportBook.AddPage(rpt)
                End If

            Next

            ' The book is exported with whatever school pages were added.
            Return reportBook.Export(formato)

        End Function

    End Class

End Namespace
