Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RequisicaoPorSinistro table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RequisicaoPorSinistro
		Inherits ActiveRecord(Of RequisicaoPorSinistro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the S_RequisicaoPorSinistro table, in schema dbo on the
		''' SubSonicProviderSase provider, onto a SubSonic ActiveRecord. The record has an
		''' auto-increment integer key, a nullable date, a nullable foreign key and a nullable
		''' number. Every constructor first calls SetSQLProps, which builds and registers the table
		''' schema once per type, so column lookups work before any value is read or loaded. Value
		''' properties read and write through the Columns name constants, while the typed column
		''' accessors fetch schema columns by the position GetTableSchema gives them. Each nullable
		''' column pairs a value property, which turns database null into a placeholder, with a
		''' HasValue flag that tells the two cases apart.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			' Flags the instance as new, so a later save inserts a row instead of updating one.
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, SetDefaults is skipped and no defaults are applied at
		''' all. When it is True, ForceDefaults runs in place of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called here, so the
		''' record is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching columnName against columnValue. columnName is expected to be a
		''' database column name such as Columns.Numero.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property route through here. Only the first call does
		''' any work, because GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
		''' typed column accessors work before any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard keeps the schema built and registered only once. Later calls leave
			' BaseSchema and the provider registration as they are.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_RequisicaoPorSinistro", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order that the typed column accessors depend on:
				' key at index 0, Data at 1, the foreign key at 2 and Numero at 3. Reordering
				' these blocks changes what those accessors return.
				Dim colvarPk_RequisicaoPorSinistro As New TableSchema.TableColumn(schema)
				colvarPk_RequisicaoPorSinistro.ColumnName = "PK_RequisicaoPorSinistro"
				colvarPk_RequisicaoPorSinistro.DataType = DbType.Int32
				colvarPk_RequisicaoPorSinistro.MaxLength = 0
				colvarPk_RequisicaoPorSinistro.AutoIncrement = True
				colvarPk_RequisicaoPorSinistro.IsNullable = False
				colvarPk_RequisicaoPorSinistro.IsPrimaryKey = True
				colvarPk_RequisicaoPorSinistro.IsForeignKey = False
				colvarPk_RequisicaoPorSinistro.IsReadOnly = False
				schema.Columns.Add(colvarPk_RequisicaoPorSinistro)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarFk_RequisicaoPorSinistro_Sinistro As New TableSchema.TableColumn(schema)
				colvarFk_RequisicaoPorSinistro_Sinistro.ColumnName = "FK_RequisicaoPorSinistro_Sinistro"
				colvarFk_RequisicaoPorSinistro_Sinistro.DataType = DbType.Int32
				colvarFk_RequisicaoPorSinistro_Sinistro.MaxLength = 0
				colvarFk_RequisicaoPorSinistro_Sinistro.AutoIncrement = False
				colvarFk_RequisicaoPorSinistro_Sinistro.IsNullable = True
				colvarFk_RequisicaoPorSinistro_Sinistro.IsPrimaryKey = False
				colvarFk_RequisicaoPorSinistro_Sinistro.IsForeignKey = True
				colvarFk_RequisicaoPorSinistro_Sinistro.IsReadOnly = False
				colvarFk_RequisicaoPorSinistro_Sinistro.ForeignKeyTableName = "S_RequisicaoPorSinistro_Sinistro"
				schema.Columns.Add(colvarFk_RequisicaoPorSinistro_Sinistro)

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				' BaseSchema is assigned so the Schema property returns this table from now on.
				' AddSchema then registers the table with the named provider under its table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RequisicaoPorSinistro", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema, building the schema first if it has not
		''' been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RequisicaoPorSinistro")> _
		Public Property Pk_RequisicaoPorSinistro() As Integer
			Get
				' Read as a plain Integer, because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RequisicaoPorSinistro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RequisicaoPorSinistro, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A database null comes back as 1 January 1900 instead of raising an error. A real
				' date and a missing one can therefore look alike here, so use DataHasValue to
				' tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only Data is written as an attribute, and a null date appears as
		''' the 1900 placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores database null. Setting True keeps any existing date and
				' only writes 1 January 1900 when the column was null, after which DataHasValue
				' reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RequisicaoPorSinistro_Sinistro")> _
		Public Property Fk_RequisicaoPorSinistro_Sinistro() As Integer
			Get
				' A null column reads as 0, exactly like a stored 0. Check
				' Fk_RequisicaoPorSinistro_SinistroHasValue to distinguish the two.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoPorSinistro_Sinistro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RequisicaoPorSinistro_Sinistro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RequisicaoPorSinistro_SinistroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoPorSinistro_Sinistro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' With the column null, setting True writes 0. With the column holding 15, setting
				' True leaves 15 in place, and setting False clears it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RequisicaoPorSinistro_Sinistro)
				If Not value Then
					SetColumnValue(Columns.Fk_RequisicaoPorSinistro_Sinistro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RequisicaoPorSinistro_Sinistro, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' Null reads as 0, the same as a stored 0. NumeroHasValue is the only way to tell
				' them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills in 0 only when Numero is null, so an existing number such as
				' 7 survives the call.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The column is picked by index 0, not by name, so it matches whichever column
		''' GetTableSchema adds first.
		''' </summary>
		Public Shared ReadOnly Property Pk_RequisicaoPorSinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RequisicaoPorSinistro_SinistroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings that every property getter and setter uses as keys. They must match
		''' the database names exactly, with PK_ and FK_ in upper case even though the properties
		''' use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RequisicaoPorSinistro As String = "PK_RequisicaoPorSinistro"
			Public Shared Data As String = "Data"
			Public Shared Fk_RequisicaoPorSinistro_Sinistro As String = "FK_RequisicaoPorSinistro_Sinistro"
			Public Shared Numero As String = "Numero"
		End Structure
#End Region
	End Class
End Namespace
