Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_Docente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Docente
		Inherits ActiveRecord(Of Docente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the schema, applies the column defaults, then marks the record new so saving it
		''' inserts a row into E_Docente.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses InitSetDefaults. False leaves the columns without defaults, and True lets
		''' ForceDefaults fill them. The record is marked new either way.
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
		''' Loads the E_Docente row with the given PK_Docente, after SetSQLProps has made sure the
		''' schema exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column's value. Column names from the Columns structure, e.g.
		''' Columns.Fk_Professor, keep the name in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for schema setup used by every constructor and by Schema. It does nothing
		''' once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema when BaseSchema is Nothing, so CreateQuery and the typed
		''' columns need no instance.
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
			If Not IsSchemaInitialized Then
				' The SubSonicProviderEFA name is repeated in AddSchema and DB.Provider, and the
				' three must stay identical.
				Dim schema As New TableSchema.Table("E_Docente", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order is fixed at PK_Docente 0, FK_Professor 1 and Processo 2, which is
				' what the typed column accessors index into.
				Dim colvarPk_Docente As New TableSchema.TableColumn(schema)
				colvarPk_Docente.ColumnName = "PK_Docente"
				colvarPk_Docente.DataType = DbType.Int32
				colvarPk_Docente.MaxLength = 0
				colvarPk_Docente.AutoIncrement = True
				colvarPk_Docente.IsNullable = False
				colvarPk_Docente.IsPrimaryKey = True
				colvarPk_Docente.IsForeignKey = False
				colvarPk_Docente.IsReadOnly = False
				schema.Columns.Add(colvarPk_Docente)

				' Nullable foreign key whose ForeignKeyTableName records E_Professor as the
				' referenced table. Its property maps NULL to 0.
				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "E_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarProcesso As New TableSchema.TableColumn(schema)
				colvarProcesso.ColumnName = "Processo"
				colvarProcesso.DataType = DbType.String
				colvarProcesso.MaxLength = 0
				colvarProcesso.AutoIncrement = False
				colvarProcesso.IsNullable = True
				colvarProcesso.IsPrimaryKey = False
				colvarProcesso.IsForeignKey = False
				colvarProcesso.IsReadOnly = False
				schema.Columns.Add(colvarProcesso)

				' Saves the schema as BaseSchema and registers it with the provider under
				' E_Docente.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("E_Docente", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Docente")> _
		Public Property Pk_Docente() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Docente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Docente, value)
			End Set
		End Property

		''' <summary>
		''' The getter returns 0 when FK_Professor is NULL, so a NULL key and a stored 0 read the
		''' same; Fk_ProfessorHasValue tells them apart. The setter always writes the Integer given,
		''' so it cannot write NULL.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' Set False writes NULL. Set True writes 0 only when the column is NULL, e.g. NULL becomes
		''' 0 but an existing 7 stays 7. XmlIgnore keeps this helper out of XML output.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through for Processo, with no default substituted for NULL here.
		''' </summary>
		<XmlAttribute("Processo")> _
		Public Property Processo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Processo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Processo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads by position, so these three accessors break silently if the Columns.Add order in
		''' GetTableSchema changes.
		''' </summary>
		Public Shared ReadOnly Property Pk_DocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x is there only because a VB Structure needs an instance member. The strings are the
		''' database column names, e.g. Columns.Fk_Professor is FK_Professor.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Docente As String = "PK_Docente"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Processo As String = "Processo"
		End Structure
#End Region
	End Class
End Namespace
