Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaSintesesAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaSintesesAvaliacao
		Inherits ActiveRecord(Of EquipaPedagogicaSintesesAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row of M_EquipaPedagogicaSintesesAvaliacao. The schema is built
		''' before SetDefaults and MarkNew, because both work against it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults replaces SetDefaults only when useDatabaseDefaults is True. Otherwise the
		''' new object carries no defaults at all.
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
		''' Loads one existing row by its PK_EquipaPedagogicaSintesesAvaliacao value after the
		''' schema and defaults are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column and value, for example Columns.Fk_TipoAvaliacaoQualitativa
		''' with 3, instead of by the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' A single shared entry that the constructors and the Schema property use to make sure the
		''' table metadata exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Fills BaseSchema on demand, so static callers get a complete schema without constructing
		''' a record first.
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
		''' Builds the metadata for the four columns of dbo.M_EquipaPedagogicaSintesesAvaliacao
		''' once, guarded by IsSchemaInitialized, and registers it under SubSonicProvider. Index 0
		''' is the key, followed by the three nullable Int32 columns in the order added.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaSintesesAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EquipaPedagogicaSintesesAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaSintesesAvaliacao.ColumnName = "PK_EquipaPedagogicaSintesesAvaliacao"
				colvarPk_EquipaPedagogicaSintesesAvaliacao.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaSintesesAvaliacao.MaxLength = 0
				' The database generates this key on insert.
				colvarPk_EquipaPedagogicaSintesesAvaliacao.AutoIncrement = True
				colvarPk_EquipaPedagogicaSintesesAvaliacao.IsNullable = False
				colvarPk_EquipaPedagogicaSintesesAvaliacao.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaSintesesAvaliacao.IsForeignKey = False
				colvarPk_EquipaPedagogicaSintesesAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaSintesesAvaliacao)

				Dim colvarFk_AvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQualitativa.ColumnName = "FK_AvaliacaoQualitativa"
				colvarFk_AvaliacaoQualitativa.DataType = DbType.Int32
				colvarFk_AvaliacaoQualitativa.MaxLength = 0
				colvarFk_AvaliacaoQualitativa.AutoIncrement = False
				colvarFk_AvaliacaoQualitativa.IsNullable = True
				colvarFk_AvaliacaoQualitativa.IsPrimaryKey = False
				colvarFk_AvaliacaoQualitativa.IsForeignKey = True
				colvarFk_AvaliacaoQualitativa.IsReadOnly = False
				' Points at D_AvaliacaoQualitativa through ForeignKeyTableName.
				' FK_TipoAvaliacaoQualitativa likewise names D_TipoAvaliacaoQualitativa.
				colvarFk_AvaliacaoQualitativa.ForeignKeyTableName = "D_AvaliacaoQualitativa"
				schema.Columns.Add(colvarFk_AvaliacaoQualitativa)

				Dim colvarFk_EquipaPedagogicaSinteses As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaSinteses.ColumnName = "FK_EquipaPedagogicaSinteses"
				colvarFk_EquipaPedagogicaSinteses.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaSinteses.MaxLength = 0
				colvarFk_EquipaPedagogicaSinteses.AutoIncrement = False
				colvarFk_EquipaPedagogicaSinteses.IsNullable = True
				colvarFk_EquipaPedagogicaSinteses.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaSinteses.IsForeignKey = False
				colvarFk_EquipaPedagogicaSinteses.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaSinteses)

				Dim colvarFk_TipoAvaliacaoQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacaoQualitativa.ColumnName = "FK_TipoAvaliacaoQualitativa"
				colvarFk_TipoAvaliacaoQualitativa.DataType = DbType.Int32
				colvarFk_TipoAvaliacaoQualitativa.MaxLength = 0
				colvarFk_TipoAvaliacaoQualitativa.AutoIncrement = False
				colvarFk_TipoAvaliacaoQualitativa.IsNullable = True
				colvarFk_TipoAvaliacaoQualitativa.IsPrimaryKey = False
				colvarFk_TipoAvaliacaoQualitativa.IsForeignKey = True
				colvarFk_TipoAvaliacaoQualitativa.IsReadOnly = False
				colvarFk_TipoAvaliacaoQualitativa.ForeignKeyTableName = "D_TipoAvaliacaoQualitativa"
				schema.Columns.Add(colvarFk_TipoAvaliacaoQualitativa)

				' Only after BaseSchema is assigned does the Schema property stop calling
				' SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagogicaSintesesAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; it goes through Schema, so it works even before the
		''' first instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaSintesesAvaliacao")> _
		Public Property Pk_EquipaPedagogicaSintesesAvaliacao() As Integer
			Get
				' The key is non-nullable, so it is read directly as Integer without the 0
				' fallback used by the other columns.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaSintesesAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaSintesesAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_AvaliacaoQualitativa")> _
		Public Property Fk_AvaliacaoQualitativa() As Integer
			Get
				' A NULL in FK_AvaliacaoQualitativa comes back as 0. Callers that must tell 0 from
				' NULL should read Fk_AvaliacaoQualitativaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQualitativa, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML serialization; only the Integer property is written, so NULL serializes
		''' as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True turns a NULL into 0 but leaves an existing
				' value, for example 4, untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQualitativa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaSinteses")> _
		Public Property Fk_EquipaPedagogicaSinteses() As Integer
			Get
				' Same NULL-to-0 reading as the other nullable integers;
				' Fk_EquipaPedagogicaSintesesHasValue reports the NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaSinteses)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquipaPedagogicaSinteses, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaSintesesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaSinteses) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaSinteses)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaSinteses, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaSinteses, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoAvaliacaoQualitativa")> _
		Public Property Fk_TipoAvaliacaoQualitativa() As Integer
			Get
				' NULL reads as 0 here too, so Fk_TipoAvaliacaoQualitativaHasValue is the only way
				' to see that no type is set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, with a NULL column, setting Fk_TipoAvaliacaoQualitativaHasValue =
				' True stores 0. With a stored 2, it stays 2.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacaoQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacaoQualitativa, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups: 0 to 3 follow the Columns.Add order in GetTableSchema, and
		''' reordering those calls changes what each accessor returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagogicaSintesesAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaSintesesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name constants shared by all property getters and setters; they must match the
		''' ColumnName strings in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaSintesesAvaliacao As String = "PK_EquipaPedagogicaSintesesAvaliacao"
			Public Shared Fk_AvaliacaoQualitativa As String = "FK_AvaliacaoQualitativa"
			Public Shared Fk_EquipaPedagogicaSinteses As String = "FK_EquipaPedagogicaSinteses"
			Public Shared Fk_TipoAvaliacaoQualitativa As String = "FK_TipoAvaliacaoQualitativa"
		End Structure
#End Region
	End Class
End Namespace
