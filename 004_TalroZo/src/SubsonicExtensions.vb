''' <summary>
''' Extension methods that turn a SubSonic table column into a grouping or aggregate expression, and
''' that prefix a table's qualified name with its database name. Group, Count, Max, Min and Sum each
''' pass the matching AggregateFunction to Agg.
''' </summary>
Module SubsonicExtensions

    <System.Runtime.CompilerServices.Extension>
    Function Group(ByVal column As SubSonic.TableSchema.TableColumn, Optional ByVal [alias] As String = "") As SubSonic.Aggregate
        Return column.Agg(SubSonic.AggregateFunction.GroupBy, [alias])
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function Count(ByVal column As SubSonic.TableSchema.TableColumn, Optional ByVal [alias] As String = "") As SubSonic.Aggregate
        Return column.Agg(SubSonic.AggregateFunction.Count, [alias])
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function Max(ByVal column As SubSonic.TableSchema.TableColumn, Optional ByVal [alias] As String = "") As SubSonic.Aggregate
        Return column.Agg(SubSonic.AggregateFunction.Max, [alias])
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function Min(ByVal column As SubSonic.TableSchema.TableColumn, Optional ByVal [alias] As String = "") As SubSonic.Aggregate
        Return column.Agg(SubSonic.AggregateFunction.Min, [alias])
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function Sum(ByVal column As SubSonic.TableSchema.TableColumn, Optional ByVal [alias] As String = "") As SubSonic.Aggregate
        Return column.Agg(SubSonic.AggregateFunction.Sum, [alias])
    End Function

    ''' <summary>
    ''' An empty alias selects the Aggregate constructor without an alias. In VB string comparison
    ''' Nothing equals "", so an alias of Nothing also selects it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Function Agg(ByVal column As SubSonic.TableSchema.TableColumn, ByVal [function] As SubSonic.AggregateFunction, ByVal [alias] As String) As SubSonic.Aggregate
        Return If([alias] <> "", New SubSonic.Aggregate(column, [alias], [function]), New SubSonic.Aggregate(column, [function]))
    End Function

    ''' <summary>
    ''' Returns the database name and the table's QualifiedName joined by a dot; DbName reads the
    ''' database name from the provider's default connection string.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Function QualifiedNameDb(ByVal table As SubSonic.TableSchema.Table) As String
        Return String.Join(".", {table.Provider.DbName, table.QualifiedName})
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function DbName(ByVal provider As SubSonic.DataProvider) As String
        Return MilaLia.Core.SQL.GetBdName(provider.DefaultConnectionString)
    End Function
End Module
