Imports BriteRix.DALDTOs

Namespace DAL
    ''' <summary>
    ''' Sends students and classes to SIGE3 (the school card system) at url: the asmx service of
    ''' SIGE3 3.5 (Sige3Service) or the WCF one of 3.6 (Sige3Service_36); Sige3Service.getWs picks it.
    ''' </summary>
    Public Interface ISige3Service
        Function CreateUsers(url As String, ListaT As List(Of DTOTurmas), ExportarEscaloesSase As Boolean, ExportarAutorizacaoSaida As Boolean, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Tuple(Of Integer, String)
        Function CreateUser(url As String, PKTurma As Integer, PKALuno As Integer, IDEscola As Integer, AnoLectivo As Integer, DTOEquivEsc As DTOConfigEscalaoSIGE3, Utilizador As String, EnderecoIP As String) As Integer
        Function ColocaAlunosSemTurma(url As String, AnoLectivo As Integer, Utilizador As String, EnderecoIP As String) As Boolean
        Function VerificaLigacaoWebServiceSigeOK(url As String) As Boolean
    End Interface
End Namespace
