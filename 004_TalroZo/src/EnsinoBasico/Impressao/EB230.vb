' Builds a Telerik report listing a student's RegistoCertificadoAluno,
' RegistoCidadaniaDesenvolvimento and RegistoAprendizagemIntegradaConteudosLingua records.
' GetReport first settles which school years to read and maps each year to a year name taken from
' the student's school path. It then queries the three factories for each year and collects the
' rows into one Dados object. If no rows are found it returns Nothing; otherwise it adds the
' student's identity and the class footer data and renders the report.
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports Telerik.Reporting

Namespace EnsinoBasico.Impressao

    Public Class EB230

        Private _app As AppItem

        Public Sub New(app As AppItem)
            _app = app
        End Sub


        Public Function GetReport(idAluno As Integer, anoLetivoAtivo As Integer, incluirRegistosCiclosAnteriores As Boolean, idTurma As Integer, nomeReduzidoRelatorio As String, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean) As Report

            ' The active year is always included, even when no earlier years are requested or
            ' found.
            Dim anos As New List(Of Integer) From {anoLetivoAtivo}
            If incluirRegistosCiclosAnteriores Then
                ' Merges the years reported by all three factories and keeps only those up to the
                ' active year. For example, with active year 2023 and factory years {2021, 2024},
                ' only 2021 is added. Duplicates are removed later by Distinct.
                Dim anosLectivos = New List(Of List(Of Integer)) From {
                    RegistoCertificadoAlunoFactory.GetAnosLetivos(idAluno),
                    RegistoCidadaniaDesenvolvimentoFactory.GetAnosLetivos(idAluno),
                    RegistoAprendizagemIntegradaConteudosLinguaFactory.GetAnosLetivos(idAluno)
                }.SelectMany(Function(x) x).Where(Function(x) x <= anoLetivoAtivo)

                anos.AddRange(anosLectivos)
            End If

            Dim _alunoService As New GLOBAL_.AlunoService

            ' The school path is used only to label the Ano column of the language records.
            Dim percurso = New AlunoService().DaListaPercursoEscolarAluno(idAluno, temProfissional, nomeEscolaProfissional, anoCurricular123)

            ' Groups the path entries by year and names each year from the last entry in its
            ' group, so a year with two entries takes the second entry's values.
            Dim anoEscolaridadeGroup = percurso.GroupBy(Function(x) x.AnoLectivo_Inteiro).ToDictionary(Function(x) x.Key, Function(y) ImpressoesService.GetNomeAno(y.Last().Ano_Curricular, y.Last().FK_AnoEscolar, y.Last().ModalidadeEnsino))


            Dim dados = New Relatorios.Alunos.EB230.Dados()
            ' Sorting in descending order puts the newest year's rows first in each list.
            For Each ano In anos.Distinct().OrderByDescending(Function(x) x).ToList
                Dim dadosMatricula = _alunoService.DaDadosMatriculaAlunoNosProgramas(idAluno, ano, SubSistema.TemRegular, False, SubSistema.TemProfissional(False), New List(Of Integer))

                ' A year with no enrolment data is skipped entirely, even if the factories hold
                ' records for it.
                If dadosMatricula Is Nothing Then Continue For

                Dim registosCertificadoAluno = RegistoCertificadoAlunoFactory.Get(idAluno, ano)
                If registosCertificadoAluno IsNot Nothing AndAlso registosCertificadoAluno.Any() Then
                    For Each cert In registosCertificadoAluno
                        dados.LinhasRegistoCertificadoAluno.Add(New Relatorios.Alunos.EB230.RegistoCertificadoAluno() With {.AnoLetivo = cert.AnoLetivo.ToStringAnoLectivo(False), .Projeto = cert.Descricao})
                    Next
                End If


                Dim registosCidadaniaDesenvolvimento = RegistoCidadaniaDesenvolvimentoFactory.Get(idAluno, ano)
                If registosCidadaniaDesenvolvimento IsNot Nothing AndAlso registosCidadaniaDesenvolvimento.Any() Then
                    For Each cert In registosCidadaniaDesenvolvimento
                        dados.LinhasRegistoCidadaniaDesenvolvimento.Add(New Relatorios.Alunos.EB230.RegistoCidadaniaDesenvolvimento() With {.AnoLetivo = cert.AnoLetivo.ToStringAnoLectivo(False), .Projeto = cert.Descricao, .Dominio = cert.Dominio})
                    Next
                End If

                Dim registosAprendizagemIntegradaConteudosLingua = RegistoAprendizagemIntegradaConteudosLinguaFactory.Get(idAluno, ano)
                If registosAprendizagemIntegradaConteudosLingua IsNot Nothing AndAlso registosAprendizagemIntegradaConteudosLingua.Any() Then
                    For Each cert In registosAprendizagemIntegradaConteudosLingua
                        ' Ano is looked up by the record's own AnoLetivo, not by the loop's year.
                        dados.LinhasRegistoAprendizagemIntegradaConteudosLingua.Add(New Relatorios.Alunos.EB230.RegistoAprendizagemIntegradaConteudosLingua() With {.AnoLetivo = cert.AnoLetivo.ToStringAnoLectivo(False), .Projeto = cert.Descricao, .Disciplina = cert.Disciplina, .Ano = Dictionaries.Try(anoEscolaridadeGroup, cert.AnoLetivo), .MencaoQualitativa = cert.MencaoQualitativa})
                    Next
                End If


            Next

            ' Callers must handle Nothing when none of the three lists received any row.
            If Not dados.TemRegistoAprendizagemIntegradaConteudosLingua AndAlso
                    Not dados.TemRegistoCertificadoAluno AndAlso
                    Not dados.TemRegistoCidadaniaDesenvolvimento Then Return Nothing


            Dim aluno = New IdentAluno(idAluno)

            ' The footer data comes from the class given by idTurma, not from the student.
            Dim dadosRelatorio = Helper.GetFooterDataPautaFrequencia(idTurma)

            ' The report is rendered from a single Dados object that holds all the collected rows.
            Return New Relatorios.Alunos.EB230(
                    New Relatorios.Alunos.EB230.Construtor() With
                    {
                        .IDRelatorio = nomeReduzidoRelatorio,
                        .NomeAluno = aluno.Nome,
                        .TipoDocumento = (New Z_TipoIdentificacao(aluno.Id_TipoDocIdent)).Designacao,
                        .NumeroDocumento = aluno.OutroDocIdent.ToString(),
                        .OrgaoGestao = dadosRelatorio.OrgaoGestao,
                        .NomeOrgaoGestao = dadosRelatorio.NomeOrgaoGestao
                    }).ToReport(New List(Of Relatorios.Alunos.EB230.Dados) From {dados})

        End Function

    End Class

End Namespace
