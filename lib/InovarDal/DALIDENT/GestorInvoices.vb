Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace DALIDENT

    ''' <summary>
    ''' An external user's account of one kind (GestorInvoices.Utilizador) with the invoices manager.
    ''' </summary>
    <Serializable()>
    Public Class Gestor_Invoices
        Public Property Pk_Gestor_Invoices As Integer
        Public Property Fk_UtilizadorExterno As Integer
        Public Property Utilizador As Integer
    End Class

    ''' <summary>
    ''' The external users' accounts with the invoices manager. No file shows their store: a table named after
    ''' the model beside U_UtilizadorExterno, created when missing (as NewModelPersistence does).
    ''' </summary>
    Public Class GestorInvoices

        ''' <summary>The kinds of account, in the order their callers list them.</summary>
        Public Enum Utilizador
            CRCA = 1
            PDP = 2
            EX = 3
        End Enum

        Private Const Tabela As String = "Gestor_Invoices"
        Private Shared TabelaCriada As Boolean

        Private Shared Sub CriaTabela()
            If TabelaCriada Then Exit Sub
            SQL.X(BdItem.I_IdentAluno, "IF OBJECT_ID(N'dbo." & Tabela & "', N'U') IS NULL " &
                  "CREATE TABLE dbo." & Tabela & " (Pk_Gestor_Invoices INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                  "Fk_UtilizadorExterno INT NOT NULL, Utilizador INT NOT NULL)", SQL.EmptyParam)
            TabelaCriada = True
        End Sub

        ''' <summary>The external user's account of that kind; Nothing when it has none.</summary>
        Public Shared Function GetUtilizador(idUtilizadorExterno As Integer, tipo As Utilizador) As Gestor_Invoices
            CriaTabela()
            Dim dt = SQL.Q(BdItem.I_IdentAluno, "SELECT TOP 1 Pk_Gestor_Invoices, Fk_UtilizadorExterno, Utilizador FROM dbo." & Tabela &
                           " WHERE Fk_UtilizadorExterno = @utilizador AND Utilizador = @tipo ORDER BY Pk_Gestor_Invoices",
                           SQL.Parameter("utilizador", idUtilizadorExterno), SQL.Parameter("tipo", CInt(tipo)))
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New Gestor_Invoices With {.Pk_Gestor_Invoices = r.Try("Pk_Gestor_Invoices", 0),
                                             .Fk_UtilizadorExterno = r.Try("Fk_UtilizadorExterno", 0),
                                             .Utilizador = r.Try("Utilizador", 0)}
        End Function

    End Class

End Namespace
