Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Seguradoras table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Seguradora
		Inherits ActiveRecord(Of Seguradora)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Fresh insurer row: the schema is ensured, SetDefaults runs, and MarkNew flags the record
		''' as new so saving it goes through the insert path.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped entirely here. Column defaults are applied only through
		''' ForceDefaults when useDatabaseDefaults is True; with False the row starts with no values
		''' set.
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
		''' Loads by PK_Seguradora. Because MarkNew is not called, the record is not flagged as new
		''' by this constructor.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Generic lookup by one column. For example, New Seguradora(Columns.Numero, 3) lets
		''' LoadByParam fetch the row whose Numero is 3.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first in every constructor, so the shared schema is built before defaults or
		''' loading touch any column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first use, so Schema, CreateQuery and the typed column
				' accessors can be called without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Runs the build once per type. After that, IsSchemaInitialized short-circuits and the
			' stored BaseSchema is reused.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Seguradoras", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of Add calls fixes each column's position: Nome 0, Numero 1, Email 2,
				' IDCodigoPostal 3, Morada 4, Morada2 5, NConta 6, PK_Seguradora 7. The typed
				' column properties depend on exactly this order.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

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

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarIDCodigoPostal As New TableSchema.TableColumn(schema)
				colvarIDCodigoPostal.ColumnName = "IDCodigoPostal"
				colvarIDCodigoPostal.DataType = DbType.Int32
				colvarIDCodigoPostal.MaxLength = 0
				colvarIDCodigoPostal.AutoIncrement = False
				colvarIDCodigoPostal.IsNullable = True
				colvarIDCodigoPostal.IsPrimaryKey = False
				colvarIDCodigoPostal.IsForeignKey = False
				colvarIDCodigoPostal.IsReadOnly = False
				schema.Columns.Add(colvarIDCodigoPostal)

				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "Morada"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				Dim colvarMorada2 As New TableSchema.TableColumn(schema)
				colvarMorada2.ColumnName = "Morada2"
				colvarMorada2.DataType = DbType.String
				colvarMorada2.MaxLength = 0
				colvarMorada2.AutoIncrement = False
				colvarMorada2.IsNullable = True
				colvarMorada2.IsPrimaryKey = False
				colvarMorada2.IsForeignKey = False
				colvarMorada2.IsReadOnly = False
				schema.Columns.Add(colvarMorada2)

				' NConta is declared as a string column, so any leading zeros or separators in its
				' values are kept as text rather than converted to a number.
				Dim colvarNConta As New TableSchema.TableColumn(schema)
				colvarNConta.ColumnName = "NConta"
				colvarNConta.DataType = DbType.String
				colvarNConta.MaxLength = 0
				colvarNConta.AutoIncrement = False
				colvarNConta.IsNullable = True
				colvarNConta.IsPrimaryKey = False
				colvarNConta.IsForeignKey = False
				colvarNConta.IsReadOnly = False
				schema.Columns.Add(colvarNConta)

				Dim colvarPk_Seguradora As New TableSchema.TableColumn(schema)
				colvarPk_Seguradora.ColumnName = "PK_Seguradora"
				colvarPk_Seguradora.DataType = DbType.Int32
				colvarPk_Seguradora.MaxLength = 0
				' The primary key is assigned by the database and is non-nullable. For that reason
				' Pk_Seguradora has no HasValue companion and reads a plain Integer.
				colvarPk_Seguradora.AutoIncrement = True
				colvarPk_Seguradora.IsNullable = False
				colvarPk_Seguradora.IsPrimaryKey = True
				colvarPk_Seguradora.IsForeignKey = False
				colvarPk_Seguradora.IsReadOnly = False
				schema.Columns.Add(colvarPk_Seguradora)

				BaseSchema = schema
				' Adds the schema to the provider under the table name, the same provider the
				' Table was created with.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Seguradoras", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				' String columns are nullable, so this getter and the other string getters can
				' return Nothing.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		''' <summary>
		''' Numeric nullable columns serialize through their getters, so a null Numero is written to
		''' XML as 0; NumeroHasValue is excluded from XML.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' A null column yields 0 here, indistinguishable from a stored 0 unless
				' NumeroHasValue is checked.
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
				' False stores Nothing. True stores 0 only when the column is null and leaves an
				' existing value untouched; for example, Numero 5 stays 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("IDCodigoPostal")> _
		Public Property IDCodigoPostal() As Integer
			Get
				' As with Numero, a missing postal code id reads as 0. Use IDCodigoPostalHasValue
				' to see whether the column is actually null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCodigoPostal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDCodigoPostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null IDCodigoPostal makes it 0, not a valid reference by
				' itself. Setting False clears it to Nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal)
				If Not value Then
					SetColumnValue(Columns.IDCodigoPostal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCodigoPostal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		<XmlAttribute("Morada2")> _
		Public Property Morada2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada2, value)
			End Set
		End Property

		<XmlAttribute("NConta")> _
		Public Property NConta() As String
			Get
				Return GetColumnValue(Of String)(Columns.NConta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NConta, value)
			End Set
		End Property

		<XmlAttribute("Pk_Seguradora")> _
		Public Property Pk_Seguradora() As Integer
			Get
				' Read as a non-nullable Integer because the schema marks this key column
				' IsNullable False.
				Return GetColumnValue(Of Integer)(Columns.Pk_Seguradora)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Seguradora, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is Nome only because Nome was the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property IDCodigoPostalColumn() As TableSchema.TableColumn
			Get
				' Position 3 is IDCodigoPostal, the fourth column added. Inserting a new column
				' earlier in GetTableSchema would shift this and every later index.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Morada2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NContaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_SeguradoraColumn() As TableSchema.TableColumn
			Get
				' Last position, 7, matches the key column being added after all seven data
				' columns.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic structure needs at least one instance member; only
			''' the shared names below are meant for use.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The column-name keys used by the property accessors and by LoadByParam; each must
			''' equal a ColumnName set in GetTableSchema.
			''' </summary>
			Public Shared Nome As String = "Nome"
			Public Shared Numero As String = "Numero"
			Public Shared Email As String = "Email"
			Public Shared IDCodigoPostal As String = "IDCodigoPostal"
			Public Shared Morada As String = "Morada"
			Public Shared Morada2 As String = "Morada2"
			Public Shared NConta As String = "NConta"
			Public Shared Pk_Seguradora As String = "PK_Seguradora"
		End Structure
#End Region
	End Class
End Namespace
