Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' Keeps a copy of the staff member's current pay steps (PessoalEscaloes, with each step's name and index)
        ''' in PessoalEscaloesApagados before they are deleted, dated now and signed by the user; the newest copy
        ''' is what the step recovery reads back.
        ''' </summary>
        Public Sub SavePessoalEscaloesApagados(ByVal IDFuncionario As Integer, ByVal UtilizadorLOG As String)
            Dim comando As String = "INSERT INTO PessoalEscaloesApagados (IDFuncionario, IDEscalao, DataAlteracao, Escalao, Indice, CreatedOn, CreatedBy) "
            comando &= "SELECT PessoalEscaloes.IDFuncionario, PessoalEscaloes.IDEscalao, PessoalEscaloes.DataAlteracao, Escaloes.Escalao, Escaloes.Indice, GETDATE(), @Utilizador "
            comando &= "FROM PessoalEscaloes INNER JOIN Escaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes "
            comando &= "WHERE (PessoalEscaloes.IDFuncionario = @FKPessoal)"
            SQL.X(BdItem.INOVAR, comando, SQL.Parameter(Of Integer)("FKPessoal", IDFuncionario), SQL.Parameter(Of String)("Utilizador", UtilizadorLOG))
        End Sub

    End Class
End Namespace
