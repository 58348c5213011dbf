Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasMISI
		Inherits ActiveRecord(Of EscolasMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. Schema setup comes before SetDefaults and MarkNew because both
		''' act on the column list built by GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This path never calls SetDefaults. ForceDefaults runs only when useDatabaseDefaults is
		''' True.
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
		''' Defaults are applied before LoadByKey, so the loaded column values replace them. There
		''' is no MarkNew call on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row through LoadByParam on a single column. Use a Columns constant such as
		''' Columns.Cod_Escola as the name.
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
		''' Calls SetSQLProps while BaseSchema is still Nothing, so Schema can be used from shared
		''' members without an instance.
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
		''' Runs its body only while IsSchemaInitialized is False. It then assigns BaseSchema and
		''' registers the table with the SubSonicProvider provider. The six columns are added in the
		''' order 0 to 5 that the typed column accessors index into.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolasMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EscolaMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolaMISI.ColumnName = "PK_EscolaMISI"
				colvarPk_EscolaMISI.DataType = DbType.Int32
				colvarPk_EscolaMISI.MaxLength = 0
				' This key is auto-incremented and non-nullable, hence the plain Integer property
				' below.
				colvarPk_EscolaMISI.AutoIncrement = True
				colvarPk_EscolaMISI.IsNullable = False
				colvarPk_EscolaMISI.IsPrimaryKey = True
				colvarPk_EscolaMISI.IsForeignKey = False
				colvarPk_EscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaMISI)

				Dim colvarAgrup_Id As New TableSchema.TableColumn(schema)
				' The database name is Agrup_ID, while the property and the Columns field are
				' spelled Agrup_Id. Lookups use the Columns string, not the property name.
				colvarAgrup_Id.ColumnName = "Agrup_ID"
				colvarAgrup_Id.DataType = DbType.Int32
				colvarAgrup_Id.MaxLength = 0
				colvarAgrup_Id.AutoIncrement = False
				colvarAgrup_Id.IsNullable = True
				colvarAgrup_Id.IsPrimaryKey = False
				' Unlike the FK_ columns in the other tables, this column is not flagged as a
				' foreign key, and no linked table is recorded for it.
				colvarAgrup_Id.IsForeignKey = False
				colvarAgrup_Id.IsReadOnly = False
				schema.Columns.Add(colvarAgrup_Id)

				Dim colvarCod_Escola As New TableSchema.TableColumn(schema)
				colvarCod_Escola.ColumnName = "Cod_Escola"
				colvarCod_Escola.DataType = DbType.Int32
				colvarCod_Escola.MaxLength = 0
				colvarCod_Escola.AutoIncrement = False
				colvarCod_Escola.IsNullable = True
				colvarCod_Escola.IsPrimaryKey = False
				colvarCod_Escola.IsForeignKey = False
				colvarCod_Escola.IsReadOnly = False
				schema.Columns.Add(colvarCod_Escola)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				' Nome allows up to 255 characters, while Sede and Freguesia allow 50 each.
				colvarNome.MaxLength = 255
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarSede As New TableSchema.TableColumn(schema)
				colvarSede.ColumnName = "Sede"
				colvarSede.DataType = DbType.String
				colvarSede.MaxLength = 50
				colvarSede.AutoIncrement = False
				colvarSede.IsNullable = True
				colvarSede.IsPrimaryKey = False
				colvarSede.IsForeignKey = False
				colvarSede.IsReadOnly = False
				schema.Columns.Add(colvarSede)

				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.String
				colvarFreguesia.MaxLength = 50
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EscolasMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Reaches the schema through the Schema property, which builds it if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolaMISI")> _
		Public Property Pk_EscolaMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaMISI, value)
			End Set
		End Property

		<XmlAttribute("Agrup_Id")> _
		Public Property Agrup_Id() As Integer
			Get
				' NULL maps to 0. Agrup_IdHasValue tells this apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Agrup_Id, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Agrup_IdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True writes 0 only if the column is NULL, so a present value
				' is never overwritten.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id)
				If Not value Then
					SetColumnValue(Columns.Agrup_Id, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Agrup_Id, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Cod_Escola")> _
		Public Property Cod_Escola() As Integer
			Get
				' Uses the same NULL-to-0 rule as Agrup_Id.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Cod_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with Cod_Escola NULL, setting True stores 0, after which Cod_Escola
				' reads 0 and Cod_EscolaHasValue reads True. Setting False then stores NULL again.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				If Not value Then
					SetColumnValue(Columns.Cod_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				' String columns are exposed directly and have no HasValue companion property.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("Sede")> _
		Public Property Sede() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sede)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sede, value)
			End Set
		End Property

		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Freguesia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Freguesia, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 relies on the key being the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Agrup_IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SedeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last of the six columns. Adding a column before Freguesia in
				' GetTableSchema shifts this index.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings the property accessors use. Each must equal a ColumnName
		''' set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a structure must declare an instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EscolaMISI As String = "PK_EscolaMISI"
			Public Shared Agrup_Id As String = "Agrup_ID"
			Public Shared Cod_Escola As String = "Cod_Escola"
			Public Shared Nome As String = "Nome"
			Public Shared Sede As String = "Sede"
			Public Shared Freguesia As String = "Freguesia"
		End Structure
#End Region
	End Class
End Namespace
