Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheirosEquipaPedagogicaActas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheirosEquipaPedagogicaActa
		Inherits ActiveRecord(Of FicheirosEquipaPedagogicaActa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the schema, applies base-class defaults and marks the instance new, in that
		''' order, so defaults are set against a built schema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves every column without defaults, because InitSetDefaults is not
		''' called here; True calls ForceDefaults instead.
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
		''' Fills the record from the row whose primary key equals keyID; it does not call MarkNew,
		''' leaving the record state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column such as Columns.Numero; the name must match one of the three
		''' columns defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema, so column access always has a built
		''' table definition behind it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is Nothing, letting CreateQuery and the column
		''' properties be used statically.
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
		''' Runs only while IsSchemaInitialized is False. The table name here is the plural
		''' FicheirosEquipaPedagogicaActas while the class name is singular, so queries and
		''' registration use this string, not the class name. Column order sets the indexes 0, 1 and
		''' 2 used by the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Bound to the SubSonicProviderImagens provider, matching the provider the schema
				' is registered with.
				Dim schema As New TableSchema.Table("FicheirosEquipaPedagogicaActas", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FicheirosEquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarPk_FicheirosEquipaPedagogicaActas.ColumnName = "PK_FicheirosEquipaPedagogicaActas"
				colvarPk_FicheirosEquipaPedagogicaActas.DataType = DbType.Int32
				colvarPk_FicheirosEquipaPedagogicaActas.MaxLength = 0
				colvarPk_FicheirosEquipaPedagogicaActas.AutoIncrement = True
				colvarPk_FicheirosEquipaPedagogicaActas.IsNullable = False
				colvarPk_FicheirosEquipaPedagogicaActas.IsPrimaryKey = True
				colvarPk_FicheirosEquipaPedagogicaActas.IsForeignKey = False
				colvarPk_FicheirosEquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheirosEquipaPedagogicaActas)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				' MaxLength is left at 0 for this string column, so the schema sets no length
				' limit here.
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				' Numero is nullable, which is why its property reads a Nullable(Of Integer) and
				' offers NumeroHasValue.
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				' Setting BaseSchema ends the lazy rebuilds in Schema; the schema is then
				' registered under the table name with the same provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("FicheirosEquipaPedagogicaActas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FicheirosEquipaPedagogicaActas")> _
		Public Property Pk_FicheirosEquipaPedagogicaActas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheirosEquipaPedagogicaActas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheirosEquipaPedagogicaActas, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Read directly as String with no conversion, so whatever GetColumnValue returns
				' for a NULL Descricao reaches the caller unchanged.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' NULL is mapped to 0, so Numero = 0 can mean either a stored zero or no value;
				' check NumeroHasValue first.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any integer replaces a NULL, so there is no way to write NULL through
				' this setter; use NumeroHasValue = False for that.
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True writes 0 only when Numero is currently NULL, so 3 stays
				' 3 while NULL becomes 0.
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
		Public Shared ReadOnly Property Pk_FicheirosEquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 depends on Numero being the third column added in GetTableSchema, after the key
		''' and Descricao.
		''' </summary>
		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs an instance member; the Shared
			''' names are what callers use.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Values must equal the ColumnName strings in GetTableSchema, since they are the keys
			''' for GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Pk_FicheirosEquipaPedagogicaActas As String = "PK_FicheirosEquipaPedagogicaActas"
			Public Shared Descricao As String = "Descricao"
			Public Shared Numero As String = "Numero"
		End Structure
#End Region
	End Class
End Namespace
