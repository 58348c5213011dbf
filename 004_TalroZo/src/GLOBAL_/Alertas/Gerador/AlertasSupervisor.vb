' Generates alerts for users with the administrator profile, following the same shape as the
' services generator. The constructor stores the user id, the school year and the subsystem flags,
' and computes the earliest period date of that year. GeraAlertas gates on an administrator role
' check, but no alert is added after the gate, so the returned dictionary is empty for every user.
Imports System.Web.Security
Imports MilaLia.Core.Extensions

Namespace GLOBAL_.Alertas.Gerador

    ''' <summary>
    ''' gerador de alertas para o perfil administrador
    ''' </summary>
    Public Class AlertasSupervisor
        Implements IGeradorAlertas

        Private _idUtilizador As Integer
        Private _AnoLectivoInteiro As Integer
        Private _dataInicio As Date
        Private _usaProfissional As Boolean
        Private _usaRecorrente As Boolean

        Public Sub New(ByVal idUtilizador As Integer, ByVal AnoLectivo As Integer)
            Dim _AnoLectivoService As New EnsinoBasico.AnoLectivoService
            Dim listaPeriodos As List(Of DateTime) = _AnoLectivoService.DaListaDatasPeriodos(AnoLectivo)
            _idUtilizador = idUtilizador
            ' The earliest period start of the year, or today when the year has no periods. For
            ' example, periods starting on three dates give the first of them.
            _dataInicio = If(listaPeriodos.Count > 0, listaPeriodos.Min(), Today)
            'NOVO - 2014/2015
            Dim PerfisAProcurar As New List(Of String)
            PerfisAProcurar.Add(AcessoMenusAlunos.Perfis.Administrador.GetDescription)
            _usaProfissional = SubSistema.TemProfissional(False)
            _usaRecorrente = SubSistema.TemRecorrente()
            _AnoLectivoInteiro = AnoLectivo

        End Sub

        Public ReadOnly Property ID As Integer Implements IGeradorAlertas.ID
            Get
                Return _idUtilizador
            End Get
        End Property

        ''' <summary>
        ''' Both paths return the same empty dictionary, but the role check still performs the user
        ''' and role lookups first.
        ''' </summary>
        Public Function GeraAlertas() As System.Collections.Generic.Dictionary(Of IGeradorAlertas.TipoAlerta, String) Implements IGeradorAlertas.GeraAlertas
            Dim resultado As New Dictionary(Of IGeradorAlertas.TipoAlerta, String) 'tipo/alerta

            If Not E_SUPERUSER() Then
                Return resultado
            End If

            Return resultado
        End Function

        ''' <summary>
        ''' Returns False for id zero, an unknown user or a user without roles. Otherwise it is True
        ''' only if a role matches the administrator profile's description, ignoring case.
        ''' </summary>
        Private Function E_SUPERUSER() As Boolean
            If (_idUtilizador = 0) Then Return False

            Dim user = InovarMembership.GetUser(_idUtilizador)

            If user Is Nothing Then Return False

            Dim userRoles = Roles.GetRolesForUser(user.UserName)

            If (userRoles Is Nothing OrElse userRoles.Length = 0) Then Return False

            Return userRoles.Contains(AcessoMenusAlunos.Perfis.Administrador.GetDescription, StringComparer.OrdinalIgnoreCase)

        End Function

    End Class

End Namespace
