Imports TalroZo.DataWareHouseV2
Imports DW
Imports DW.Entities
Imports InovarDal
Imports MilaLia.Core.[Shared]
Imports TalroZo.DALDTOs

''' <summary>
''' What both warehouse loaders (the root DataWareHouseLoader and DataWareHouseLoaderV2) and the
''' vocational loader share: a student's registration and the behaviour records of enrolments.
''' </summary>
Friend NotInheritable Class DataWareHouseLoaderCommon

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gives the student the registration of the enrolment row: levelID the year, nivelID the
    ''' level, situation dated situationDate; the school's name comes from the mapper.
    ''' </summary>
    Public Shared Sub AddRegistration(student As Student, reg As LoaderHelperDataStructs.DadosAluno, tipo As TipoEnsino,
                                      levelID As Integer, nivelID As Integer, situation As RegistrationSituationEnum,
                                      situationDate As Date, mapper As LoaderMapper)
        student.AddRegistration(situation, situationDate, reg.DataMatricula, levelID, reg.PK_Turma, reg.Turma,
                                mapper.GetEscola(reg.PK_Escola), nivelID, reg.IDCurriculo, reg.Curriculo, reg.Transita,
                                reg.TemComputador.GetValueOrDefault(), reg.TemInternet.GetValueOrDefault(), reg.GetEscalaoAse,
                                tipo, reg.NEE, reg.CEI, reg.MISI, reg.PIEF, reg.PCA, reg.ReduzTurma <> 0, reg.UsaTransporte,
                                reg.EscalaoAbonoFamilia, reg.EnsinoArticulado, reg.AEC, reg.OrdemNaTurma)
    End Sub

    ''' <summary>
    ''' The behaviour records that the application app gave the enrolments (in batches), each
    ''' distinct record once; finais keeps only the graded ones (a Grau set).
    ''' </summary>
    Public Shared Function GetComportamentos(finais As Boolean, app As AppItem, idsMatriculas As List(Of List(Of Integer))) As List(Of DTOFinalPeriodoComportamentoDWH)
        Dim result As New List(Of DTOFinalPeriodoComportamentoDWH)
        If idsMatriculas Is Nothing Then Return result

        For Each ids In idsMatriculas.Where(Function(x) x.Any())
            Dim q = DALIDENT.DB.Select(SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.DataColumn, "Data"),
                                       SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.GrauColumn, "Grau"),
                                       SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_MatriculaColumn, "PK_Matricula"),
                                       SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_TurmaColumn, "PK_Turma"),
                                       SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.AplicacaoOrigemColumn, "AplicacaoOrigem"),
                                       SubsonicExtensions.Group(DALIDENT.MatriculaComportamentoAluno.Fk_DisciplinaColumn, "PK_Disciplina")) _
                .From(DALIDENT.MatriculaComportamentoAluno.Schema) _
                .Where(DALIDENT.MatriculaComportamentoAluno.Columns.Fk_Matricula).In(ids) _
                .And(DALIDENT.MatriculaComportamentoAluno.Columns.AplicacaoOrigem).IsEqualTo(CInt(app))
            If finais Then q = q.And(DALIDENT.MatriculaComportamentoAluno.Columns.Grau).IsNotNull()
            result.AddRange(q.ExecuteTypedList(Of DTOFinalPeriodoComportamentoDWH)())
        Next

        Return result
    End Function

    ''' <summary>
    ''' For each class of the records, the behaviour grades its configuration (in the
    ''' application app) counts as positive; classes without a configuration get no key.
    ''' </summary>
    Public Shared Function GetGrausComportamentoPositivosPorTurma(app As AppItem, comportamentos As List(Of DTOFinalPeriodoComportamentoDWH)) As Dictionary(Of Integer, List(Of Integer))
        Dim result As New Dictionary(Of Integer, List(Of Integer))
        If comportamentos Is Nothing OrElse Not comportamentos.Any() Then Return result

        Dim loader As New DadosExtraTurmasLoader(app)
        For Each turmaID In comportamentos.Select(Function(x) x.PK_Turma).Distinct()
            Dim config = loader.GetConfigTurma(turmaID).Comportamento
            If config Is Nothing OrElse config.Graus Is Nothing Then Continue For
            result(turmaID) = config.Graus.Where(Function(x) x.Positiva).Select(Function(x) x.Grau).ToList()
        Next

        Return result
    End Function

End Class
