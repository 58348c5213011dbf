Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_RelatoriosApoios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelatoriosApoio
		Inherits ActiveRecord(Of RelatoriosApoio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the schema exists before SetDefaults touches any column, then flags the record
		''' as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. With False the record starts with no defaults; with
		''' True, ForceDefaults is applied instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column constructors; the Boolean constructor
		''' bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey, so the loaded row overwrites them. No MarkNew
		''' call follows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.Fk_FichaApoio, so
		''' it matches a registered column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Kept as the name every constructor and Schema call; the work is in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. Reading it before any construction still builds the schema, which the
		''' typed column properties and CreateQuery rely on.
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
		''' Guarded by IsSchemaInitialized, so only the first call builds and registers the table
		''' and later calls return at once.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The same provider name is used below in AddSchema; the two must agree.
				Dim schema As New TableSchema.Table("A_RelatoriosApoios", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the indexes the typed column properties use: PK_Relatorio 0,
				' DataRelatorio 1, FK_EpocaLectiva 2, FK_FichaApoio 3, Texto 4.
				Dim colvarPk_Relatorio As New TableSchema.TableColumn(schema)
				colvarPk_Relatorio.ColumnName = "PK_Relatorio"
				colvarPk_Relatorio.DataType = DbType.Int32
				colvarPk_Relatorio.MaxLength = 0
				colvarPk_Relatorio.AutoIncrement = True
				colvarPk_Relatorio.IsNullable = False
				colvarPk_Relatorio.IsPrimaryKey = True
				colvarPk_Relatorio.IsForeignKey = False
				colvarPk_Relatorio.IsReadOnly = False
				schema.Columns.Add(colvarPk_Relatorio)

				' Nullable DateTime. This is why DataRelatorio substitutes a placeholder date and
				' has a HasValue companion.
				Dim colvarDataRelatorio As New TableSchema.TableColumn(schema)
				colvarDataRelatorio.ColumnName = "DataRelatorio"
				colvarDataRelatorio.DataType = DbType.DateTime
				colvarDataRelatorio.MaxLength = 0
				colvarDataRelatorio.AutoIncrement = False
				colvarDataRelatorio.IsNullable = True
				colvarDataRelatorio.IsPrimaryKey = False
				colvarDataRelatorio.IsForeignKey = False
				colvarDataRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarDataRelatorio)

				Dim colvarFk_EpocaLectiva As New TableSchema.TableColumn(schema)
				colvarFk_EpocaLectiva.ColumnName = "FK_EpocaLectiva"
				colvarFk_EpocaLectiva.DataType = DbType.Int32
				colvarFk_EpocaLectiva.MaxLength = 0
				colvarFk_EpocaLectiva.AutoIncrement = False
				colvarFk_EpocaLectiva.IsNullable = True
				colvarFk_EpocaLectiva.IsPrimaryKey = False
				colvarFk_EpocaLectiva.IsForeignKey = False
				colvarFk_EpocaLectiva.IsReadOnly = False
				schema.Columns.Add(colvarFk_EpocaLectiva)

				Dim colvarFk_FichaApoio As New TableSchema.TableColumn(schema)
				colvarFk_FichaApoio.ColumnName = "FK_FichaApoio"
				colvarFk_FichaApoio.DataType = DbType.Int32
				colvarFk_FichaApoio.MaxLength = 0
				colvarFk_FichaApoio.AutoIncrement = False
				colvarFk_FichaApoio.IsNullable = True
				colvarFk_FichaApoio.IsPrimaryKey = False
				colvarFk_FichaApoio.IsForeignKey = False
				colvarFk_FichaApoio.IsReadOnly = False
				schema.Columns.Add(colvarFk_FichaApoio)

				' Texto is the only string column here and the only nullable column without a
				' HasValue property.
				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				schema.Columns.Add(colvarTexto)

				' Storing BaseSchema satisfies the check in Schema on later reads; AddSchema
				' registers the finished table with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_RelatoriosApoios", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the column list is built on demand when no record has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is non-nullable and auto-incremented, so it is read directly as Integer with no
		''' NULL substitution.
		''' </summary>
		<XmlAttribute("Pk_Relatorio")> _
		Public Property Pk_Relatorio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Relatorio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Relatorio, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1 January 1900. A row really dated 1900-01-01 reads identically, so use
		''' DataRelatorioHasValue to detect a missing date.
		''' </summary>
		<XmlAttribute("DataRelatorio")> _
		Public Property DataRelatorio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRelatorio, value)
			End Set
		End Property

		''' <summary>
		''' Writing False stores NULL. Writing True on a NULL date stores 1900-01-01, the same value
		''' the getter already substituted, so DataRelatorio reads the same before and after, but
		''' the column is no longer NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataRelatorioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio)
				If Not value Then
					SetColumnValue(Columns.DataRelatorio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRelatorio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. The setter always stores a number, so clearing the column must go
		''' through Fk_EpocaLectivaHasValue.
		''' </summary>
		<XmlAttribute("Fk_EpocaLectiva")> _
		Public Property Fk_EpocaLectiva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EpocaLectiva, value)
			End Set
		End Property

		''' <summary>
		''' Writing True keeps an existing value, so 5 stays 5, and only turns a NULL into 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EpocaLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EpocaLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_EpocaLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EpocaLectiva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_EpocaLectiva. A returned 0 may mean either a stored 0 or no
		''' value.
		''' </summary>
		<XmlAttribute("Fk_FichaApoio")> _
		Public Property Fk_FichaApoio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FichaApoio, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL. True stores 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FichaApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_FichaApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FichaApoio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passes the stored text through with no substitution, unlike the numeric and date
		''' properties.
		''' </summary>
		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup: index 0 is whatever GetTableSchema added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_RelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataRelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EpocaLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FichaApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last column added, so a column appended later would not move it, but one
		''' inserted earlier would.
		''' </summary>
		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names used as keys into the record's column values; they must match the ColumnName
		''' strings set in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic structure needs an instance member; the shared names
			''' are the useful part.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Relatorio As String = "PK_Relatorio"
			Public Shared DataRelatorio As String = "DataRelatorio"
			Public Shared Fk_EpocaLectiva As String = "FK_EpocaLectiva"
			Public Shared Fk_FichaApoio As String = "FK_FichaApoio"
			Public Shared Texto As String = "Texto"
		End Structure
#End Region
	End Class
End Namespace
