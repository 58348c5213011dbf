Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared

Namespace GLOBAL_

    ''' <summary>
    ''' Marks the structural updates (dropping and rebuilding tables) of the given databases: PrepareUpdates
    ''' records in a database that an update of this version is running, CloseUpdates that it ended.
    ''' Rests on its callers (L_Filtros drops and rebuilds a table between the two); the mark is kept in a
    ''' table named after the class in each database, created when missing, as ApiEndPoint does.
    ''' </summary>
    Public Class BDsUpdater

        Private Const DataStoreName As String = "_BDsUpdater"

        Private ReadOnly _versao As Integer
        Private ReadOnly _bds As BdItem()

        Public Sub New(versao As Integer, bds As BdItem())
            _versao = versao
            _bds = If(bds, New BdItem() {})
        End Sub

        Public Sub PrepareUpdates(bd As BdItem)
            Marca(bd, True)
        End Sub

        Public Sub CloseUpdates(bd As BdItem)
            Marca(bd, False)
        End Sub

        Private Sub Marca(bd As BdItem, emCurso As Boolean)
            If Not _bds.Contains(bd) Then Throw New ArgumentException("A base de dados não pertence a esta actualização", "bd")
            SQL.X(bd, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Versao int primary key, EmCurso bit, Inicio datetime, Fim datetime)".FormatWith(DataStoreName), SQL.EmptyParam)
            If emCurso Then
                SQL.X(bd, "delete from dbo.{0} where Versao = @Versao; insert into dbo.{0} (Versao, EmCurso, Inicio) values (@Versao, 1, getdate())".FormatWith(DataStoreName), SQL.Parameter("Versao", _versao))
            Else
                SQL.X(bd, "update dbo.{0} set EmCurso = 0, Fim = getdate() where Versao = @Versao".FormatWith(DataStoreName), SQL.Parameter("Versao", _versao))
            End If
        End Sub

    End Class

End Namespace
