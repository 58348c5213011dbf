Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace InovarDiretor
    ''' <summary>
    ''' Who may go from the school programs to the director application.
    ''' </summary>
    Public Class InovarDiretorService

        ' No file shows where the director application's users are kept: a table named after the model
        ' GalmelioDiretor.DTO_UtilizadorGalmelioDiretor, with its fields, in the users' database, created
        ' when missing (as Utils.CheckTabelaLoginAunoExiste does).
        Private Shared Sub GaranteTabela()
            SQL.X(BdItem.UTILIZADORES_GALMELIO,
                  "IF OBJECT_ID(N'dbo.UtilizadorGalmelioDiretor', N'U') IS NULL " &
                  "CREATE TABLE dbo.UtilizadorGalmelioDiretor (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdUtilizador INT NOT NULL, " &
                  "Nome NVARCHAR(256) NULL, Descricao NVARCHAR(400) NULL, Diretor BIT NOT NULL DEFAULT 0)",
                  SQL.EmptyParam)
        End Sub

        ''' <summary>
        ''' Whether the user may enter the director application: the school uses it (its students' app
        ''' switch UsaDiretor) and the user holds a function there (a row of the director application's users).
        ''' </summary>
        Public Shared Function PodeAceder(ByVal idUtilizador As Integer) As Boolean
            If idUtilizador = 0 Then Return False
            If Not New ConfigGalmelioAlunosManager(AppItem.Galmelio).UsaDiretor() Then Return False
            GaranteTabela()
            Return SQL.S(Of Integer)(BdItem.UTILIZADORES_GALMELIO, "SELECT COUNT(*) FROM dbo.UtilizadorGalmelioDiretor WHERE IdUtilizador = @id",
                                     SQL.Parameter("id", idUtilizador)) > 0
        End Function

    End Class
End Namespace
