Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_NacionalidadeMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NacionalidadeMISI
		Inherits ActiveRecord(Of NacionalidadeMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new, unsaved record. The schema is set up first, then SetDefaults fills
		''' column defaults, and MarkNew flags the row as not yet in the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults of any kind are applied. With True, ForceDefaults is used in
		''' place of SetDefaults.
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
		''' Loads by primary key, leaving the record's new or loaded state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column, for instance New(Columns.IDWinga, 12).
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the shared entry point for schema setup, and it is cheap to repeat because
		''' GetTableSchema only builds when IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily the first time it is read while BaseSchema is Nothing.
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
		''' The three columns are added as key, IDWinga and Nacionalidade, and the typed accessors
		''' below depend on exactly that index order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_NacionalidadeMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_NacionalidadeMISI As New TableSchema.TableColumn(schema)
				colvarPk_NacionalidadeMISI.ColumnName = "PK_NacionalidadeMISI"
				colvarPk_NacionalidadeMISI.DataType = DbType.Int32
				colvarPk_NacionalidadeMISI.MaxLength = 0
				colvarPk_NacionalidadeMISI.AutoIncrement = True
				colvarPk_NacionalidadeMISI.IsNullable = False
				colvarPk_NacionalidadeMISI.IsPrimaryKey = True
				colvarPk_NacionalidadeMISI.IsForeignKey = False
				colvarPk_NacionalidadeMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_NacionalidadeMISI)

				' IDWinga is a nullable integer, which is why its property below maps NULL to 0
				' and has a companion HasValue flag.
				Dim colvarIDWinga As New TableSchema.TableColumn(schema)
				colvarIDWinga.ColumnName = "IDWinga"
				colvarIDWinga.DataType = DbType.Int32
				colvarIDWinga.MaxLength = 0
				colvarIDWinga.AutoIncrement = False
				colvarIDWinga.IsNullable = True
				colvarIDWinga.IsPrimaryKey = False
				colvarIDWinga.IsForeignKey = False
				colvarIDWinga.IsReadOnly = False
				schema.Columns.Add(colvarIDWinga)

				Dim colvarNacionalidade As New TableSchema.TableColumn(schema)
				colvarNacionalidade.ColumnName = "Nacionalidade"
				colvarNacionalidade.DataType = DbType.String
				colvarNacionalidade.MaxLength = 0
				colvarNacionalidade.AutoIncrement = False
				colvarNacionalidade.IsNullable = True
				colvarNacionalidade.IsPrimaryKey = False
				colvarNacionalidade.IsForeignKey = False
				colvarNacionalidade.IsReadOnly = False
				schema.Columns.Add(colvarNacionalidade)

				' BaseSchema is set and the schema is registered with the SubSonicProvider under
				' the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_NacionalidadeMISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_NacionalidadeMISI")> _
		Public Property Pk_NacionalidadeMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NacionalidadeMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NacionalidadeMISI, value)
			End Set
		End Property

		<XmlAttribute("IDWinga")> _
		Public Property IDWinga() As Integer
			Get
				' A NULL IDWinga comes back as 0, so a stored 0 and a missing value look the same
				' here; use IDWingaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDWinga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing any integer, 0 included, leaves the column non-NULL.
				SetColumnValue(Columns.IDWinga, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization by XmlIgnore, so serialized output carries only the
		''' IDWinga attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDWingaHasValue() As Boolean
			Get
				' Reports whether the column currently holds a non-NULL value.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDWinga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL, and True sets 0 only if it was NULL. For
				' example, a stored 5 stays 5 when this is set to True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDWinga)
				If Not value Then
					SetColumnValue(Columns.IDWinga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDWinga, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nacionalidade")> _
		Public Property Nacionalidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nacionalidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nacionalidade, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_NacionalidadeMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDWingaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NacionalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names used for value lookups; x is the instance member a
		''' Visual Basic structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_NacionalidadeMISI As String = "PK_NacionalidadeMISI"
			Public Shared IDWinga As String = "IDWinga"
			Public Shared Nacionalidade As String = "Nacionalidade"
		End Structure
#End Region
	End Class
End Namespace
