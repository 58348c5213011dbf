Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalProfessorEstagiario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalProfessorEstagiario
		Inherits ActiveRecord(Of PessoalProfessorEstagiario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the shared schema, applies SetDefaults and then calls MarkNew, so a save of this
		''' record inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults; with useDatabaseDefaults True, ForceDefaults supplies the starting
		''' values, and with False the new record starts with no defaults applied.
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
		''' Defaults are applied before LoadByKey, so any column the loaded row supplies overwrites
		''' them; keyID is matched against PK_PessoalProfessorEstagiario.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the named column and value after defaults are set; pass a name from Columns so
		''' it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by the Schema getter, so all instance and shared
		''' members find the column list ready.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first access builds the schema, which lets CreateQuery and the typed column
		''' properties be used without creating an instance.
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
			' Guarded by IsSchemaInitialized, so the table and its six columns are built and
			' handed to the provider only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalProfessorEstagiario", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarNifOrientador As New TableSchema.TableColumn(schema)
				colvarNifOrientador.ColumnName = "NifOrientador"
				colvarNifOrientador.DataType = DbType.String
				colvarNifOrientador.MaxLength = 0
				colvarNifOrientador.AutoIncrement = False
				colvarNifOrientador.IsNullable = True
				colvarNifOrientador.IsPrimaryKey = False
				colvarNifOrientador.IsForeignKey = False
				colvarNifOrientador.IsReadOnly = False
				schema.Columns.Add(colvarNifOrientador)

				' DeletedOn and DeletedBy are ordinary nullable columns here; nothing in this
				' class filters rows by them or sets them on delete.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarSemestre As New TableSchema.TableColumn(schema)
				colvarSemestre.ColumnName = "Semestre"
				colvarSemestre.DataType = DbType.String
				colvarSemestre.MaxLength = 0
				colvarSemestre.AutoIncrement = False
				colvarSemestre.IsNullable = True
				colvarSemestre.IsPrimaryKey = False
				colvarSemestre.IsForeignKey = False
				colvarSemestre.IsReadOnly = False
				schema.Columns.Add(colvarSemestre)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' The single primary key, added last so it sits at index 5; the database generates
				' it because AutoIncrement is True.
				Dim colvarPk_PessoalProfessorEstagiario As New TableSchema.TableColumn(schema)
				colvarPk_PessoalProfessorEstagiario.ColumnName = "PK_PessoalProfessorEstagiario"
				colvarPk_PessoalProfessorEstagiario.DataType = DbType.Int32
				colvarPk_PessoalProfessorEstagiario.MaxLength = 0
				colvarPk_PessoalProfessorEstagiario.AutoIncrement = True
				colvarPk_PessoalProfessorEstagiario.IsNullable = False
				colvarPk_PessoalProfessorEstagiario.IsPrimaryKey = True
				colvarPk_PessoalProfessorEstagiario.IsForeignKey = False
				colvarPk_PessoalProfessorEstagiario.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalProfessorEstagiario)

				' The same table object is stored in BaseSchema for this class and registered with
				' the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalProfessorEstagiario", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("NifOrientador")> _
		Public Property NifOrientador() As String
			Get
				' String columns have no HasValue companion; the value is passed through as
				' stored, with no placeholder substitution.
				Return GetColumnValue(Of String)(Columns.NifOrientador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NifOrientador, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' An empty DeletedOn reads back as 1 January 1900, so a record never marked
				' deleted still returns a date; use DeletedOnHasValue to tell an empty column from
				' a real date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to Nothing; setting True when it is empty writes
				' 1900-01-01, and when a date is already stored it is left unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Returns 0 when FK_Pessoal is NULL, so 0 alone does not mean a stored zero;
				' Fk_PessoalHasValue separates the two cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, with FK_Pessoal NULL, setting True stores 0 and the getter still
				' returns 0; with FK_Pessoal 12, setting True keeps 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Semestre")> _
		Public Property Semestre() As String
			Get
				Return GetColumnValue(Of String)(Columns.Semestre)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Semestre, value)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		<XmlAttribute("Pk_PessoalProfessorEstagiario")> _
		Public Property Pk_PessoalProfessorEstagiario() As Integer
			Get
				' Read as a plain Integer, in line with the key column being declared not
				' nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalProfessorEstagiario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalProfessorEstagiario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property NifOrientadorColumn() As TableSchema.TableColumn
			Get
				' Each index must match the order of the Add calls in GetTableSchema: 0
				' NifOrientador, 1 DeletedOn, 2 FK_Pessoal, 3 Semestre, 4 DeletedBy, 5
				' PK_PessoalProfessorEstagiario.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SemestreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalProfessorEstagiarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as the database spells them; GetColumnValue and SetColumnValue are always
		''' called with these strings, so renaming one here changes which column the property reads
		''' and writes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure needs at least one instance member; only
			''' the shared fields carry meaning.
			''' </summary>
			Dim x As Integer
			Public Shared NifOrientador As String = "NifOrientador"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Semestre As String = "Semestre"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared Pk_PessoalProfessorEstagiario As String = "PK_PessoalProfessorEstagiario"
		End Structure
#End Region
	End Class
End Namespace
