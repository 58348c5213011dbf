Namespace DALDTOs

    ''' <summary>
    ''' A goal (Meta) of a level and discipline.
    ''' </summary>
    Public Class DtoMetas
        Public Property IdMeta As Integer
        Public Property IdNivelEnsino As Integer
        Public Property IdDisciplina As Integer
        Public Property Descricao As String

        Public Sub New(idMeta As Integer, idNivelEnsino As Integer, idDisciplina As Integer, descricao As String)
            Me.IdMeta = idMeta
            Me.IdNivelEnsino = idNivelEnsino
            Me.IdDisciplina = idDisciplina
            Me.Descricao = descricao
        End Sub
    End Class

    ''' <summary>
    ''' A descriptor of the annual plan: its domain, content and descriptor, with their names.
    ''' </summary>
    Public Class DtoPlanificacaoAnual
        Public Property IdDominio As Integer
        Public Property IdConteudo As Integer
        Public Property IdDescritor As Integer
        Public Property IdNivelEnsino As Integer
        Public Property IdDisciplina As Integer
        Public Property NomeDominio As String
        Public Property NomeDescritor As String
        Public Property NomeConteudo As String
        Public Property IdAnosDescritor As Integer

        Public Sub New(idDominio As Integer, idConteudo As Integer, idDescritor As Integer, idNivelEnsino As Integer, idDisciplina As Integer,
                       nomeDominio As String, nomeDescritor As String, nomeConteudo As String, idAnosDescritor As Integer)
            Me.IdDominio = idDominio
            Me.IdConteudo = idConteudo
            Me.IdDescritor = idDescritor
            Me.IdNivelEnsino = idNivelEnsino
            Me.IdDisciplina = idDisciplina
            Me.NomeDominio = nomeDominio
            Me.NomeDescritor = nomeDescritor
            Me.NomeConteudo = nomeConteudo
            Me.IdAnosDescritor = idAnosDescritor
        End Sub
    End Class

    ''' <summary>
    ''' A descriptor of the monthly plan, with the months it is planned in.
    ''' </summary>
    Public Class DtoPlanificacaoMensal
        Inherits DtoPlanificacaoAnual
        Public Property ListaMeses As List(Of DtoMesesDescritores)
        Public Property NomeDisciplina As String
        Public Property IdAno As Integer

        Public Sub New(idDominio As Integer, idConteudo As Integer, idDescritor As Integer, idNivelEnsino As Integer, idDisciplina As Integer,
                       nomeDominio As String, nomeDescritor As String, nomeConteudo As String, idAnosDescritor As Integer,
                       listaMeses As List(Of DtoMesesDescritores), nomeDisciplina As String, idAno As Integer)
            MyBase.New(idDominio, idConteudo, idDescritor, idNivelEnsino, idDisciplina, nomeDominio, nomeDescritor, nomeConteudo, idAnosDescritor)
            Me.ListaMeses = listaMeses
            Me.NomeDisciplina = nomeDisciplina
            Me.IdAno = idAno
        End Sub
    End Class

    ''' <summary>
    ''' A descriptor of the weekly plan of one monthly plan, with the days the class planned it on.
    ''' </summary>
    Public Class DtoPlanificacaoSemanal
        Public Property IdDominio As Integer
        Public Property IdConteudo As Integer
        Public Property IdDescritor As Integer
        Public Property IdNivelEnsino As Integer
        Public Property IdDisciplina As Integer
        Public Property NomeDominio As String
        Public Property NomeDescritor As String
        Public Property NomeConteudo As String
        Public Property IdPlanificacaoMensal As Integer
        Public Property ListaDias As List(Of DtoDiasPlanificacaoSemanal)
        Public Property IdAnosDescritor As Integer

        Public Sub New(idDominio As Integer, idConteudo As Integer, idDescritor As Integer, idNivelEnsino As Integer, idDisciplina As Integer,
                       nomeDominio As String, nomeDescritor As String, nomeConteudo As String, idPlanificacaoMensal As Integer,
                       listaDias As List(Of DtoDiasPlanificacaoSemanal), idAnosDescritor As Integer)
            Me.IdDominio = idDominio
            Me.IdConteudo = idConteudo
            Me.IdDescritor = idDescritor
            Me.IdNivelEnsino = idNivelEnsino
            Me.IdDisciplina = idDisciplina
            Me.NomeDominio = nomeDominio
            Me.NomeDescritor = nomeDescritor
            Me.NomeConteudo = nomeConteudo
            Me.IdPlanificacaoMensal = idPlanificacaoMensal
            Me.ListaDias = listaDias
            Me.IdAnosDescritor = idAnosDescritor
        End Sub
    End Class

    ''' <summary>
    ''' A weekly-plan descriptor over several months: the monthly plan of each month (key: month).
    ''' </summary>
    Public Class DtoPlanificacaoSemanalNew
        Inherits DtoPlanificacaoSemanal
        Public Property DicionarioMesIDPlanificacao As Dictionary(Of Integer, Integer)

        Public Sub New(idDominio As Integer, idConteudo As Integer, idDescritor As Integer, idNivelEnsino As Integer, idDisciplina As Integer,
                       nomeDominio As String, nomeDescritor As String, nomeConteudo As String, idPlanificacaoMensal As Integer,
                       listaDias As List(Of DtoDiasPlanificacaoSemanal), idAnosDescritor As Integer, dicionarioMesIDPlanificacao As Dictionary(Of Integer, Integer))
            MyBase.New(idDominio, idConteudo, idDescritor, idNivelEnsino, idDisciplina, nomeDominio, nomeDescritor, nomeConteudo, idPlanificacaoMensal, listaDias, idAnosDescritor)
            Me.DicionarioMesIDPlanificacao = dicionarioMesIDPlanificacao
        End Sub
    End Class

    ''' <summary>
    ''' The assessment of a month in the nursery monitoring, with the assessment of each day.
    ''' </summary>
    Public Class DtoAvaliacaoDoMes
        Public Property IdAvalicaoMes As Integer
        Public Property SiglaAvaliacaoMes As String = ""
        Public Property ListDtosAvaliacaoDias As New List(Of DtoAvalicoesDias)
    End Class

    ''' <summary>
    ''' The share of goals to reach in a school year of a level and discipline.
    ''' </summary>
    Public Class DtoMetasPercentagem
        Public Property IdMeta As Integer
        Public Property IdNivel As Integer
        Public Property IdAno As Integer
        Public Property IdDisciplina As Integer
        Public Property PercentagemMeta As Integer
        Public Property NomeAno As String

        Public Sub New(idMetaPercentagem As Integer, idNivelEnsino As Integer, idAno As Integer, idDisciplina As Integer, percentagem As Integer, nomeAno As String)
            Me.IdMeta = idMetaPercentagem
            Me.IdNivel = idNivelEnsino
            Me.IdAno = idAno
            Me.IdDisciplina = idDisciplina
            Me.PercentagemMeta = percentagem
            Me.NomeAno = nomeAno
        End Sub
    End Class

    ''' <summary>
    ''' How expected results relate to goals in a level: by level alone or by level and discipline.
    ''' </summary>
    Public Class DtoRelacionamentosResultadosMetas
        Public Property IdRelacaoResultados As Integer
        Public Property IdNivelEnsino As Integer
        Public Property IdDisciplina As Integer
        Public Property RelacionaSoComNivelEnsino As Boolean

        Public Sub New(idRelacionamento As Integer, idNivelEnsino As Integer, idDisciplina As Integer, soUsaNivelDeEnsino As Boolean)
            Me.IdRelacaoResultados = idRelacionamento
            Me.IdNivelEnsino = idNivelEnsino
            Me.IdDisciplina = idDisciplina
            Me.RelacionaSoComNivelEnsino = soUsaNivelDeEnsino
        End Sub
    End Class

    ''' <summary>
    ''' The date a student reached an expected result (empty when not reached).
    ''' </summary>
    Public Class DtoResultadosEsperadosDataAluno
        Public Property IdResultadosDatas As Integer
        Public Property IdAluno As Integer
        Public Property IdResultadosEsperados As Integer
        Public Property AnoLectivo As Integer
        Public Property Data As String
        Public Property NomeResultadoEsperado As String

        Public Sub New(idResultadoData As Integer, idAluno As Integer, idResultado As Integer, anoLectivo As Integer, data As String)
            Me.IdResultadosDatas = idResultadoData
            Me.IdAluno = idAluno
            Me.IdResultadosEsperados = idResultado
            Me.AnoLectivo = anoLectivo
            Me.Data = data
        End Sub
    End Class

    ''' <summary>
    ''' An expected result of a discipline in a level.
    ''' </summary>
    Public Class DtoResultadosEsperadosDisciplina
        Public Property IdResultadoEsperado As Integer
        Public Property NomeResultado As String
        Public Property IdDisciplina As Integer
        Public Property IdNivelEnsino As Integer

        Public Sub New(idResultado As Integer, descricao As String, idDisciplina As Integer, idNivelEnsino As Integer)
            Me.IdResultadoEsperado = idResultado
            Me.NomeResultado = descricao
            Me.IdDisciplina = idDisciplina
            Me.IdNivelEnsino = idNivelEnsino
        End Sub
    End Class

    ''' <summary>
    ''' A student of a class with the expected results of his level (dated when he reached them).
    ''' </summary>
    Public Class DtoAlunoComResultadosEsperados
        Public Property PK_Aluno As Integer
        Public Property LResultadosEsperados As List(Of DtoResultadosEsperadosDataAluno)

        ''' <summary>
        ''' The share of expected results reached (those with a date), as a whole percentage
        ''' ("60%" for 3 of 5); "0%" when there are none.
        ''' </summary>
        Public ReadOnly Property PecentagemAlcancada As String
            Get
                Dim total = LResultadosEsperados.Count
                If total = 0 Then Return "0%"
                Dim alcancados = LResultadosEsperados.Where(Function(x) x.Data <> "").Count
                Return CInt(Math.Round(alcancados * 100 / total, MidpointRounding.AwayFromZero)) & "%"
            End Get
        End Property

        Public Sub New(aluno As DTOAlunoDaTurmaEDisciplina, resultados As List(Of DtoResultadosEsperadosDataAluno))
            PK_Aluno = aluno.PK_Aluno
            LResultadosEsperados = resultados
        End Sub
    End Class

    ''' <summary>
    ''' A teacher of a class with the disciplines he teaches in it.
    ''' </summary>
    Public Class DtoProfessorTurma
        Public Property IdProfessor As Integer
        Public Property Nome As String
        Public Property IdTurma As Integer
        Public Property Disciplinas As List(Of DTODisciplinas)

        Public Sub New(idProfessor As Integer, nome As String, idTurma As Integer, disciplinas As List(Of DTODisciplinas))
            Me.IdProfessor = idProfessor
            Me.Nome = nome
            Me.IdTurma = idTurma
            Me.Disciplinas = disciplinas
        End Sub
    End Class

    ''' <summary>
    ''' A resource of the record book.
    ''' </summary>
    Public Class DtoRecursos
        Public Property IdRecurso As Integer
        Public Property Descricao As String

        Public Sub New(idRecurso As Integer, descricao As String)
            Me.IdRecurso = idRecurso
            Me.Descricao = descricao
        End Sub
    End Class

    ''' <summary>
    ''' A resource used in a lesson slot of the planning (RecursosDiasTempos).
    ''' </summary>
    Public Class DTORecursoPlanificacao
        Public Property IdRecursoDia As Integer
        Public Property IdDiasTemposLectivos As Integer
        Public Property IdRecurso As Integer
        Public Property Descricao As String
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        Public Sub New(idRecursoDia As Integer, idDiasTemposLectivos As Integer, idRecurso As Integer, descricao As String)
            Me.IdRecursoDia = idRecursoDia
            Me.IdDiasTemposLectivos = idDiasTemposLectivos
            Me.IdRecurso = idRecurso
            Me.Descricao = descricao
        End Sub
    End Class

    ''' <summary>
    ''' The activities of a lesson slot of the planning (DiasTemposLectivos).
    ''' </summary>
    Public Class DTOAtividadePlanificacao
        Public Property IdDiasTemposLectivos As Integer
        Public Property Texto As String
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property IDSumario As Integer

        Public Sub New(idDiasTemposLectivos As Integer, texto As String, horaInicio As String, horaTermo As String, idSumario As Integer)
            Me.IdDiasTemposLectivos = idDiasTemposLectivos
            Me.Texto = texto
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.IDSumario = idSumario
        End Sub
    End Class

    ''' <summary>
    ''' A resource used in a lesson slot of the goals planning (DescritorMetaTempoLetivoRecurso).
    ''' </summary>
    Public Class DtoRecursoDiaMetas
        Public Property PK_RecursoDia As Integer
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property FK_Recurso As Integer
        Public Property FK_Turma As Integer
        Public Property DiaDoAno As Date
        Public Property Descricao As String

        Public Sub New(idRecursoDia As Integer, horaInicio As String, horaTermo As String, idRecurso As Integer, idTurma As Integer, diaDoAno As Date, descricao As String)
            Me.PK_RecursoDia = idRecursoDia
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.FK_Recurso = idRecurso
            Me.FK_Turma = idTurma
            Me.DiaDoAno = diaDoAno
            Me.Descricao = descricao
        End Sub
    End Class

    ''' <summary>
    ''' A record of a student's portfolio on a descriptor.
    ''' </summary>
    Public Class DtoPortfolioAluno
        Public Property IdPortfolioAluno As Integer
        Public Property IdAluno As Integer
        Public Property IdNivelDeEnsino As Integer
        Public Property IdAnoEscolar As Integer
        Public Property IdDescritor As Integer
        Public Property RegistoDeObservacoes As String
        Public Property Data As Date
        Public Property IdDisciplina As Integer
        Public Property Anexos As List(Of DtoFicheirosPortfolioAluno)

        Public Sub New(idPortfolio As Integer, idAluno As Integer, idNivelDeEnsino As Integer, idAnoEscolar As Integer, idDescritor As Integer, registoDeObservacoes As String, data As Date)
            Me.IdPortfolioAluno = idPortfolio
            Me.IdAluno = idAluno
            Me.IdNivelDeEnsino = idNivelDeEnsino
            Me.IdAnoEscolar = idAnoEscolar
            Me.IdDescritor = idDescritor
            Me.RegistoDeObservacoes = registoDeObservacoes
            Me.Data = data
        End Sub
    End Class

    ''' <summary>
    ''' A grade of the goals monitoring of a level and school year.
    ''' </summary>
    Public Class AvaliadoresMetas
        Public Property ID As Integer
        Public Property Designacao As String
        Public Property Sigla As String
        Public Property IDNivel As Integer
        Public Property AnoLetivo As Integer
        Public Property Ordem As Integer
        Public Property Positiva As Boolean
    End Class

    ''' <summary>
    ''' Lessons planned and given to a student in the record book and his absences: FaltasAlunos
    ''' (type 4), FaltasAlunoFalta (type 1) and FaltasAlunoSemAvaliacao (type 2).
    ''' </summary>
    Public Class DTOAulasEFaltasAlunoCaderneta
        Public Property AulasPrevistas As Integer
        Public Property AulasDadas As Integer
        Public Property FaltasAlunos As Integer
        Public Property FaltasAlunoFalta As Integer
        Public Property FaltasAlunoSemAvaliacao As Integer

        Public ReadOnly Property FaltasTotais As Integer
            Get
                Return FaltasAlunos + FaltasAlunoFalta + FaltasAlunoSemAvaliacao
            End Get
        End Property

        ''' <summary>
        ''' Lessons given minus all absences, floored at zero.
        ''' </summary>
        Public ReadOnly Property AulasAssistidas As Integer
            Get
                Return Math.Max(0, AulasDadas - FaltasTotais)
            End Get
        End Property

        Public Sub New(aulasPrevistas As Integer, aulasDadas As Integer, faltasAlunos As Integer, faltasAlunoFalta As Integer, faltasAlunoSemAvaliacao As Integer)
            Me.AulasPrevistas = aulasPrevistas
            Me.AulasDadas = aulasDadas
            Me.FaltasAlunos = faltasAlunos
            Me.FaltasAlunoFalta = faltasAlunoFalta
            Me.FaltasAlunoSemAvaliacao = faltasAlunoSemAvaliacao
        End Sub
    End Class

    ''' <summary>
    ''' The lessons planned, given and attended of an enrolment in a term (final counts).
    ''' </summary>
    Public Class DtoPrevistasEDadasCadernetaFinais
        Public Property IdPrevistasDadas As Integer
        Public Property IdMatricula As Integer
        Public Property Periodo As Integer
        Public Property AulasDadas As Integer
        Public Property AulasPrevistas As Integer
        Public Property AulasAssistidas As Integer

        Public Sub New(idPrevistasDadas As Integer, idMatricula As Integer, periodo As Integer, aulasDadas As Integer, aulasPrevistas As Integer, aulasAssistidas As Integer)
            Me.IdPrevistasDadas = idPrevistasDadas
            Me.IdMatricula = idMatricula
            Me.Periodo = periodo
            Me.AulasDadas = aulasDadas
            Me.AulasPrevistas = aulasPrevistas
            Me.AulasAssistidas = aulasAssistidas
        End Sub
    End Class

    ''' <summary>
    ''' The interim counterpart of DtoPrevistasEDadasCadernetaFinais.
    ''' </summary>
    Public Class DtoPrevistasEDadasCadernetaIntercalares
        Inherits DtoPrevistasEDadasCadernetaFinais

        Public Sub New(idPrevistasDadas As Integer, idMatricula As Integer, periodo As Integer, aulasDadas As Integer, aulasPrevistas As Integer, aulasAssistidas As Integer)
            MyBase.New(idPrevistasDadas, idMatricula, periodo, aulasDadas, aulasPrevistas, aulasAssistidas)
        End Sub
    End Class

    ''' <summary>
    ''' A lesson slot of the day in the record book: the timetable lessons, the planned descriptors,
    ''' activities and resources of the slot.
    ''' </summary>
    Public Class DTOHorarioPlanificacaoCaderneta
        Public Property ListaHorario As List(Of DTOHorario)
        Public Property ListaDescritores As List(Of DtoDescritorePlanificacao)
        Public Property ListaAtividades As List(Of DTOAtividadePlanificacao)
        Public Property ListaRecursos As List(Of DTORecursoPlanificacao)
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property DataInicio As DateTime
        Public Property DataTermo As DateTime
        Public Property Mes As Integer
        Public Property Periodo As Integer

        Public Sub New(listaHorario As List(Of DTOHorario), listaDescritores As List(Of DtoDescritorePlanificacao), listaAtividades As List(Of DTOAtividadePlanificacao),
                       listaRecursos As List(Of DTORecursoPlanificacao), horaInicio As String, horaTermo As String, dataInicio As DateTime, dataTermo As DateTime, mes As Integer, periodo As Integer)
            Me.ListaHorario = listaHorario
            Me.ListaDescritores = listaDescritores
            Me.ListaAtividades = listaAtividades
            Me.ListaRecursos = listaRecursos
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.DataInicio = dataInicio
            Me.DataTermo = dataTermo
            Me.Mes = mes
            Me.Periodo = periodo
        End Sub
    End Class

    ''' <summary>
    ''' A lesson slot of a day of the record book.
    ''' </summary>
    Public Class DtoHorarioDiarioCaderneta
    End Class

    ''' <summary>
    ''' A lesson slot of a day of the goals planning: its lessons, activities and resources.
    ''' </summary>
    Public Class DtoHorarioDiarioCadernetaMetas
        Public Property AulasDoTempo As New DtoHorarioDatasCaderneta
        Public Property Actividades As DTOAtividadesMetas
        Public Property ListaRecursosTempo As New List(Of DtoRecursoDiaMetas)
    End Class

    Namespace Horarios
        ''' <summary>
        ''' A lesson slot of the day in the goals planning: the timetable lessons, the planned goals,
        ''' activities and resources of the slot.
        ''' </summary>
        Public Class DTOHorarioPlanificacaoCadernetaMetas
            Public Property ListaHorario As List(Of DTOHorario)
            Public Property ListaMetas As List(Of DtoTemposPlanificacaoDiariaMetas)
            Public Property ListaAtividades As List(Of DTOAtividadesMetas)
            Public Property ListaRecursos As List(Of DtoRecursoDiaMetas)
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property DataInicio As DateTime
            Public Property DataTermo As DateTime
            Public Property Mes As Integer
            Public Property Periodo As Integer

            Public Sub New(listaHorario As List(Of DTOHorario), listaMetas As List(Of DtoTemposPlanificacaoDiariaMetas), listaAtividades As List(Of DTOAtividadesMetas),
                           listaRecursos As List(Of DtoRecursoDiaMetas), horaInicio As String, horaTermo As String, dataInicio As DateTime, dataTermo As DateTime, mes As Integer, periodo As Integer)
                Me.ListaHorario = listaHorario
                Me.ListaMetas = listaMetas
                Me.ListaAtividades = listaAtividades
                Me.ListaRecursos = listaRecursos
                Me.HoraInicio = horaInicio
                Me.HoraTermo = horaTermo
                Me.DataInicio = dataInicio
                Me.DataTermo = dataTermo
                Me.Mes = mes
                Me.Periodo = periodo
            End Sub
        End Class
    End Namespace

End Namespace
