' Builds, for one teacher, the lists of activities that a lesson summary can be recorded against:
' classes (Aulas), non-teaching roles (Cargos) and support sessions (Apoios). GetAtividadesAll
' first resolves the active regular school year and, only when those subsystems exist, the
' professional and recurrent years. It then calls the helper functions and appends the
' professional roles and support to the regular lists. Each helper turns rows from a data service
' into SumarioPesquisaParametros through the model's factory methods. When a subsystem is absent,
' its year stays 0, and that zero is still passed to the class lookup.
Imports TalroZo.AppServices.Models
Imports TalroZo.DALDTOs

Namespace AppServices.InovarApp
Public Class SumariosAtividadesProfessor


    Public Shared Function GetAtividadesAll(idEscola As Integer, idProfessor As Integer) As AppServices.Models.SumariosAtividadesProfessor
        Dim result As New AppServices.Models.SumariosAtividadesProfessor

        ' The regular year and its start date come from this lookup, which is called with school 0
        ' rather than idEscola. The start date is later forwarded to the class query as
        ' inicio1Periodo.
        Dim DatasAno = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(0, ModalidadeDeEnsino.Regular, MilaLia.Core.[Shared].AppItem.Alunos)
        Dim AnoLetivo = DatasAno.AnoLectivo
        Dim temProfissional As Boolean = SubSistema.TemProfissional(False)
        Dim AnoLetivoProfissional As Integer = 0
        ' Stays False unless the professional subsystem exists, so the class query then runs
        ' without the curricular-year setting.
        Dim ProfissionalAnoCurricular As Boolean


        If temProfissional Then
            AnoLetivoProfissional = GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(idEscola, ModalidadeDeEnsino.Profissional, MilaLia.Core.[Shared].AppItem.Profissional)
            ' Reads the professional configuration with argument 1, independent of idEscola.
            ProfissionalAnoCurricular = GalmelioApp.GalmelioAppHelper.GetConfigsProfissional(1).AnoCurricular123
        End If

        Dim temRecorrente As Boolean = SubSistema.TemRecorrente
        Dim AnoLetivoRecorrente As Integer = 0
        If temRecorrente Then
            AnoLetivoRecorrente = GLOBAL_.AnoLetivoService.GetAnoLectivoAtivo(idEscola, ModalidadeDeEnsino.Recorrente, MilaLia.Core.[Shared].AppItem.Recorrente)
        End If


        'Aulas
        result.Aulas = GetAtividadesAulas(idProfessor, AnoLetivo, AnoLetivoProfissional, AnoLetivoRecorrente, DatasAno.Inicio, ProfissionalAnoCurricular)

        'Cargos
        result.Cargos = GetAtividadesNaoLetivasRegular(idEscola, idProfessor, AnoLetivo)

        'Apoio
        result.Apoios = GetAtividadesApoioRegular(idProfessor, AnoLetivo)


        ' Professional roles and support are merged into the regular lists only here. The Any
        ' checks skip AddRange when nothing came back.
        If temProfissional Then
            'cargos 
            Dim AtividadesCargoProfissional = GetAtividadesNaoLetivasProfissional(idEscola, idProfessor, AnoLetivoProfissional)
            If AtividadesCargoProfissional.Any Then result.Cargos.AddRange(AtividadesCargoProfissional)

            'apoio
            Dim AtividadesApoioProfissional = GetAtividadesApoiosProfissional(idProfessor, AnoLetivoProfissional)
            If AtividadesApoioProfissional.Any Then result.Apoios.AddRange(AtividadesApoioProfissional)
        End If


        ' Sorting happens after the merge, so regular and professional roles interleave
        ' alphabetically by description. Apoios are left in the order they were fetched, and Aulas
        ' arrive already sorted by their own key.
        If result.Cargos.Any Then
            result.Cargos = result.Cargos.OrderBy(Function(x) x.Descricao).ToList
        End If


        Return result
    End Function

