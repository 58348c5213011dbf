Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_LigacaoArmazemSige table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LigacaoArmazemSige
		Inherits ActiveRecord(Of LigacaoArmazemSige)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved link record after the schema and defaults are in place.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Chooses between forcing database defaults and applying none; MarkNew runs either way.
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
		''' Loads the row with primary key keyID; values read replace the defaults set beforehand.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the first match for a column name and value; names must match those in the Columns
		''' structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Ensures the table definition exists before any instance work; shared by all constructors
		''' and by Schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand the first time it is read while BaseSchema is Nothing.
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
		''' Adds three columns, PK_LigacaoArmazemSige 0, FK_Armazem_Escola 1, NomeArmazemSige 2; the
		''' typed column properties depend on exactly this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_LigacaoArmazemSige", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LigacaoArmazemSige As New TableSchema.TableColumn(schema)
				colvarPk_LigacaoArmazemSige.ColumnName = "PK_LigacaoArmazemSige"
				colvarPk_LigacaoArmazemSige.DataType = DbType.Int32
				colvarPk_LigacaoArmazemSige.MaxLength = 0
				colvarPk_LigacaoArmazemSige.AutoIncrement = True
				colvarPk_LigacaoArmazemSige.IsNullable = False
				colvarPk_LigacaoArmazemSige.IsPrimaryKey = True
				colvarPk_LigacaoArmazemSige.IsForeignKey = False
				colvarPk_LigacaoArmazemSige.IsReadOnly = False
				schema.Columns.Add(colvarPk_LigacaoArmazemSige)

				' Flagged as a foreign key, with its referenced table recorded as
				' S_Armazem_Escola; it remains nullable.
				Dim colvarFk_Armazem_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Armazem_Escola.ColumnName = "FK_Armazem_Escola"
				colvarFk_Armazem_Escola.DataType = DbType.Int32
				colvarFk_Armazem_Escola.MaxLength = 0
				colvarFk_Armazem_Escola.AutoIncrement = False
				colvarFk_Armazem_Escola.IsNullable = True
				colvarFk_Armazem_Escola.IsPrimaryKey = False
				colvarFk_Armazem_Escola.IsForeignKey = True
				colvarFk_Armazem_Escola.IsReadOnly = False
				colvarFk_Armazem_Escola.ForeignKeyTableName = "S_Armazem_Escola"
				schema.Columns.Add(colvarFk_Armazem_Escola)

				Dim colvarNomeArmazemSige As New TableSchema.TableColumn(schema)
				colvarNomeArmazemSige.ColumnName = "NomeArmazemSige"
				colvarNomeArmazemSige.DataType = DbType.String
				colvarNomeArmazemSige.MaxLength = 0
				colvarNomeArmazemSige.AutoIncrement = False
				colvarNomeArmazemSige.IsNullable = True
				colvarNomeArmazemSige.IsPrimaryKey = False
				colvarNomeArmazemSige.IsForeignKey = False
				colvarNomeArmazemSige.IsReadOnly = False
				schema.Columns.Add(colvarNomeArmazemSige)

				' Both steps run only on the first build, keeping a single schema for this table
				' in the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_LigacaoArmazemSige", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; going through Schema guarantees the definition exists
		''' first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LigacaoArmazemSige")> _
		Public Property Pk_LigacaoArmazemSige() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LigacaoArmazemSige)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LigacaoArmazemSige, value)
			End Set
		End Property

		''' <summary>
		''' Read alongside Fk_Armazem_EscolaHasValue, since this getter cannot show that the column
		''' is null.
		''' </summary>
		<XmlAttribute("Fk_Armazem_Escola")> _
		Public Property Fk_Armazem_Escola() As Integer
			Get
				' A null link is reported as 0, the same value a stored 0 would give.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment here makes the column non-null; use the HasValue setter to clear
				' it.
				SetColumnValue(Columns.Fk_Armazem_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Derived from FK_Armazem_Escola and excluded from XML serialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Armazem_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null; setting True fills in 0 only if it is
				' currently null. Example: null, then True, gives Fk_Armazem_Escola 0 with
				' HasValue True; a stored 12 is left as 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Armazem_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Armazem_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeArmazemSige")> _
		Public Property NomeArmazemSige() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeArmazemSige)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeArmazemSige, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 stays correct only while the key is the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_LigacaoArmazemSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is FK_Armazem_Escola, the second column in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_Armazem_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, NomeArmazemSige, is the last column.
		''' </summary>
		Public Shared ReadOnly Property NomeArmazemSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Strings here must equal the ColumnName values in GetTableSchema; x is the instance
		''' member a structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LigacaoArmazemSige As String = "PK_LigacaoArmazemSige"
			Public Shared Fk_Armazem_Escola As String = "FK_Armazem_Escola"
			Public Shared NomeArmazemSige As String = "NomeArmazemSige"
		End Structure
#End Region
	End Class
End Namespace
