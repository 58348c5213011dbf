Imports MilaLia.Core.Shared

''' <summary>
''' Upkeep of the tables the student portal's sign-in needs.
''' </summary>
Public Class Utils

    ''' <summary>
    ''' Creates the table of the students' logins (LoginDoAluno, in the identity database) when it
    ''' is missing: the student, the login, the old clear password (MigrarPasswords hashes it) and
    ''' the salted hash.
    ''' </summary>
    Public Sub CheckTabelaLoginAunoExiste()
        MilaLia.Core.SQL.X(BdItem.GalmelioIdentity,
                           "IF OBJECT_ID(N'dbo.LoginDoAluno', N'U') IS NULL " &
                           "CREATE TABLE dbo.LoginDoAluno (PK_LoginDoAluno INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                           "FK_Aluno INT NULL, Login NVARCHAR(100) NULL, Password NVARCHAR(100) NULL, SaltedHash NVARCHAR(400) NULL)",
                           MilaLia.Core.SQL.EmptyParam)
    End Sub

End Class
