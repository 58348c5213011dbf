Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RelacionamentosResultados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelacionamentosResultado
		Inherits ActiveRecord(Of RelacionamentosResultado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The shared schema is ensured first so that SetDefaults and any
		''' later column access find the column definitions. MarkNew then flags the record as new
		''' rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. Passing
		''' False therefore applies no defaults at all, while True applies ForceDefaults instead of
		''' SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place through which the parameterless, key and column constructors apply
		''' defaults; the Boolean constructor does not go through it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key. Defaults are set before loading, so columns
		''' the load does not fill keep their default. No MarkNew call follows, unlike the two
		''' constructors that create new records.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column. Pass one of the Columns strings, for example
		''' Columns.Fk_Disciplinas, so the name matches what GetTableSchema registers.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema; the build and its run-once
		''' guard are in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first reader that finds BaseSchema unset triggers the build. This lets the typed
		''' column properties and CreateQuery work before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The IsSchemaInitialized check makes later calls skip the whole build, so constructing
		''' many records neither rebuilds the column list nor registers the table again.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must stay identical to the one in the AddSchema call
				' below, or the table would be described against one provider and registered with
				' another.
				Dim schema As New TableSchema.Table("M_RelacionamentosResultados", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order fixes the indexes used by the typed column properties: the key is
				' 0, FK_NivelEnsino 1, FK_Disciplinas 2 and SoUsaNivelDeEnsino 3. Inserting a
				' column in the middle shifts every index after it.
				Dim colvarPk_RelacionamentosResultados As New TableSchema.TableColumn(schema)
				colvarPk_RelacionamentosResultados.ColumnName = "PK_RelacionamentosResultados"
				colvarPk_RelacionamentosResultados.DataType = DbType.Int32
				colvarPk_RelacionamentosResultados.MaxLength = 0
				' Marks the key as generated by the database rather than supplied by the caller.
				colvarPk_RelacionamentosResultados.AutoIncrement = True
				colvarPk_RelacionamentosResultados.IsNullable = False
				colvarPk_RelacionamentosResultados.IsPrimaryKey = True
				colvarPk_RelacionamentosResultados.IsForeignKey = False
				colvarPk_RelacionamentosResultados.IsReadOnly = False
				schema.Columns.Add(colvarPk_RelacionamentosResultados)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				' Because this column is nullable, its property reads through Nullable(Of Integer)
				' and has a HasValue companion.
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarFk_Disciplinas As New TableSchema.TableColumn(schema)
				colvarFk_Disciplinas.ColumnName = "FK_Disciplinas"
				colvarFk_Disciplinas.DataType = DbType.Int32
				colvarFk_Disciplinas.MaxLength = 0
				colvarFk_Disciplinas.AutoIncrement = False
				colvarFk_Disciplinas.IsNullable = True
				colvarFk_Disciplinas.IsPrimaryKey = False
				colvarFk_Disciplinas.IsForeignKey = False
				colvarFk_Disciplinas.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplinas)

				Dim colvarSoUsaNivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarSoUsaNivelDeEnsino.ColumnName = "SoUsaNivelDeEnsino"
				colvarSoUsaNivelDeEnsino.DataType = DbType.Boolean
				colvarSoUsaNivelDeEnsino.MaxLength = 0
				colvarSoUsaNivelDeEnsino.AutoIncrement = False
				colvarSoUsaNivelDeEnsino.IsNullable = True
				colvarSoUsaNivelDeEnsino.IsPrimaryKey = False
				colvarSoUsaNivelDeEnsino.IsForeignKey = False
				colvarSoUsaNivelDeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarSoUsaNivelDeEnsino)

				' Schema checks BaseSchema on later reads; AddSchema then makes the table known to
				' the provider under the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RelacionamentosResultados", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be created before any record
		''' exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, with no Nullable handling, because the key column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_RelacionamentosResultados")> _
		Public Property Pk_RelacionamentosResultados() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RelacionamentosResultados)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RelacionamentosResultados, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0, so a stored 0 and a missing value look the same; only
		''' Fk_NivelEnsinoHasValue tells them apart. The setter always writes a non-null value.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Reading reports whether the column is non-null. Writing False clears it to NULL. Writing
		''' True fills a NULL with 0 but keeps an existing value, so 12 stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_NivelEnsino. This setter can never write NULL; clear the
		''' column through Fk_DisciplinasHasValue.
		''' </summary>
		<XmlAttribute("Fk_Disciplinas")> _
		Public Property Fk_Disciplinas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplinas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplinas, value)
			End Set
		End Property

		''' <summary>
		''' Setting False is the only way to store NULL here. Setting True on a NULL column stores
		''' 0, which Fk_Disciplinas then reads back as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplinas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplinas)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplinas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplinas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, which matches a stored False; check SoUsaNivelDeEnsinoHasValue to
		''' tell the two apart.
		''' </summary>
		<XmlAttribute("SoUsaNivelDeEnsino")> _
		Public Property SoUsaNivelDeEnsino() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SoUsaNivelDeEnsino)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SoUsaNivelDeEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False, not True. It only marks the value as
		''' present; assign SoUsaNivelDeEnsino afterwards to choose the value.
		''' </summary>
		<XmlIgnore()> _
		Public Property SoUsaNivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SoUsaNivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SoUsaNivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.SoUsaNivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SoUsaNivelDeEnsino, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position, not by name, so it depends on the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RelacionamentosResultadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SoUsaNivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as registered in the schema, used as the keys for GetColumnValue and
		''' SetColumnValue. The field spelling, as in Pk_, maps to the schema spelling, as in PK_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. This field
			''' exists for that reason; the shared strings carry the content.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RelacionamentosResultados As String = "PK_RelacionamentosResultados"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_Disciplinas As String = "FK_Disciplinas"
			Public Shared SoUsaNivelDeEnsino As String = "SoUsaNivelDeEnsino"
		End Structure
#End Region
	End Class
End Namespace