#Region "GetAtividadesAulas"


    Friend Shared Function GetAtividadesAulas(idProfessor As Integer,
                        anoletivo As Integer,
                        anoLetivoProfissional As Integer,
                        anoLetivoRecorrente As Integer,
                        inicio1Periodo As Date,
                        profissionalAnoCurricular As Boolean) As List(Of AppServices.Models.SumarioPesquisaParametros)

        Dim result As New List(Of AppServices.Models.SumarioPesquisaParametros)
        ' Each entry is keyed by school id and holds the school name. Both are copied onto every
        ' class built for that school.
        Dim listaEscolasProfessor = API.Professor.ProfessorService.GetEscolasProfessor_Combo(idProfessor, anoletivo, anoLetivoProfissional, False, 0, False, True, False, False, inicio1Periodo)
        Dim dalTurmas As New InovarProfij.TurmasService
        Dim listaTurmasEnsinoEspecial = dalTurmas.DaListaDeTurmasNivelPRofij 'carrega lista que identifica as turmas do ensino espcial
        ' Never changes, so every per-school query is made with recorrente set to False.
        Dim recorrente As Boolean = False


        For Each kvp In listaEscolasProfessor
            Dim listTurmasDisciplinas = API.Professor.ProfessorService.GetTurmasDisciplinasProfessor_Combo(idProfessor, kvp.Key, anoletivo, listaTurmasEnsinoEspecial, 0, False, False, False, True, anoLetivoProfissional, False, New List(Of Integer), recorrente, anoLetivoRecorrente, False, inicio1Periodo, profissionalAnoCurricular, False)
            For Each wUnitAux As DTOIdentificadorUnidadeLectiva In listTurmasDisciplinas
                ' Units with no details are skipped because the first detail supplies the class,
                ' discipline ids and application type.
                If wUnitAux.Detalhes Is Nothing OrElse Not wUnitAux.Detalhes.Any Then Continue For

                Dim detalhe = wUnitAux.Detalhes(0)
                Dim modalidade = GalmelioApp.GalmelioAppHelper.GetModalidadeFromAppItem(detalhe.TipoAplicacao)
                ' Class label is year name plus class name, e.g. "7" and "A" give "7A".
                Dim turma As String = detalhe.NomeAno & detalhe.NomeTurma
                Dim disciplina As String = wUnitAux.TextoApresentar

                Dim isTurmaConjunta = wUnitAux.IsTurmaConjunta
                ' A unit counts as grouped only when it is not an implicit set and has a positive
                ' Grupo. The joint flag is taken as reported.
                Dim isTurmaAgrupada = Not wUnitAux.IsConjuntoSubentedido AndAlso wUnitAux.Grupo > 0

                ' Every detail contributes its class and shift pair, so joint or grouped units
                ' carry all of their classes, not just the first.
                Dim listaDetalhes = (From det In wUnitAux.Detalhes Select New HorarioDocenteConjuntoTurmasAgrupadas With
                                {
                                    .FK_Turma = det.PK_Turma,
                                    .FK_OfertaTurno = det.PK_OfertaTurno
                                }).ToList

                Dim NovaAula = SumarioPesquisaParametros.FromAula(idProfessor, disciplina, turma, detalhe.PK_Turma, detalhe.PK_Disciplina, listaDetalhes, isTurmaConjunta, isTurmaAgrupada, detalhe.TipoAplicacao, modalidade)
                NovaAula.IdEscola = kvp.Key
                NovaAula.NomeEscola = kvp.Value

                ' Sort key joins modality, year id, class, discipline and shift with underscores.
                ' The year id is zero-padded to five digits so string order matches numeric order:
                ' 7 becomes "00007" and 12 becomes "00012", so 7 sorts first, whereas unpadded
                ' "12" would sort before "7".
                Dim orderBy = String.Join("_", {modalidade, detalhe.PK_Ano.ToString.PadLeft(5, "0"), detalhe.NomeTurma, detalhe.NomeDisciplina, detalhe.NumeroTurno})
                NovaAula.OrderBy = orderBy
                result.Add(NovaAula)
            Next
        Next


        Return result.OrderBy(Function(x) x.OrderBy).ToList
    End Function

#End Region

