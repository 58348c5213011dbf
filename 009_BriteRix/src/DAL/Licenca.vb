Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Licenca table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Licenca
		Inherits ActiveRecord(Of Licenca)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, empty record. The table schema is built first so that the following steps
		''' work against the registered columns. Defaults from SetDefaults are then applied, and
		''' MarkNew flags the record as new, so saving it is treated as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' applies ForceDefaults instead; with False the record starts with no defaults applied. It
		''' is marked new in both cases.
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
		''' loaded record is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column and value pair. Pass a column name from the Columns structure, for
		''' example Columns.Fk_Escola, rather than a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, which does
		''' nothing once the schema has been initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first access, so shared members such as CreateQuery and the
				' typed-column accessors work before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the column definitions once, guarded by IsSchemaInitialized, stores them in
		''' BaseSchema and registers them with the "SubSonicProvider" provider under the table name.
		''' The order of the Add calls fixes the indices 0 to 2 used by the typed-column accessors,
		''' so reordering or inserting columns here must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Licenca", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Licenca As New TableSchema.TableColumn(schema)
				colvarPk_Licenca.ColumnName = "PK_Licenca"
				colvarPk_Licenca.DataType = DbType.Int32
				colvarPk_Licenca.MaxLength = 0
				colvarPk_Licenca.AutoIncrement = True
				colvarPk_Licenca.IsNullable = False
				colvarPk_Licenca.IsPrimaryKey = True
				colvarPk_Licenca.IsForeignKey = False
				colvarPk_Licenca.IsReadOnly = False
				schema.Columns.Add(colvarPk_Licenca)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola is nullable and is declared as referencing D_Escola.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarLicencaX As New TableSchema.TableColumn(schema)
				colvarLicencaX.ColumnName = "Licenca"
				colvarLicencaX.DataType = DbType.String
				colvarLicencaX.MaxLength = 0
				colvarLicencaX.AutoIncrement = False
				colvarLicencaX.IsNullable = True
				colvarLicencaX.IsPrimaryKey = False
				colvarLicencaX.IsForeignKey = False
				colvarLicencaX.IsReadOnly = False
				schema.Columns.Add(colvarLicencaX)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_Licenca", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Licenca")> _
		Public Property Pk_Licenca() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Licenca)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Licenca, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL column reads as 0, so a stored 0 and NULL look the same here. Use
				' Fk_EscolaHasValue to tell them apart.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, so an existing value such as 7 stays 7.
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LicencaX")> _
		Public Property LicencaX() As String
			Get
				' The property is named LicencaX but reads and writes the database column
				' "Licenca" through Columns.LicencaX, and it serialises as the XML attribute
				' LicencaX.
				Return GetColumnValue(Of String)(Columns.LicencaX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LicencaX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_LicencaColumn() As TableSchema.TableColumn
			Get
				' Index lookup that relies on PK_Licenca being the first column added in
				' GetTableSchema. Indices 1 and 2 below follow the same order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LicencaXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member; x exists only for that,
			''' and the column names are held in the shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Licenca As String = "PK_Licenca"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared LicencaX As String = "Licenca"
		End Structure
#End Region
	End Class
End Namespace
