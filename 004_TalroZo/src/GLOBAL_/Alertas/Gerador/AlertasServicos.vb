' Produces alert messages for users with the services profile, keyed by alert type. The
' constructor stores the user id, the school year and two subsystem flags. GeraAlertas first
' checks the user's roles through the membership and role providers. Only when the services role
' is present does it build the pending data-update alert. The two public builders, for expiring
' identification documents and for students reaching adulthood, pass the stored year and flags to
' the student services and return either a fixed message or an empty string.
Imports System.Web.Security
Imports MilaLia.Core.Extensions
Namespace GLOBAL_.Alertas.Gerador
    ''' <summary>
    ''' gerador de alertas para o perfil servicos
    ''' </summary>
    Public Class AlertasServicos
        Implements IGeradorAlertas

        ''' <summary>
        ''' Zero is treated as no user: the role check and the data-update alert both give up on it
        ''' and produce nothing.
        ''' </summary>
        Private _idUtilizador As Integer
        Private _AnoLectivoInteiro As Integer
        Private _usaProfissional As Boolean
        Private _usaRecorrente As Boolean

        Public ReadOnly Property ID As Integer Implements IGeradorAlertas.ID
            Get
                Return _idUtilizador
            End Get
        End Property

        Public Sub New(ByVal idUtilizador As Integer, ByVal anoLetivo As Integer)
            _idUtilizador = idUtilizador
            ' The subsystem flags are read once, at construction, and later passed to the student
            ' services queries, so an instance keeps the values it saw when created.
            _usaProfissional = SubSistema.TemProfissional(False)
            _usaRecorrente = SubSistema.TemRecorrente()
            _AnoLectivoInteiro = anoLetivo
        End Sub

        ''' <summary>
        ''' Returns an empty dictionary, never Nothing, when the user lacks the role or no alert
        ''' applies. At most one entry is added here, so Add cannot meet a duplicate key.
        ''' </summary>
        Public Function GeraAlertas() As System.Collections.Generic.Dictionary(Of IGeradorAlertas.TipoAlerta, String) Implements IGeradorAlertas.GeraAlertas
            Dim resultado As New Dictionary(Of IGeradorAlertas.TipoAlerta, String) 'tipo/alerta

            If Not E_Servicos() Then
                Return resultado
            End If

            Dim alerta As String = Me.GeraAlertaAtualizacaoDados()
            ' Empty or whitespace text means no alert, so the type is left out of the dictionary
            ' rather than mapped to an empty message.
            If Not String.IsNullOrWhiteSpace(alerta) Then resultado.Add(IGeradorAlertas.TipoAlerta.AlertaAtualizacaoDados, alerta)

            Return resultado
        End Function

        Private Function E_Servicos() As Boolean
            'SERVICOS NÃO TEM POR DETRÁS A PERMISSÃO A PROVAS DE TURMA... UM SERVIÇO NÃO TEM ACESSO A PROVAS DÀ Turma 
            If (_idUtilizador = 0) Then Return False

            Dim user = InovarMembership.GetUser(_idUtilizador)

            If user Is Nothing Then Return False

            Dim userRoles = Roles.GetRolesForUser(user.UserName)

            ' A user with no roles at all cannot be in services, so the check ends here before
            ' searching.
            If (userRoles Is Nothing OrElse userRoles.Length = 0) Then Return False

            ' The search ignores letter case, so a stored role that differs from the profile's
            ' description only in case still matches.
            Return userRoles.Contains(AcessoMenusAlunos.Perfis.Servicos.GetDescription, StringComparer.OrdinalIgnoreCase)

        End Function

        ''' <summary>
        ''' Verifica se existem registos a precisar de alteração
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GeraAlertaAtualizacaoDados() As String
            If _idUtilizador = 0 Then Return ""

            Dim pedidos = AtualizarInformacaoService.GetUpdateHangingRequest()

            ' Only the values matter here: a request counts only while its value is flagged as
            ' pending.
            Dim pedidosFiltrado = pedidos.Where(Function(X) X.Value.Pendente).ToList
            ' Drops requests submitted before the fixed cutoff, comparing only the date part. For
            ' example, three pending requests with one older than the cutoff give a count of two
            ' in the message.
            pedidosFiltrado.RemoveAll(Function(x) x.Value.DadosAluno.DataSubmissao.Date < New Date(2017, 1, 1))

            If pedidosFiltrado.Count = 0 Then Return ""

            Dim msg = "Existe(m) " & pedidosFiltrado.Count & " pedido(s) de atualização de dados por validar." & vbCrLf

            msg &= "Poderá visualizar esses pedidos em 'Área Administrativa » Alunos » Atualização de dados'." & vbCrLf

            msg &= "Tenha em atenção que pode haver pedidos de alunos matriculados apenas em anos letivos anteriores, caso em que deverá remover o 'visto' da opção 'Mostrar só alunos matriculados'."

            Return msg
        End Function

        Public Function GeraAlertaDocumentosDeIdenticacaoACaducar() As String
            ' Any returned student triggers the message. The result must not be Nothing, since Any
            ' is called on it directly.
            Dim _alunosAtivos As List(Of DALDTOs.DTOAlunosAtivosCC) = EnsinoBasico.AlunosAtivosService.DaAlunosAtivosCC(_usaProfissional, _usaRecorrente, _AnoLectivoInteiro)
            Dim stringMessage As String
            stringMessage = "Há alunos com documento de identificação caducado ou que caduca nos próximos 30 dias. " & Environment.NewLine & _
            "A lista dos alunos nesta situação pode ser consultada em 'Área Gestão > Relatórios', no documento CC01 (Lista de alunos com documento de identificação caducado ou a caducar)"

            If _alunosAtivos.Any Then
                Return stringMessage
            Else
                Return ""
            End If
        End Function

        Public Function GeraAlertaAlunosMaioresIdade() As String
            ' The service decides which students qualify. This method only maps True to the fixed
            ' message and False to an empty string.
            Dim _alunosMaiores18Anos As Boolean = EnsinoBasico.AlunosAtivosService.AlertaMaiores18(_usaProfissional, _usaRecorrente, _AnoLectivoInteiro)
            Dim stringMessage As String
            stringMessage = "Há alunos maiores de idade ou que o serão nos próximos 30 dias. " & Environment.NewLine & _
            "A lista dos alunos nesta situação pode ser consultada em 'Área Gestão > Relatórios', no documento EB195 (Lista de alunos maiores de idade ou prestes a atingir a maioridade)"

            If _alunosMaiores18Anos Then
                Return stringMessage
            Else
                Return ""
            End If
        End Function

    End Class

End Namespace
