Imports InovarDal.SubSonicHelper

Namespace SASE
    Partial Public Class BolsaMeritoService

        ' No DAL record holds the commitments (S_Encargos) that pay merit grants: the table S_BolsaMeritoCompromissos
        ' of the SASE database, created when missing (as ResticoesDisciplinasBlocosService creates its table).
        Private Const TabelaCompromissos As String = "S_BolsaMeritoCompromissos"
        Private Shared TabelaCompromissosCriada As Boolean

        Private Shared Sub CriaTabelaCompromissos()
            If TabelaCompromissosCriada Then Return
            MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                               "IF OBJECT_ID(N'dbo." & TabelaCompromissos & "', N'U') IS NULL " &
                               "CREATE TABLE dbo." & TabelaCompromissos & " (PK_BolsaMeritoCompromisso INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                               "FK_BolsaMerito INT NOT NULL, FK_Encargo INT NOT NULL)",
                               MilaLia.Core.SQL.EmptyParam)
            TabelaCompromissosCriada = True
        End Sub

        ''' <summary>Removes the links between merit grants and the given commitments.</summary>
        Public Sub DeleteCompromissosAssociadosBM(ByVal IDsEncargos As List(Of Integer))
            If IDsEncargos Is Nothing OrElse IDsEncargos.Count = 0 Then Return
            CriaTabelaCompromissos()
            For Each idEncargo As Integer In IDsEncargos.Distinct
                MilaLia.Core.SQL.X(ConnString.SubsonicProviderHelpers.Sase,
                                   "DELETE FROM dbo." & TabelaCompromissos & " WHERE FK_Encargo = @encargo",
                                   MilaLia.Core.SQL.Parameter("encargo", idEncargo))
            Next
        End Sub

    End Class
End Namespace
