' Plain data holder with no logic of its own: an integer id, three strings and a boolean flag, all
' set by callers.
Imports System.Web
Imports TalroZo.EnsinoBasico

Namespace Consulta
Public Class ConfigGalmelioAlunos

    ''' <summary>
    ''' Storage key for the serialized Config; changing it makes GetConfigOrNew find nothing and
    ''' fall back to defaults.
    ''' </summary>
    Private Const ModelPersistenceKey As String = "ConsultaConfigGalmelioAlunos"

    ''' <summary>
    ''' A Config created with New has PermiteEE and PermiteEEInst true and every other flag false.
    ''' </summary>
    Public Class Config
        Public Property AcessoPorProcessoBloqueado As Boolean
        ''' <summary>
        ''' True when any of the eight flags is set, for example only PermiteMae true gives true,
        ''' and all false gives false.
        ''' </summary>
        Public ReadOnly Property AutoServicoAcesso As Boolean
            Get
                Dim bo As Boolean() = {PermiteEE, PermiteEEInst, PermiteAluno, PermiteAlunoInst, PermiteMae, PermiteMaeInst, PermitePai, PermitePaiInst}
                Return bo.Any(Function(x) x)
            End Get
        End Property
        Public Property PermiteEE As Boolean = True
        Public Property PermiteEEInst As Boolean = True
        Public Property PermiteAluno As Boolean
        Public Property PermiteAlunoInst As Boolean
        Public Property PermiteMae As Boolean
        Public Property PermiteMaeInst As Boolean
        Public Property PermitePai As Boolean
        Public Property PermitePaiInst As Boolean
    End Class

    Public Shared Function GenerateKey() As String
        ' Two GUIDs in "N" format are 32 hex digits each with no hyphens, so the result is a
        ' 64-character lowercase string.
        Return Guid.NewGuid().ToString("N").ToLower() & Guid.NewGuid().ToString("N").ToLower()
    End Function

    Public Shared Function GetConfig() As Config
        Return GetConfigOrNew()
    End Function

    Public Shared Sub SetConfig(config As Config, utilizadorLOG As String, ip As String)
        ' A Nothing config is ignored without logging. Otherwise its values are passed on and
        ' compared against the stored config, not against this object.
        If config Is Nothing Then Return
        SetConfig(config.AcessoPorProcessoBloqueado, config.PermiteEE, config.PermiteEEInst, config.PermiteAluno, config.PermiteAlunoInst, config.PermiteMae, config.PermiteMaeInst, config.PermitePai, config.PermitePaiInst, utilizadorLOG, ip)
    End Sub

    ''' <summary>
    ''' The first argument, autenticaPorEmail, is what ends up in AcessoPorProcessoBloqueado of the
    ''' stored config.
    ''' </summary>
    Public Shared Sub SetConfig(autenticaPorEmail As Boolean, PermiteEE As Boolean, PermiteEEInst As Boolean, PermiteAluno As Boolean, PermiteAlunoInst As Boolean, PermiteMae As Boolean, PermiteMaeInst As Boolean, PermitePai As Boolean, PermitePaiInst As Boolean, utilizadorLOG As String, ip As String)
        Dim c = GetConfigOrNew()
        SetConfig(c, autenticaPorEmail, PermiteEE, PermiteEEInst, PermiteAluno, PermiteAlunoInst, PermiteMae, PermiteMaeInst, PermitePai, PermitePaiInst, utilizadorLOG, ip)
    End Sub

    Private Shared Sub SetConfig(cfig As Config, acessoPorProcessoBloqueado As Boolean, PermiteEE As Boolean, PermiteEEInst As Boolean, PermiteAluno As Boolean, PermiteAlunoInst As Boolean, PermiteMae As Boolean, PermiteMaeInst As Boolean, PermitePai As Boolean, PermitePaiInst As Boolean, utilizadorLOG As String, ip As String)
        Dim logAutenticacao As String = ""
        If cfig.AcessoPorProcessoBloqueado <> acessoPorProcessoBloqueado Then
            ' The block flag is reported in sim/nao wording and gets a trailing ";" so it can be
            ' joined to the flag changes.
            Dim ex As String = MsgDiferencas("AcessoPorProcessoBloqueado", cfig.AcessoPorProcessoBloqueado, acessoPorProcessoBloqueado, True)
            logAutenticacao = If(Not String.IsNullOrEmpty(ex), ex & ";", "")
        End If
        ' Holds only the new flags so they can be compared with cfig before it is overwritten.
        ' Comparing after the assignments below would always find no difference.
        Dim c = New Config
        c.PermiteEE = PermiteEE
        c.PermiteEEInst = PermiteEEInst
        c.PermiteAluno = PermiteAluno
        c.PermiteAlunoInst = PermiteAlunoInst
        c.PermiteMae = PermiteMae
        c.PermiteMaeInst = PermiteMaeInst
        c.PermitePai = PermitePai
        c.PermitePaiInst = PermitePaiInst
        Dim mu As New List(Of String)
        mu = ValidaDiferencasConfig(cfig, c)
        cfig.AcessoPorProcessoBloqueado = acessoPorProcessoBloqueado
        cfig.PermiteEE = PermiteEE
        cfig.PermiteEEInst = PermiteEEInst
        cfig.PermiteAluno = PermiteAluno
        cfig.PermiteAlunoInst = PermiteAlunoInst
        cfig.PermiteMae = PermiteMae
        cfig.PermiteMaeInst = PermiteMaeInst
        cfig.PermitePai = PermitePai
        cfig.PermitePaiInst = PermitePaiInst

        ' Saved even when nothing changed; only the log step depends on differences.
        NewModelPersistence.SerializeModel(cfig, ModelPersistenceKey)

        ' Example: turning the block flag on and Aluno (pessoal) on yields
        ' "AcessoPorProcessoBloqueado alterado de nao a sim;AutoServicoAcesso: Aluno (pessoal)
        ' alterado de desmarcado a marcado".
        Dim logGalmelioAlunos As String = If(mu.Any, "AutoServicoAcesso: " & String.Join(";", mu), "")

        Dim msg As String = String.Format("{0}{1}", logAutenticacao, logGalmelioAlunos)
        ' No change means no LogService is created and nothing is logged.
        If String.IsNullOrEmpty(msg) Then Return
        Dim log As New LogService(utilizadorLOG, ip)
        log.SetLog("AUTORIZACAO LIGACAO GALMELIO CONSULTA", msg)
    End Sub

    Private Shared Function ValidaDiferencasConfig(configA As Config, configB As Config) As List(Of String)
        ' Exactly eight entries are added, one per flag, so the list is never empty before the
        ' blank, unchanged entries are removed.
        Dim ls As New List(Of String)
        ls.Add(MsgDiferencas("E.E (pessoal)", configA.PermiteEE, configB.PermiteEE, False))
        ls.Add(MsgDiferencas("E.E (institucional)", configA.PermiteEEInst, configB.PermiteEEInst, False))
        ls.Add(MsgDiferencas("Aluno (pessoal)", configA.PermiteAluno, configB.PermiteAluno, False))
        ls.Add(MsgDiferencas("Aluno (institucional)", configA.PermiteAlunoInst, configB.PermiteAlunoInst, False))
        ls.Add(MsgDiferencas("Mae (pessoal)", configA.PermiteMae, configB.PermiteMae, False))
        ls.Add(MsgDiferencas("Mae (institucional)", configA.PermiteMaeInst, configB.PermiteMaeInst, False))
        ls.Add(MsgDiferencas("Pai (pessoal)", configA.PermitePai, configB.PermitePai, False))
        ls.Add(MsgDiferencas("Pai (institucional)", configA.PermitePaiInst, configB.PermitePaiInst, False))
        If ls.Any Then
            ls.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
        End If
        Return ls
    End Function

    Private Shared Function MsgDiferencas(textoCampo As String, anterior As Boolean, atual As Boolean, Optional formatoSimNao As Boolean = False) As String
        ' Equal values give an empty string, which callers filter or skip.
        If anterior = atual Then
            Return ""
        End If
        Dim msgAnterior As String = If(anterior, "marcado", "desmarcado")
        Dim msgAtual As String = If(atual, "marcado", "desmarcado")
        If formatoSimNao Then
            msgAnterior = If(anterior, "sim", "nao")
            msgAtual = If(atual, "sim", "nao")
        End If
        Return String.Format("{0} alterado de {1} a {2}", textoCampo, msgAnterior, msgAtual)
    End Function

    Private Shared Function GetConfigOrNew() As Config
        Dim cfig = NewModelPersistence.DeSerializeModel(Of Config)(ModelPersistenceKey)
        ' A missing stored config yields Config defaults, which are not persisted until a
        ' SetConfig call.
        If cfig Is Nothing Then cfig = New Config
        Return cfig
    End Function

    Public Shared Function IsAcessoProcessoBloqueado() As Boolean
        Return GetConfig.AcessoPorProcessoBloqueado
    End Function

    Public Shared Function IsAutoServicoAcesso() As Boolean
        Return GetConfig.AutoServicoAcesso
    End Function

End Class
End Namespace
