' Stores a list of configuracaodeAcesso as JSON text under one fixed key in a key/value table, and
' creates that table on first use. SerializeModel and DesserializeModel first ensure the table
' exists, then call Exists to choose between Update and Insert, or between Selet and returning
' Nothing. Update, Insert, Exists and Selet run parameterised SQL on the same connection identity
' and do not create the table themselves.
Imports SubSonic.sugar
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports InovarDal
Imports ServiceStack.Text
Imports TalroZo.DALDTOsSASE

Public Class ModelPressistenceSase

    Const DataStoreName = "_ModelPressistence"

    ''' <summary>
    ''' Shared for the whole process and set only after the create statement returns, so a failed
    ''' attempt is tried again on the next call.
    ''' </summary>
    Shared DataStoreCreated As Boolean = False

    Private Shared Sub CreateDataStore()
        If DataStoreCreated Then Return

        ' The if-not-exists guard checks information_schema first, so running this statement again
        ' after the table exists changes nothing.
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_ModelPressistence varchar(100) primary key,  Model text)".FormatWith(DataStoreName))

        DataStoreCreated = True
    End Sub

    Friend Shared Function GetKey() As String
        Return "ConfigMenuSase"
    End Function

    Shared Sub SerializeModel(ByVal m As List(Of configuracaodeAcesso))

        CreateDataStore()

        Dim json = New JsonSerializer(Of List(Of configuracaodeAcesso))
        Dim sm = json.SerializeToString(m)

        ' Exists chooses the statement because an Update with no matching row would write nothing.
        If Exists(GetKey) Then
            Update(GetKey, sm)
        Else
            Insert(GetKey, sm)
        End If

    End Sub

    Shared Function DesserializeModel() As List(Of configuracaodeAcesso)

        CreateDataStore()

        Dim json = New JsonSerializer(Of List(Of configuracaodeAcesso))

        If Exists(GetKey) Then
            Dim sm = Selet(GetKey)
            Return json.DeserializeFromString(sm)
        Else
            ' Returns Nothing rather than an empty list when no model has been saved, so callers
            ' must check for Nothing.
            Return Nothing
        End If

    End Function

    Shared Sub Update(ByVal key As String, ByVal value As String)
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "update _ModelPressistence set Model = @value where Pk_ModelPressistence = @key",
              SQL.Parameter("value", value),
              SQL.Parameter("key", key))
    End Sub

    Shared Sub Insert(ByVal key As String, ByVal value As String)
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "insert into _ModelPressistence(Pk_ModelPressistence,Model) values(@key , @value)",
              SQL.Parameter("key", key),
              SQL.Parameter("value", value))
    End Sub

    Shared Function Exists(ByVal key As String) As Boolean
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "select * from  _ModelPressistence  where Pk_ModelPressistence = @key",
                     SQL.Parameter("key", key)).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Reads row 0, column 0 of the result, so call it only after Exists has found the key; an
    ''' empty result would throw.
    ''' </summary>
    Shared Function Selet(ByVal key As String) As String
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "select Model from  _ModelPressistence  where Pk_ModelPressistence = @key",
                     SQL.Parameter("key", key))(0)(0)
    End Function

    ''' <summary>
    ''' Removes the saved model so the next DesserializeModel returns Nothing; the table is ensured
    ''' first so the delete has a table to run against.
    ''' </summary>
    Shared Sub Delete()

        CreateDataStore()

        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, "delete  from  _ModelPressistence where Pk_ModelPressistence = @key",
              SQL.Parameter("key", GetKey))
    End Sub

End Class