#Region "GetAtividadesCargos & Apoios"

    ''' <summary>
    ''' Each non-teaching activity becomes a role whose description is the activity name plus the
    ''' class year with slashes removed, e.g. "Nome - 7/A" becomes "Nome - 7A".
    ''' </summary>
    Friend Shared Function GetAtividadesNaoLetivasRegular(idEscola As Integer, idProfessor As Integer, anoLetivo As Integer) As List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim result As New List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim NaoletivasDal As New EnsinoBasico.ProfessorService
        Dim lista = NaoletivasDal.DaListaActividadesNaoLectivasProfessor(idProfessor, anoLetivo, False)
        For Each item In lista
            Dim descricao As String = item.Nome_Actividade & " - " & item.Ano_Turma.Replace("/", "")
            Dim idCargo As Integer = item.PK_ProfessorActividadeNaoLectiva
            result.Add(SumarioPesquisaParametros.FromCargo(idProfessor, descricao, idCargo, anoLetivo))
        Next
        Return result
    End Function

    Friend Shared Function GetAtividadesNaoLetivasProfissional(idEscola As Integer, idProfessor As Integer, anoLetivoProfissional As Integer) As List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim result As New List(Of AppServices.Models.SumarioPesquisaParametros)
        ' The NIF is always read for school 1 under the Alunos app item. It decides below whether
        ' role labels are renamed.
        Dim nifEscola As String = GLOBAL_.EscolaService.GetNIFEscola(1, MilaLia.Core.[Shared].AppItem.Alunos)
        Dim profissionalDal As New BriteRix.DAL.ProfessorWebServise
        Dim listaCargos = profissionalDal.DaListaCargosDoProfessor(anoLetivoProfissional, idProfessor, idEscola)
        For Each cargo In listaCargos
            Dim descricao As String = cargo.Descricao_Cargo
            ' For schools in the business-context NIF list, "Dir. Turma" inside a description is
            ' replaced by "Orientador Educativo". The same check is repeated for every role and
            ' gives the same result each time.
            If GLOBAL_.Profissional.ProfisionalService.ListaNIFsEscolasContextoEmpresarial.Contains(nifEscola) Then
                descricao = Replace(descricao, "Dir. Turma", "Orientador Educativo")
            End If
            Dim idCargo As Integer = cargo.ID_Cargo
            Dim idTurma As Integer = cargo.FK_Turma
            result.Add(SumarioPesquisaParametros.FromCargoProfissional(idProfessor, descricao, idCargo, idTurma))
        Next

        Return result
    End Function


    ''' <summary>
    ''' Regular support keeps each item's own modality, which decides whether BuilDescricaoApoios
    ''' adds the professional suffix.
    ''' </summary>
    Friend Shared Function GetAtividadesApoioRegular(idProfessor As Integer, anoLetivo As Integer) As List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim result As New List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim apoiosService As New EnsinoBasico.ProfessorServiceNovoLayout
        Dim apoios = apoiosService.DaListaDisciplinasAulasApoioIndividuaisProfessor(idProfessor, anoLetivo)

        For Each item In apoios
            Dim descricao As String = BuilDescricaoApoios(item.disciplina, item.grupo, item.ModalidadeEnsino)
            result.Add(SumarioPesquisaParametros.FromApoio(idProfessor, descricao, anoLetivo, item.idDisciplina, item.grupo, item.ModalidadeEnsino))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Professional support always uses the Profissional modality, so every description gets the "-
    ''' Prof" suffix.
    ''' </summary>
    Friend Shared Function GetAtividadesApoiosProfissional(idProfessor As Integer, anoLetivo As Integer) As List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim result As New List(Of AppServices.Models.SumarioPesquisaParametros)
        Dim apoiosService As New BriteRix.DAL.ApoiosService
        Dim apoios = apoiosService.DaListaDisciplinasAulasApoioIndividuaisProfessor(idProfessor, anoLetivo)

        For Each item In apoios
            Dim descricao As String = BuilDescricaoApoios(item.disciplina, item.grupo, ModalidadeDeEnsino.Profissional)
            result.Add(SumarioPesquisaParametros.FromApoio(idProfessor, descricao, anoLetivo, item.idDisciplina, item.grupo, ModalidadeDeEnsino.Profissional))
        Next

        Return result
    End Function

    ''' <summary>
    ''' Formats a support description as discipline and group, e.g. "Matemática" with group "2"
    ''' gives "Matemática (2)". In the professional modality it gives "Matemática (2)- Prof".
    ''' </summary>
    Private Shared Function BuilDescricaoApoios(disciplina As String, grupo As String, modalidade As ModalidadeDeEnsino) As String
        If modalidade = ModalidadeDeEnsino.Profissional Then
            Return disciplina & " (" & grupo _
                         & ")- Prof"
        End If
        Return disciplina & " (" & grupo _
                     & ")"

    End Function

#End Region

End Class
End Namespace
