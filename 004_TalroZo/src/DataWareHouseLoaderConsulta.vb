' Builds per-student grade evolution records for one school year from the warehouse, then replaces
' that year's stored records with them. CalculaEstatisticaParaConsultaV2 walks students grouped by
' level and then by class and teaching type. GetPeriodosPrincipaisByOrg decides which periods each
' class's organization type gets. For each student and period it collects the student's discipline
' rates beside class and year averages and serializes them into an EvolucaoAlunoConsulta. All
' records are written in one transaction once every record has been built.
Imports DW
Imports DW.Entities
Imports Newtonsoft.Json
Imports InovarDal.ImagensOrmModel
Imports InovarDal.ImagensDataConnection
Imports System.Data
Imports SubSonic
Imports ServiceStack.OrmLite
Imports ServiceStack.Text
Imports ServiceStack
Imports System.Linq.Expressions
Imports TalroZo.ImagensService

Public Class DataWareHouseLoaderConsulta

    ''' <summary>
    ''' Organization types absent from this map get no records at all, because their classes are
    ''' skipped below.
    ''' </summary>
    Private Shared Function GetPeriodosPrincipaisByOrg() As Dictionary(Of TipoOrganizacao, List(Of PeriodsEnum))

        Dim periodosProOrganizacao As New Dictionary(Of TipoOrganizacao, List(Of PeriodsEnum))

        periodosProOrganizacao(TipoOrganizacao.QLIQ) = {PeriodsEnum.Period1, PeriodsEnum.Period2, PeriodsEnum.Period3}.ToList()
        periodosProOrganizacao(TipoOrganizacao.IPSS) = {PeriodsEnum.Period1, PeriodsEnum.Period3}.ToList()
        periodosProOrganizacao(TipoOrganizacao.EB23S) = {PeriodsEnum.Period1, PeriodsEnum.Period2, PeriodsEnum.AnnualPeriod1, PeriodsEnum.Period3}.ToList()

        Return periodosProOrganizacao
    End Function

    Friend Shared Sub CalculaEstatisticaParaConsultaV2(anoLetivo As Integer, dw As WareHouse)

        Dim evolucoes As New List(Of EvolucaoAlunoConsulta)()
        Dim periodosProOrganizacao = GetPeriodosPrincipaisByOrg()

        ' Keeps one Student per number, class and teaching type, so a student listed several times
        ' in the same enrolment counts once in the class averages.
        Dim alunosUnicos = dw.Students.GroupBy(Function(x) New With {Key x.Number, Key x.Matricula.IDClasse, Key x.Matricula.Tipo}).Select(Function(x) x.First())

        For Each grp In alunosUnicos.GroupBy(Function(x) x.Matricula.LevelID)
            ' Year-level population used for the year averages, taken from the warehouse rather
            ' than from the deduplicated list.
            Dim alunosDoAnoLetivo = dw.GetAlunosDoAno(LevelEnum.GetLevelByID(grp.Key))


            For Each classes In grp.GroupBy(Function(x) New With {Key x.Matricula.IDClasse, Key x.Matricula.Tipo})
                Dim periodos As List(Of PeriodsEnum)
                Dim idClasse As String = classes.Key.IDClasse
                Dim tipoDeEnsino As TipoEnsino = classes.Key.Tipo

                ' The first student's organization stands for the whole class group, and a class
                ' whose type has no period list is skipped.
                Dim org = classes.First.Organizacao
                If Not periodosProOrganizacao.ContainsKey(org) Then
                    Continue For
                Else
                    periodos = periodosProOrganizacao(org)
                End If
                Dim appItem As Integer
                ' Unlisted teaching types fall back to the same appItem as Ensino.
                Select Case tipoDeEnsino

                    Case TipoEnsino.Ensino
                        appItem = 2
                    Case TipoEnsino.Extracurriculares
                        appItem = 1
                    Case TipoEnsino.Tutoria
                        appItem = 8
                    Case TipoEnsino.healthyeating
                        appItem = 14
                    Case Else
                        appItem = 2
                End Select
                Dim alunosCalculo As List(Of Student) = classes.ToList()
                For Each itm In alunosCalculo

                    Dim numero As String = itm.Number
                    Dim disciplinas As New Dictionary(Of String, String)

                    ' Only disciplines tied to this class are kept, in Ordem order; a repeated
                    ' name yields a single entry holding the last abbreviation.
                    For Each disciplina In (From disc In itm.Disciplinas Where disc.IDTurma = CInt(idClasse) Order By disc.Ordem Select disc)
                        disciplinas(disciplina.Nome) = disciplina.Sigla
                    Next


                    For Each periodo In periodos

                        Dim periodoCalculo As PeriodsEnum = periodo
                        ' AnnualPeriod1 is stored as period 0 and every other period as its enum
                        ' value, while periodoCalculo keeps the enum for the rate lookups.
                        Dim periodoNumero As Integer = periodo
                        Select Case periodoNumero
                            Case PeriodsEnum.AnnualPeriod1
                                periodoNumero = 0
                        End Select

                        Dim nota As New NotasAluno()
                        Dim medias As New List(Of Double)
                        Dim mediasTurma As New List(Of Double)
                        Dim mediasAno As New List(Of Double)
                        Dim DiscNt As New List(Of String)


                        For Each d In disciplinas
                            Dim rate As Double = itm.GetDisciplineRate(periodoCalculo, d.Key)
                            ' A rate of 0 counts as no grade, so the discipline is left out. The
                            ' three average lists only grow together and so stay aligned index by
                            ' index.
                            If rate = 0 Then
                                DiscNt.Add(d.Key)
                            Else
                                medias.Add(rate)
                                ' Averages are rounded to two decimals by formatting and
                                ' converting back, so 13.456 becomes 13.46.
                                Dim mediatu As Double = alunosCalculo.MediaNotasNumericas(d.Key, periodoCalculo).ToString("0.00")
                                Dim mediaAno As Double = alunosDoAnoLetivo.MediaNotasNumericas(d.Key, periodoCalculo).ToString("0.00")
                                mediasTurma.Add(mediatu)
                                mediasAno.Add(mediaAno)
                            End If
                        Next

                        ' Except keeps the order of the discipline keys, so these names line up
                        ' index by index with medias.
                        Dim indexDisciplinasComMedias = disciplinas.Select(Function(x) x.Key).Except(DiscNt).ToList()

                        Dim disciplinasbrr As New List(Of String)
                        For Each disciplina In indexDisciplinasComMedias
                            disciplinasbrr.Add(disciplinas(disciplina))
                        Next

                        nota.Disciplinas = indexDisciplinasComMedias.ToArray()
                        nota.DisciplinasAbreviaturas = disciplinasbrr.ToArray()
                        nota.DadosAluno.Nome = "Nota Aluno"
                        nota.DadosAluno.Medias = medias.ToArray()
                        nota.DadosTurma.Nome = "Média Turma"
                        nota.DadosTurma.Medias = mediasTurma.ToArray()
                        nota.DadosAno.Nome = "Média Ano"
                        nota.DadosAno.Medias = mediasAno.ToArray()

                        Dim evolucaoAluno As New EvolucaoAlunoConsulta
                        evolucaoAluno.anoLetivo = anoLetivo
                        ' The whole NotasAluno is stored as one JSON text rather than as separate
                        ' columns.
                        evolucaoAluno.dados = nota.ToJson()
                        evolucaoAluno.idTurma = idClasse
                        evolucaoAluno.numeroProcesso = numero
                        evolucaoAluno.periodo = periodoNumero

                        evolucaoAluno.appItem = appItem

                        evolucoes.Add(evolucaoAluno)
                    Next

                Next


            Next

        Next

        Dim util As New GLOBAL_.UtilService()
        Try
            Using DbEdu As IDbConnection = DBFactory.OpenDbConnection()
                Using trans As IDbTransaction = DbEdu.OpenTransaction()

                    ' Every row for this school year is removed first, so a rerun replaces rather
                    ' than adds, and the delete commits together with the inserts.
                    DbEdu.Delete(Of EvolucaoAlunoConsulta)(Function(x) x.anoLetivo = anoLetivo)

                    ' Records are inserted in lists that GetSplittedList splits with a size of
                    ' 1000.
                    For Each item In util.GetSplittedList(evolucoes, 1000)
                        DbEdu.InsertAll(item)
                    Next

                    trans.Commit()
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try

    End Sub

End Class
