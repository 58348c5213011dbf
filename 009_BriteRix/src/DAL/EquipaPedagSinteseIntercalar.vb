Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagSinteseIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagSinteseIntercalar
		Inherits ActiveRecord(Of EquipaPedagSinteseIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the shared table schema first, then applies the ordinary defaults, then marks
		''' the record as new so that it is treated as a row not yet in the table rather than a
		''' loaded one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so the
		''' record starts with no default pass at all; True takes ForceDefaults instead of the
		''' InitSetDefaults path used by the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A single wrapper, so each constructor that wants ordinary defaults goes through the same
		''' SetDefaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key; unlike the two constructors above it never
		''' calls MarkNew, and LoadByKey decides the record's state.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column; columnName should be one of the names in the Columns
		''' structure, for example Columns.Fk_Aluno with the value 42.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it can run before any instance exists; the constructors and the Schema
		''' property all reach the table schema through this call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared callers such as CreateQuery and the
		''' typed column properties work even if no record was ever constructed.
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
			' The guard makes schema construction a one-time step; later calls return without
			' rebuilding the columns or registering them again.
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named "SubSonicProvider"; this table name and
				' the "dbo" schema name are what the queries built for this record address.
				Dim schema As New TableSchema.Table("M_EquipaPedagSinteseIntercalar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order here matters: the typed column properties further down read
				' Schema.Columns by position 0 to 11, so inserting or reordering an Add shifts
				' every later index.
				Dim colvarPk_EquipaPedagSinteseIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagSinteseIntercalar.ColumnName = "PK_EquipaPedagSinteseIntercalar"
				colvarPk_EquipaPedagSinteseIntercalar.DataType = DbType.Int32
				colvarPk_EquipaPedagSinteseIntercalar.MaxLength = 0
				' The key is auto-incremented and non-nullable, so a newly inserted row gets its
				' key from the database rather than from the caller.
				colvarPk_EquipaPedagSinteseIntercalar.AutoIncrement = True
				colvarPk_EquipaPedagSinteseIntercalar.IsNullable = False
				colvarPk_EquipaPedagSinteseIntercalar.IsPrimaryKey = True
				colvarPk_EquipaPedagSinteseIntercalar.IsForeignKey = False
				colvarPk_EquipaPedagSinteseIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagSinteseIntercalar)

				Dim colvarFk_SinteseIntercalarMomento As New TableSchema.TableColumn(schema)
				colvarFk_SinteseIntercalarMomento.ColumnName = "FK_SinteseIntercalarMomento"
				colvarFk_SinteseIntercalarMomento.DataType = DbType.String
				' This column has a recorded length of 50; the three audit "By" columns record
				' 250, and Observacoes records 0.
				colvarFk_SinteseIntercalarMomento.MaxLength = 50
				colvarFk_SinteseIntercalarMomento.AutoIncrement = False
				colvarFk_SinteseIntercalarMomento.IsNullable = True
				colvarFk_SinteseIntercalarMomento.IsPrimaryKey = False
				' This FK_ column, like FK_Matricula, FK_Turma and FK_Aluno below, is registered
				' with IsForeignKey False, so the schema names no related table for any of them.
				colvarFk_SinteseIntercalarMomento.IsForeignKey = False
				colvarFk_SinteseIntercalarMomento.IsReadOnly = False
				schema.Columns.Add(colvarFk_SinteseIntercalarMomento)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' The six audit columns from CreatedOn to DeletedBy are all nullable, so a row can
				' be saved with any of them left empty.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 250
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 250
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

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

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 250
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is set and the provider is given the same schema object, so both hold
				' one shared column list for this table.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagSinteseIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table on each call; going through Schema makes sure the
		''' schema exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read directly as Integer, with none of the null handling the nullable columns
		''' below use.
		''' </summary>
		<XmlAttribute("Pk_EquipaPedagSinteseIntercalar")> _
		Public Property Pk_EquipaPedagSinteseIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagSinteseIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagSinteseIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass Nothing straight through, so a NULL value reads back as Nothing.
		''' </summary>
		<XmlAttribute("Fk_SinteseIntercalarMomento")> _
		Public Property Fk_SinteseIntercalarMomento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fk_SinteseIntercalarMomento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fk_SinteseIntercalarMomento, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0, so 0 alone cannot tell an empty column from a stored zero;
		''' Fk_MatriculaHasValue makes that distinction. Setting any Integer stores a non-null
		''' value.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML because it only reports and sets whether Fk_Matricula is null. False
		''' clears the column to NULL; True stores 0 only if the column was NULL, leaving an
		''' existing value such as 17 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same mapping as Fk_Matricula: a NULL FK_Turma reads as 0 while Fk_TurmaHasValue reports
		''' False.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' On a NULL column, True stores 0; False always stores NULL, whatever the current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Integer setter can never write NULL; the only way back to NULL is Fk_AlunoHasValue =
		''' False.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Reads the current value first so that setting True does not overwrite a value that is
		''' already there.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Free-text column with a recorded length of 0 in the schema; a NULL value reads back as
		''' Nothing.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CreatedOn reads as 1 January 1900 instead of raising an error, so code that
		''' compares dates should check CreatedOnHasValue before trusting the result.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column writes 1900-01-01, the same value the getter already
		''' returns for NULL, so the date reads unchanged but HasValue turns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The schema records a length of 250 for this column.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' Falls back to 1900-01-01 for NULL, just like CreatedOn.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL; True stores 1900-01-01 only when the column was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through string, with the same recorded length of 250 as CreatedBy and DeletedBy.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' A NULL DeletedOn reads as 1900-01-01, so DeletedOnHasValue is the reliable test of
		''' whether this column holds a date.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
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

		''' <summary>
		''' Follows the same clear and fill rules as the other date HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through string; the schema records a length of 250.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema; like the other typed column properties
		''' it goes through Schema, so it also triggers schema creation.
		''' </summary>
		Public Shared ReadOnly Property Pk_EquipaPedagSinteseIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is FK_SinteseIntercalarMomento, the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_SinteseIntercalarMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Indexes 2 to 4 follow the order FK_Matricula, FK_Turma, FK_Aluno used when the columns
		''' were added.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Indexes 6 to 11 are the audit columns in the order they were added: CreatedOn,
		''' CreatedBy, ModifiedOn, ModifiedBy, DeletedOn, DeletedBy.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column; twelve were added, so any index above 11 falls outside the
		''' collection.
		''' </summary>
		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings holding the exact database column names that every property passes to
		''' GetColumnValue and SetColumnValue; each must equal a ColumnName set in GetTableSchema,
		''' for example "FK_Aluno".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field name is spelled Pk_ but its value is "PK_", the spelling registered in the
			''' schema. These fields are shared and not ReadOnly, so reassigning one changes the
			''' name that every property looks up.
			''' </summary>
			Public Shared Pk_EquipaPedagSinteseIntercalar As String = "PK_EquipaPedagSinteseIntercalar"
			Public Shared Fk_SinteseIntercalarMomento As String = "FK_SinteseIntercalarMomento"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
