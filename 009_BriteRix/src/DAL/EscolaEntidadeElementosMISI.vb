Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolaEntidadeElementosMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaEntidadeElementosMISI
		Inherits ActiveRecord(Of EscolaEntidadeElementosMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record. The schema is built first, defaults are applied, and MarkNew makes
		''' the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Calls ForceDefaults only when useDatabaseDefaults is True. SetDefaults is never called
		''' here.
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
		''' Loads an existing row by primary key once the schema and defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column value; columnName should come from Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so CreateQuery and the typed columns work without an
		''' instance.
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
		''' Builds the definition only once, behind IsSchemaInitialized. Columns are added in the
		''' order 0 to 2 that the typed column properties rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolaEntidadeElementosMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment primary key, not nullable, filled in by the database on insert.
				Dim colvarPk_EscolaEntidadeElementosMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolaEntidadeElementosMISI.ColumnName = "PK_EscolaEntidadeElementosMISI"
				colvarPk_EscolaEntidadeElementosMISI.DataType = DbType.Int32
				colvarPk_EscolaEntidadeElementosMISI.MaxLength = 0
				colvarPk_EscolaEntidadeElementosMISI.AutoIncrement = True
				colvarPk_EscolaEntidadeElementosMISI.IsNullable = False
				colvarPk_EscolaEntidadeElementosMISI.IsPrimaryKey = True
				colvarPk_EscolaEntidadeElementosMISI.IsForeignKey = False
				colvarPk_EscolaEntidadeElementosMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaEntidadeElementosMISI)

				' Nullable foreign key to D_Escola; its property maps null to 0.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Nullable string of up to 255 characters, passed through as is by
				' DesignacaoElemento.
				Dim colvarDesignacaoElemento As New TableSchema.TableColumn(schema)
				colvarDesignacaoElemento.ColumnName = "DesignacaoElemento"
				colvarDesignacaoElemento.DataType = DbType.String
				colvarDesignacaoElemento.MaxLength = 255
				colvarDesignacaoElemento.AutoIncrement = False
				colvarDesignacaoElemento.IsNullable = True
				colvarDesignacaoElemento.IsPrimaryKey = False
				colvarDesignacaoElemento.IsForeignKey = False
				colvarDesignacaoElemento.IsReadOnly = False
				schema.Columns.Add(colvarDesignacaoElemento)

				' Stores the schema for Schema to return and registers it with the named provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EscolaEntidadeElementosMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema guarantees the definition exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolaEntidadeElementosMISI")> _
		Public Property Pk_EscolaEntidadeElementosMISI() As Integer
			Get
				' Read as a plain Integer because the key column cannot be null.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaEntidadeElementosMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaEntidadeElementosMISI, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null link reads as 0; use Fk_EscolaHasValue to see whether a value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True writes 0 only if it is null, keeping any existing
				' key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DesignacaoElemento")> _
		Public Property DesignacaoElemento() As String
			Get
				' A null column returns Nothing; no substitute value is used.
				Return GetColumnValue(Of String)(Columns.DesignacaoElemento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DesignacaoElemento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EscolaEntidadeElementosMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 matches the third and last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoElementoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings the properties use; each must match the schema's
		''' ColumnName, including the PK_ and FK_ casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure must have at least one instance member
			''' besides the Shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EscolaEntidadeElementosMISI As String = "PK_EscolaEntidadeElementosMISI"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared DesignacaoElemento As String = "DesignacaoElemento"
		End Structure
#End Region
	End Class
End Namespace
