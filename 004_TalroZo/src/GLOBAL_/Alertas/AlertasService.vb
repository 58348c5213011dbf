Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace GLOBAL_.Alertas
    ''' <summary>
    ''' The alerts sent to users by e-mail address: one row per alert with its subject, text and day.
    ''' </summary>
    Public Class AlertasService

        ' No file shows the alerts' record: a table named after them in the identity database (where
        ' Utils keeps LoginDoAluno), created when missing as Utils.CheckTabelaLoginAunoExiste does.
        Private Shared Sub GaranteTabela()
            SQL.X(BdItem.GalmelioIdentity,
                  "IF OBJECT_ID(N'dbo.Alerta', N'U') IS NULL " &
                  "CREATE TABLE dbo.Alerta (PK_Alerta INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Email NVARCHAR(256) NULL, " &
                  "Assunto NVARCHAR(400) NULL, Texto NVARCHAR(MAX) NULL, Manual BIT NOT NULL DEFAULT 0, CreatedOn DATETIME NOT NULL DEFAULT GETDATE())",
                  SQL.EmptyParam)
        End Sub

        ''' <summary>Whether an alert with this subject was already made today for the address.</summary>
        Public Function JaEnviamosAlertasHojePara(ByVal email As String, ByVal assunto As String) As Boolean
            GaranteTabela()
            Dim total As Integer = SQL.S(Of Integer)(BdItem.GalmelioIdentity,
                "SELECT COUNT(*) FROM dbo.Alerta WHERE Email = @email AND Assunto = @assunto AND CreatedOn >= @hoje AND CreatedOn < @amanha",
                SQL.Parameter("email", If(email, "")), SQL.Parameter("assunto", If(assunto, "")),
                SQL.Parameter("hoje", Date.Today), SQL.Parameter("amanha", Date.Today.AddDays(1)))
            Return total > 0
        End Function

        ''' <summary>Records an alert written by hand (not by an alert generator) for the address.</summary>
        Public Sub CriaAlertaManual(ByVal email As String, ByVal assunto As String, ByVal texto As String)
            GaranteTabela()
            SQL.X(BdItem.GalmelioIdentity,
                  "INSERT INTO dbo.Alerta (Email, Assunto, Texto, Manual, CreatedOn) VALUES (@email, @assunto, @texto, 1, GETDATE())",
                  SQL.Parameter("email", If(email, "")), SQL.Parameter("assunto", If(assunto, "")), SQL.Parameter("texto", If(texto, "")))
        End Sub

    End Class
End Namespace
