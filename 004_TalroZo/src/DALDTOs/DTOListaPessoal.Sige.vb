Namespace DALDTOs
    Partial Public Class DTOListaPessoal
        ''' <summary>
        ''' The eight values UtilsSIGE's attendance check passes; the institutional e-mail is left
        ''' empty and the second extra field off, as the other callers pass when they have none.
        ''' </summary>
        Public Sub New(ByVal PKPessoal As Integer, ByVal NumProc As Integer, ByVal NomeFuncionario As String, ByVal PessoalDocente As String, ByVal NIFFuncionario As String, ByVal EMail As String, ByVal CampoExtra As String, ByVal FuncionarioAtivo As Boolean)
            Me.New(PKPessoal, NumProc, NomeFuncionario, PessoalDocente, NIFFuncionario, EMail, CampoExtra, FuncionarioAtivo, "", False)
        End Sub
    End Class
End Namespace
