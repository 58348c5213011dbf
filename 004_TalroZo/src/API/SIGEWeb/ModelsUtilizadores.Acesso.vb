Namespace API.SIGEWeb
    Partial Public Class objUtilizador
        ' The SIGE user entity (Sige3ws Entidades36) also carries the school-access flag (AcessoEscolar);
        ' the staff and teacher exports pass it before the exit permissions.
        Public Property AcessoEscolar As Boolean

        ''' <summary>
        ''' Receives the same arguments as the constructor it forwards to, plus AcessoEscolar, which
        ''' sits between EscalaoAse and SaidaLivre in this list. A caller passing positional
        ''' arguments must put the school-access flag in that slot, or each later boolean shifts by
        ''' one place.
        ''' </summary>
        Public Sub New(ExternalID As String, TipoUtilizador As TipodeUtilizador, Nome As String, NomeCompleto As String, Processo As Long, Sexo As TipodeSexo, DataNascimento As DateTime,
                       NContribuinte As String, Morada As String, Localidade As String, CodigoPostal As String, CodigoPostalExtensao As String, CodigoPostalLocalidade As String,
                       BI As String, BIDataEmissao As DateTime, BIDataValidade As DateTime, BIArquivo As String, Nacionalidade As String, Naturalidade As String,
                       Telemovel As String, Email As String, Turmas As List(Of objTurma), Pai As objProgenitor, Mae As objProgenitor, EncarregadoEducacao As objEncarregadoEducacao,
                       IDEscalaoASE As Integer, EscalaoAse As String, AcessoEscolar As Boolean, SaidaLivre As Boolean, SaidaFuros As Boolean, SaidaUltimoTempo As Boolean,
                       SaidaIntervalos As Boolean, SaidaAcompanhado As Boolean, AutorizaSaidaAlmocoSeg As Boolean, AutorizaSaidaAlmocoTer As Boolean,
                       AutorizaSaidaAlmocoQua As Boolean, AutorizaSaidaAlmocoQui As Boolean, AutorizaSaidaAlmocoSex As Boolean, AutorizaSaidaAlmocoSab As Boolean,
                       AutorizaSaidaAlmocoDom As Boolean, idTipoDocIdent As Nullable(Of Integer), windowsUserName As String, mybrivozaID As String)
            ' Forwards every argument except AcessoEscolar, in the same order. A Visual Basic
            ' constructor may call Me.New only as its first statement, so the extra flag cannot be
            ' handled before this call.
            Me.New(ExternalID, TipoUtilizador, Nome, NomeCompleto, Processo, Sexo, DataNascimento, NContribuinte, Morada, Localidade, CodigoPostal, CodigoPostalExtensao,
                   CodigoPostalLocalidade, BI, BIDataEmissao, BIDataValidade, BIArquivo, Nacionalidade, Naturalidade, Telemovel, Email, Turmas, Pai, Mae, EncarregadoEducacao,
                   IDEscalaoASE, EscalaoAse, SaidaLivre, SaidaFuros, SaidaUltimoTempo, SaidaIntervalos, SaidaAcompanhado, AutorizaSaidaAlmocoSeg, AutorizaSaidaAlmocoTer,
                   AutorizaSaidaAlmocoQua, AutorizaSaidaAlmocoQui, AutorizaSaidaAlmocoSex, AutorizaSaidaAlmocoSab, AutorizaSaidaAlmocoDom, idTipoDocIdent, windowsUserName, mybrivozaID)
            ' Set after the chained constructor has run, so nothing that constructor assigns can
            ' overwrite the flag.
            Me.AcessoEscolar = AcessoEscolar
        End Sub
    End Class
End Namespace
