Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_VersaoWeb table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VersaoWeb
		Inherits ActiveRecord(Of VersaoWeb)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps comes first so SetDefaults has the schema's columns. MarkNew then makes a
		''' save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults are set. With True, ForceDefaults is used instead of
		''' SetDefaults.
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
		''' LoadByKey runs after the defaults, so the loaded row's values win. The record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column, e.g. New("Versao", "1.0").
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
		''' Lazily builds the schema so shared members can be used without an instance.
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
			' The schema is built and registered with the provider only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_VersaoWeb", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order 0 PK_VersaoWeb, 1 FK_Escola, 2 Versao. The typed
				' column properties rely on these indexes.
				Dim colvarPk_VersaoWeb As New TableSchema.TableColumn(schema)
				colvarPk_VersaoWeb.ColumnName = "PK_VersaoWeb"
				colvarPk_VersaoWeb.DataType = DbType.Int32
				colvarPk_VersaoWeb.MaxLength = 0
				colvarPk_VersaoWeb.AutoIncrement = True
				colvarPk_VersaoWeb.IsNullable = False
				colvarPk_VersaoWeb.IsPrimaryKey = True
				colvarPk_VersaoWeb.IsForeignKey = False
				colvarPk_VersaoWeb.IsReadOnly = False
				schema.Columns.Add(colvarPk_VersaoWeb)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				' Nullable foreign key. Its null state is exposed through Fk_EscolaHasValue.
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarVersao As New TableSchema.TableColumn(schema)
				colvarVersao.ColumnName = "Versao"
				colvarVersao.DataType = DbType.String
				' Text column with a length limit of 50.
				colvarVersao.MaxLength = 50
				colvarVersao.AutoIncrement = False
				colvarVersao.IsNullable = True
				colvarVersao.IsPrimaryKey = False
				colvarVersao.IsForeignKey = False
				colvarVersao.IsReadOnly = False
				schema.Columns.Add(colvarVersao)

				BaseSchema = schema
				' Registered under the table name with the same provider that the table was
				' created with.
				DataService.Providers("SubSonicProvider").AddSchema("D_VersaoWeb", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_VersaoWeb")> _
		Public Property Pk_VersaoWeb() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VersaoWeb)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VersaoWeb, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0, so 0 is ambiguous without Fk_EscolaHasValue.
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
				' False writes null. True writes 0 only if the column is null, so an existing key
				' is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Versao")> _
		Public Property Versao() As String
			Get
				' Read as a plain String, so a null column comes back as Nothing rather than a
				' default value.
				Return GetColumnValue(Of String)(Columns.Versao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Versao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Depends on the add order in GetTableSchema. Reordering there changes the result.
		''' </summary>
		Public Shared ReadOnly Property Pk_VersaoWebColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The name strings must match the ColumnName values in GetTableSchema, or reads and writes
		''' will address the wrong column.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_VersaoWeb As String = "PK_VersaoWeb"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Versao As String = "Versao"
		End Structure
#End Region
	End Class
End Namespace
