' Builds the printable timetable report for one class, picking one of two report layouts.
' GetReport calls GetDadosReport, which assembles the report data. That data is the class header
' from GetDadosEnsinoAnoTurma, the subject/teacher list from GetDisciplinas_Professores, and the
' timetable rows from EB067a or EB067, all packed into a Dados object. For the EFA modality,
' GetReport also reads school logos from the one-row table built by GetDTLogos and changes the
' class-head label. Modalities other than Regular and EFA get an empty DadosTurma and an empty
' subject list, and are rendered with the regular layout.
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarDal
Imports InovarDal.DALMISI
Imports System.Web
Imports MilaLia.Core.InovarUtils
Imports System.Data
Imports System.Collections.Generic
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.ManuaisEscolaresFactory
Imports TalroZo.ImpressaoManuais.ReportManuaisEscolares
Imports System.Web.UI.WebControls
Imports MilaLia.Core.InovarLogging
Imports MilaLia.Core
Imports System.Web.UI
Imports InovarDal.DALDOCENTE
Imports TalroZo.MapaProvas
Imports MilaLia.Auxilio
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.String
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.ListControls
Imports MilaLia.Utilizadores.DTOs
Imports MilaLia.Auxilio.DTOs
Namespace EnsinoBasico.Impressao
Public Class EB067_Report

    ''' <summary>
    ''' Header values for one class; when the modality matches neither branch of
    ''' GetDadosEnsinoAnoTurma, the strings stay Nothing, the flags False and IdDT 0.
    ''' </summary>
    Private Class DadosTurma
        Property Ensino As String
        Property Ano As String
        Property Turma As String
        Property Financiamento As Boolean
        Property IsPreOuPriCiclo As Boolean
        Property IdDT As Integer
    End Class

    ''' <summary>
    ''' Carries the timetable type and the filled formula object, plus the flag GetReport uses to
    ''' pick the report layout.
    ''' </summary>
    Public Class Dados
        Property TipoRelatorio As Relatorios.Common.SubHorario.Tipo
        Property DadosReport As Relatorios.Alunos.EB067_HLT_PR.Formula
        Property IsPreOuPriCiclo As Boolean
    End Class

    ''' <summary>
    ''' Returns the pre-school/first-cycle report when GetDadosReport flags the class that way,
    ''' otherwise the regular/EFA report with label and logos added.
    ''' </summary>
    Public Shared Function GetReport(idTurma As Integer,
                                     modalidade As ModalidadeDeEnsino,
                                     comSabado As Boolean,
                                     dataHorario As Date,
                                     anoLectivoTexto As String,
                                     IncluirNomeReduzidoDocente As Boolean,
                                     nomeRelatorio As String,
                                     novaVersaoHorario As Boolean) As Telerik.Reporting.IReportDocument

        Dim _dadosReport = GetDadosReport(idTurma,
                                          modalidade,
                                          comSabado,
                                          dataHorario,
                                          anoLectivoTexto,
                                          IncluirNomeReduzidoDocente,
                                          novaVersaoHorario)

        ' Only the Regular branch of GetDadosEnsinoAnoTurma can set this flag, so EFA classes
        ' always continue to the second layout.
        If (_dadosReport.IsPreOuPriCiclo) Then

            ' Para pre e priciclo 
            Dim report = New Relatorios.Alunos.EB067_HLT_PR.Relatorio(nomeRelatorio)
            report.SetToReport(_dadosReport.TipoRelatorio,
                               _dadosReport.DadosReport)
            Return report

        End If

        ' EFA | Para ensino regular
        Dim report2 = New Relatorios.Alunos.EB067_HLT(nomeRelatorio)

        ' Regular classes keep this label and Nothing for all three logos; only the EFA branch
        ' below replaces them.
        Dim labelMediadorDirtur As String = "Diretor(a) de turma"
        Dim logoEscolaEsquerda As Byte() = Nothing
        Dim logoEscolaCentro As Byte() = Nothing
        Dim logoEscolaDireita As Byte() = Nothing
        If (modalidade = ModalidadeDeEnsino.EFA) Then
            labelMediadorDirtur = "Mediador(a)"
            ' The financing flag only affects the footer column of the logo table, which is not
            ' read here; only the three Escola* columns are used.
            Dim dtLogos As DataTable = GetDTLogos(DirectCast(_dadosReport.DadosReport, Relatorios.Alunos.EB067_HLP.Formula).ComFinanciamento)
            ' GetDTLogos adds exactly one row, so row 0 is the only row; an empty array is the
            ' fallback passed to Try.
            logoEscolaEsquerda = dtLogos.Rows(0).Try(Of Byte())("EscolaEsquerda", {})
            logoEscolaCentro = dtLogos.Rows(0).Try(Of Byte())("EscolaCentro", {})
            logoEscolaDireita = dtLogos.Rows(0).Try(Of Byte())("EscolaDireita", {})
        End If

        report2.SetToReport(_dadosReport.TipoRelatorio,
                            _dadosReport.DadosReport,
                            labelMediadorDirtur,
                            logoEscolaEsquerda,
                            logoEscolaCentro,
                            logoEscolaDireita)
        Return report2
    End Function

    Public Shared Function GetDadosReport(idTurma As Integer,
                                                     modalidade As ModalidadeDeEnsino,
                                                     comSabado As Boolean,
                                                     dataHorario As Date,
                                                     anoLectivoTexto As String,
                                                     IncluirNomeReduzidoDocente As Boolean,
                                                     novaVersaoHorario As Boolean) As Dados

        ' The class header data decides both the layout flag and which timetable query runs below.
        Dim dadosTurma = GetDadosEnsinoAnoTurma(idTurma, modalidade)

        Dim tipoRelatorio As Relatorios.Common.SubHorario.Tipo
        ' With Saturday the timetable uses the De2a7 day range, otherwise De2a6.
        If comSabado Then
            tipoRelatorio = Relatorios.Common.SubHorario.Tipo.De2a7
        Else
            tipoRelatorio = Relatorios.Common.SubHorario.Tipo.De2a6
        End If

        Dim relatorio = New Relatorios.Alunos.EB067_HLT_PR.Formula()

        Dim listDisciplinas_Professores = GetDisciplinas_Professores(idTurma, modalidade)
        ' The pre/first-cycle query takes neither the modality nor the short-teacher-name option;
        ' only EB067 receives them.
        Dim dt = If(dadosTurma.IsPreOuPriCiclo, (New EB067a().Listar(idTurma, dataHorario, novaVersaoHorario)),
                                                (New EB067().Listar(idTurma, dataHorario, modalidade,
                                                                    IncluirNomeReduzidoDocente,
                                                                    novaVersaoHorario)))
        Dim horario = dt.ToTypedList(Of Relatorios.Common.SubHorario.DiaHorario)()

        relatorio.Ensino = dadosTurma.Ensino
        relatorio.AnoLetivo = anoLectivoTexto
        relatorio.AnoEscolar = dadosTurma.Ano
        relatorio.Turma = dadosTurma.Turma
        ' Loads the class head's name from IdDT, which for EFA holds the mediator's id and for an
        ' unmatched modality is 0.
        relatorio.DiretorTurma = New DALIDENT.Professor(dadosTurma.IdDT).Nome
        relatorio.ComFinanciamento = dadosTurma.Financiamento
        relatorio.Horario = horario
        relatorio.ProfessoresDisciplinas = listDisciplinas_Professores
        relatorio.NovaVersaoHorario = novaVersaoHorario

        Return New Dados() With {.TipoRelatorio = tipoRelatorio,
                                         .DadosReport = relatorio,
                                         .IsPreOuPriCiclo = dadosTurma.IsPreOuPriCiclo
                                        }
    End Function

    ''' <summary>
    ''' Builds one row of logos from the settings returned by DaLogotiposRelatoriosByte. Each
    ''' position code "E", "C" or "D" fills both an Escola* column and the matching plain column. An
    ''' unknown code places nothing.
    ''' </summary>
    Private Shared Function GetDTLogos(financiado As Boolean) As DataTable

        Dim service = New ImagensService()
        Dim logos = service.DaLogotiposRelatoriosByte(1)

        '################REALIZAR ALTERAÇÕES DE LOGOS NESTA AREA##################'
        Dim dt As DataTable = New DataTable
        dt.Columns.Add("SecretariaRegional", GetType(Byte()))
        dt.Columns.Add("EscolaDireita", GetType(Byte()))
        dt.Columns.Add("EscolaEsquerda", GetType(Byte()))
        dt.Columns.Add("EscolaCentro", GetType(Byte()))
        dt.Columns.Add("Rodape", GetType(Byte()))
        dt.Columns.Add("Esquerda", GetType(Byte()))
        dt.Columns.Add("Centro", GetType(Byte()))
        dt.Columns.Add("Direita", GetType(Byte()))
        dt.AcceptChanges()

        Dim escolaDireita As Byte() = Nothing
        Dim esquerdaEsquerda As Byte() = Nothing
        Dim escolaCentro As Byte() = Nothing
        Dim dataEsquerda As Byte() = Nothing
        Dim dataCentro As Byte() = Nothing
        Dim dataDireita As Byte() = Nothing
        Dim dataRodape As Byte() = Nothing
        Dim dataRodape2 As Byte() = Nothing
        If (logos.LogotipoEscolaNaImpressao) Then
            If logos.LogotipoEscola_Posicao = "E" Then
                esquerdaEsquerda = logos.Logotipo_Escola
                dataEsquerda = logos.Logotipo_Escola
            ElseIf logos.LogotipoEscola_Posicao = "C" Then
                escolaCentro = logos.Logotipo_Escola
                dataCentro = logos.Logotipo_Escola
            ElseIf logos.LogotipoEscola_Posicao = "D" Then
                escolaDireita = logos.Logotipo_Escola
                dataDireita = logos.Logotipo_Escola
            End If
        End If

        ' Runs after the school-logo block, so when both use the same position the ministry logo
        ' wins. For example, school "E" and ministry "E" leave both EscolaEsquerda and Esquerda
        ' holding the ministry logo.
        If (logos.LogotipoMinisterioNaImpressao) Then
            ' Whenever the ministry logo is enabled it also goes to the SecretariaRegional column,
            ' whatever its position.
            dataRodape2 = logos.Logotipo_ME
            If logos.Logotipo_ME_Posicao = "E" Then
                esquerdaEsquerda = logos.Logotipo_ME
                dataEsquerda = logos.Logotipo_ME
            ElseIf logos.Logotipo_ME_Posicao = "C" Then
                escolaCentro = logos.Logotipo_ME
                dataCentro = logos.Logotipo_ME
            ElseIf logos.Logotipo_ME_Posicao = "D" Then
                escolaDireita = logos.Logotipo_ME
                dataDireita = logos.Logotipo_ME
            End If
        End If

        ' The footer gets the European Social Fund logo only when that logo is enabled and the
        ' class is financed; otherwise it is Nothing.
        dataRodape = If(logos.LogotipoFundoSocialEuropeuNaImpressao AndAlso financiado, logos.Logotipo_FundoSocialEuropeu, Nothing)
        ' Values are positional and must follow the column order added above: SecretariaRegional,
        ' EscolaDireita, EscolaEsquerda, EscolaCentro, Rodape, Esquerda, Centro, Direita.
        dt.Rows.Add({dataRodape2, escolaDireita, esquerdaEsquerda, escolaCentro, dataRodape, dataEsquerda, dataCentro, dataDireita})

        dt.AcceptChanges()
        Return dt

    End Function

    ''' <summary>
    ''' Regular classes take the list from the print service. EFA classes build it one subject at a
    ''' time from the EFA data. Any other modality gets an empty list.
    ''' </summary>
    Private Shared Function GetDisciplinas_Professores(idTurma As Integer, modalidade As ModalidadeDeEnsino) As List(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)
        If (modalidade = ModalidadeDeEnsino.Regular) Then

            Dim service = New ImpressoesService()
            Dim disciplinas = service.ImprimeMapa067SubReport(idTurma)
            Return disciplinas.ToTypedList(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)()

        ElseIf (modalidade = ModalidadeDeEnsino.EFA) Then

            Dim efaService = New EducacaoFormacaoAdultos.EFAService()
            ' The whole list depends on this call's result; each returned subject yields exactly
            ' one entry, even if it has no teachers.
            Dim listaDisciplinas As List(Of DALDTOs.DTODisciplinasEFA) = efaService.DaDisciplinasPorTurma(idTurma, 0)
            Dim listDisciplina_Professores As New List(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)
            For Each daDisciplina As DALDTOs.DTODisciplinasEFA In listaDisciplinas

                Dim disciplina As String = daDisciplina.Disciplina
                Dim professores = ""
                ' Distinct removes a teacher linked to the subject more than once, so each name is
                ' listed once.
                Dim idsProfessores As List(Of Integer) = DataAcessFactorys.EFAFactory.GetProfessoresDaDisciplina(daDisciplina.Pk_Disciplina, idTurma).Select(Function(x) x.IdProfessor).Distinct.ToList()
                ' Loads all teachers of the subject in one IN query. For example, ids {4, 9}
                ' become "NameA, NameB" once joined below; with no ids the text stays "".
                Dim daList As List(Of String) = (New DALIDENT.ProfessorCollection).Where(DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, idsProfessores).Load().Select(Function(x) x.Nome).ToList()
                If (daList IsNot Nothing AndAlso daList.Any) Then
                    professores = String.Join(", ", daList)
                End If
                listDisciplina_Professores.Add(New Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor() With {.Disciplina = daDisciplina.Disciplina, .Professor = professores})

            Next
            Return listDisciplina_Professores

        End If
        Return New List(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)() From {}
    End Function

    ''' <summary>
    ''' For Regular classes, follows class → school year → education level to get the level name and
    ''' short year. Financing comes from the POPH check, and the pre/first-cycle flag from the
    ''' per-level dictionary.
    ''' </summary>
    Private Shared Function GetDadosEnsinoAnoTurma(idTurma As Integer, modalidade As ModalidadeDeEnsino) As DadosTurma
        If (modalidade = ModalidadeDeEnsino.Regular) Then
            Dim turma = New Turma(idTurma)
            Dim anoEscolar = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano)
            Dim nivelEnsino = New DALMISI.NivelEnsino(anoEscolar.Fk_NivelEnsino)
            Dim service As New TurmaServiceNovoLayout()
            Dim temFinanciamento As Boolean = service.CheckTurmaFinanciadaPOPH(turma.Pk_Turma)
            Dim dict = service.VerificaAnoTurmaPelaTurma(idTurma)
            ' True when either the Pre or the PriCiclo entry is set, which sends the class to the
            ' pre/first-cycle layout and the EB067a query.
            Dim eNivelEnsinoBasicoPre_Pri = (
                  dict(EnsinoBasico.NivelEnsino.Pre) OrElse
                  dict(EnsinoBasico.NivelEnsino.PriCiclo)
                  )
            ' The year text drops " ano", so a short name such as "5º ano" is shown as "5º".
            Return New DadosTurma() With {
                .Ensino = nivelEnsino.Designacao,
                    .Ano = anoEscolar.NomeAbreviadoParaTurma.Replace(" ano", ""),
                    .Turma = turma.Designacao,
                    .Financiamento = temFinanciamento,
                    .IsPreOuPriCiclo = eNivelEnsinoBasicoPre_Pri,
                    .IdDT = turma.Fk_ProfessorDirectorTurma
                }

        ElseIf (modalidade = ModalidadeDeEnsino.EFA) Then
            ' EFA classes get fixed level and year texts, and the mediator stands in for the class
            ' head. IsPreOuPriCiclo is left False.
            Dim turma = DataAcessFactorys.EFAFactory.GetTurmaById(idTurma)
            Return New DadosTurma() With {
                .Ensino = "Educação e formação de adultos",
                .Ano = "EFA",
                .Turma = turma.Designacao,
                .Financiamento = turma.Financiada,
                .IdDT = turma.IdDocenteMediador
            }

        End If
        ' Reached for any modality other than Regular or EFA; callers then use Nothing texts and a
        ' class-head id of 0.
        Return New DadosTurma()
    End Function


End Class
End Namespace
