Namespace DAL
Partial Public Class HabilitacaoService

    ''' <summary>
    ''' The student's subjects and final grades, as the three-argument overload gives them; the vocational
    ''' certificates (P051, P051I) call it with the school's MISI code and a second text.
    ''' </summary>
    Public Function DaListaDisciplinasHabilitacoesDataTable(ByVal IDTurma As Integer, ByVal PKAluno As Integer, ByVal IDEscola As Integer, ByVal CodigoEscolaMISI As String, ByVal Filtro As String) As DataTable
        ' CodigoEscolaMISI and Filtro are taken and unused: no file shows what they change in the list.
        Return DaListaDisciplinasHabilitacoesDataTable(IDTurma, PKAluno, IDEscola)
    End Function

End Class
End Namespace
