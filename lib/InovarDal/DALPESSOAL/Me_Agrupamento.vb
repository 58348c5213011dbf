Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Agrupamentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Agrupamento
		Inherits ActiveRecord(Of Me_Agrupamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Calls SetSQLProps first because SetDefaults works from the column definitions, so the
		''' shared schema must exist before any defaults are applied. MarkNew then flags the
		''' instance as a new record rather than one loaded from the database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, because this overload
		''' never calls InitSetDefaults. When it is True, ForceDefaults runs in place of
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
		''' Fills the record from the row whose primary key equals keyID. MarkNew is not called
		''' here, so the record's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the names in the Columns structure, for example
		''' Columns.Cod_Agrupamento, which resolves to "Cod_Agrupamento".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' It is Shared so that the constructors and the shared Schema property can all reach it
		''' before any instance state exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so CreateQuery and the typed column properties
		''' work even if no instance has been constructed yet.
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
		''' The IsSchemaInitialized guard keeps this body from rebuilding an existing schema. The
		''' order of the Add calls fixes the column indexes: 0 is Nome_Agrupamento, 1 is
		''' PK_Agrupamento and 2 is Cod_Agrupamento.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Agrupamentos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarNome_Agrupamento As New TableSchema.TableColumn(schema)
				colvarNome_Agrupamento.ColumnName = "Nome_Agrupamento"
				colvarNome_Agrupamento.DataType = DbType.String
				colvarNome_Agrupamento.MaxLength = 0
				colvarNome_Agrupamento.AutoIncrement = False
				colvarNome_Agrupamento.IsNullable = True
				colvarNome_Agrupamento.IsPrimaryKey = False
				colvarNome_Agrupamento.IsForeignKey = False
				colvarNome_Agrupamento.IsReadOnly = False
				schema.Columns.Add(colvarNome_Agrupamento)

				' The key column is auto-incremented by the database and cannot be null.
				Dim colvarPk_Agrupamento As New TableSchema.TableColumn(schema)
				colvarPk_Agrupamento.ColumnName = "PK_Agrupamento"
				colvarPk_Agrupamento.DataType = DbType.Int32
				colvarPk_Agrupamento.MaxLength = 0
				colvarPk_Agrupamento.AutoIncrement = True
				colvarPk_Agrupamento.IsNullable = False
				colvarPk_Agrupamento.IsPrimaryKey = True
				colvarPk_Agrupamento.IsForeignKey = False
				colvarPk_Agrupamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_Agrupamento)

				Dim colvarCod_Agrupamento As New TableSchema.TableColumn(schema)
				colvarCod_Agrupamento.ColumnName = "Cod_Agrupamento"
				colvarCod_Agrupamento.DataType = DbType.Int32
				colvarCod_Agrupamento.MaxLength = 0
				colvarCod_Agrupamento.AutoIncrement = False
				colvarCod_Agrupamento.IsNullable = True
				colvarCod_Agrupamento.IsPrimaryKey = False
				colvarCod_Agrupamento.IsForeignKey = False
				colvarCod_Agrupamento.IsReadOnly = False
				schema.Columns.Add(colvarCod_Agrupamento)

				' Stores the schema for Schema to return and registers it under "ME_Agrupamentos"
				' with the SubSonicProviderPessoal provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Agrupamentos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema so the schema gets built if nothing has built it
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Nome_Agrupamento")> _
		Public Property Nome_Agrupamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome_Agrupamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome_Agrupamento, value)
			End Set
		End Property

		<XmlAttribute("Pk_Agrupamento")> _
		Public Property Pk_Agrupamento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Agrupamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Agrupamento, value)
			End Set
		End Property

		<XmlAttribute("Cod_Agrupamento")> _
		Public Property Cod_Agrupamento() As Integer
			Get
				' A null column reads as 0, so a stored 0 and a missing value look the same here;
				' Cod_AgrupamentoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Agrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Agrupamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Cod_AgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Agrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True on a null column stores 0. Setting True
				' on a column that already holds a value leaves it alone, so 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Agrupamento)
				If Not value Then
					SetColumnValue(Columns.Cod_Agrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Agrupamento, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Nome_AgrupamentoColumn() As TableSchema.TableColumn
			Get
				' These indexes follow the order of the Add calls in GetTableSchema; if those
				' calls are reordered, these properties return the wrong column.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_AgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_AgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each constant must equal the ColumnName set in GetTableSchema. Pk_Agrupamento holds
		''' "PK_Agrupamento", with an upper-case PK, unlike its member and XML attribute names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Nome_Agrupamento As String = "Nome_Agrupamento"
			Public Shared Pk_Agrupamento As String = "PK_Agrupamento"
			Public Shared Cod_Agrupamento As String = "Cod_Agrupamento"
		End Structure
#End Region
	End Class
End Namespace
