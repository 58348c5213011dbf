' Prints one support-request page per entry in Dados.l into a single Telerik report book and
' exports it as TipoFicheiro. For each entry it looks up the class name with year and loads the
' difficulties table for the support file. It reads the teacher report and the class director's
' and management opinions from ApoiosService. It then binds these, with the school year and report
' ID, to a new EB123 page.
Imports System.Collections.Generic
Imports System.Web
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Reporting

Namespace EnsinoBasico.Impressao

    Public Class EB123

        Public Class Dados
            Public Property AnoLectivo As String
            Public Property NomeReduzidoRelatorio As String
            Public Property l As List(Of DALDTOs.DtoApoiosImpressoes)
            Public Property TipoFicheiro As MilaLia.Core.Shared.DownloadContentType
        End Class

        Public Function Imprimir(_dados As Dados) As Byte()
            Dim report As New Telerik.Reporting.ReportBook()
            ' With an empty list no pages are added before the export.
            For Each itm In _dados.l

                Dim ms = New MatriculaService
                Dim ts = New TurmaService
                Dim mat = New DALENSINOBASICO.Matricula(ms.DaIDMatriculaAluno(itm.idAluno, itm.id_Turma))

                Dim Ano = itm.ano
                Dim Turma = ts.DaNomeTurmaComAno(itm.id_Turma, True)

                ' The difficulties table lives only for this iteration; its rows are turned into
                ' the typed Dificuldade list before the Using block disposes it.
                Using dt = (New ImpressoesService).ImprimeMapa123(itm.pk_FichaApoio)

                    Dim AppSrv = New ApoiosService
                    Dim Proposta As DALDTOs.dtoPropostaApoioDtDiretor = AppSrv.PropostaDtDiretor(itm.pk_FichaApoio)


                    Dim Rel = New Relatorios.Alunos.EB123.Relatorio

                    ' The three texts come from one Proposta lookup keyed by the same support-file
                    ' ID as the difficulties table.
                    Dim myFormula = New Relatorios.Alunos.EB123.Formula() With {.IDRelatorio = _dados.NomeReduzidoRelatorio, .AnoLetivo = _dados.AnoLectivo, .Aluno = itm.nomeAluno, .Disciplina = itm.nomeDisciplina, .NomeTurma = Turma, .Dificuladades = dt.ToTypedList(Of Relatorios.Alunos.EB123.Formula.Dificuldade), .RelatorioDocente = Proposta.descricao, .ParecerDT = Proposta.descricaoDt, .ParecerOrgaoGestao = Proposta.descricaoDiretor}
                    Rel.SetToReport(myFormula)

                    report.AddPage(Rel)

                End Using
            Next

            ' All entries' pages are exported together as one file.
            Return report.Export(_dados.TipoFicheiro)
        End Function

    End Class
End Namespace
