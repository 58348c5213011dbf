Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALFORMACOES
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_Ausencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Ausencium
		Inherits ActiveRecord(Of Ausencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank F_Ausencia record: the schema is set up, defaults are applied, and the record is
		''' marked new for insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped; ForceDefaults runs only when useDatabaseDefaults is True.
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
		''' Loads the F_Ausencia row by primary key; the load, not MarkNew, sets the record's state.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the column named in columnName, which should come from Columns so the database
		''' spelling is used.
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
		''' Builds the schema lazily so shared members work before any instance exists.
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
			' Builds and registers the column list once, bound to the "SubSonicProviderEFA"
			' provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_Ausencia", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order sets the typed column indexes: PK_Ausencia 0, Ausencia 1,
				' FK_AlunoTurma_FModular 2, FK_FormacaoModular_FModular 3, FK_Sumario_FModular 4,
				' Presenca 5.
				Dim colvarPk_Ausencia As New TableSchema.TableColumn(schema)
				colvarPk_Ausencia.ColumnName = "PK_Ausencia"
				colvarPk_Ausencia.DataType = DbType.Int32
				colvarPk_Ausencia.MaxLength = 0
				colvarPk_Ausencia.AutoIncrement = True
				colvarPk_Ausencia.IsNullable = False
				colvarPk_Ausencia.IsPrimaryKey = True
				colvarPk_Ausencia.IsForeignKey = False
				colvarPk_Ausencia.IsReadOnly = False
				schema.Columns.Add(colvarPk_Ausencia)

				Dim colvarAusencia As New TableSchema.TableColumn(schema)
				colvarAusencia.ColumnName = "Ausencia"
				colvarAusencia.DataType = DbType.String
				colvarAusencia.MaxLength = 0
				colvarAusencia.AutoIncrement = False
				colvarAusencia.IsNullable = True
				colvarAusencia.IsPrimaryKey = False
				colvarAusencia.IsForeignKey = False
				colvarAusencia.IsReadOnly = False
				schema.Columns.Add(colvarAusencia)

				' Three nullable foreign keys follow, referencing F_AlunoTurma_FModular,
				' F_FormacaoModular_FModular and F_Sumario_FModular. Each is stored on its own,
				' and this class does not compare one against another.
				Dim colvarFk_AlunoTurma_FModular As New TableSchema.TableColumn(schema)
				colvarFk_AlunoTurma_FModular.ColumnName = "FK_AlunoTurma_FModular"
				colvarFk_AlunoTurma_FModular.DataType = DbType.Int32
				colvarFk_AlunoTurma_FModular.MaxLength = 0
				colvarFk_AlunoTurma_FModular.AutoIncrement = False
				colvarFk_AlunoTurma_FModular.IsNullable = True
				colvarFk_AlunoTurma_FModular.IsPrimaryKey = False
				colvarFk_AlunoTurma_FModular.IsForeignKey = True
				colvarFk_AlunoTurma_FModular.IsReadOnly = False
				colvarFk_AlunoTurma_FModular.ForeignKeyTableName = "F_AlunoTurma_FModular"
				schema.Columns.Add(colvarFk_AlunoTurma_FModular)

				Dim colvarFk_FormacaoModular_FModular As New TableSchema.TableColumn(schema)
				colvarFk_FormacaoModular_FModular.ColumnName = "FK_FormacaoModular_FModular"
				colvarFk_FormacaoModular_FModular.DataType = DbType.Int32
				colvarFk_FormacaoModular_FModular.MaxLength = 0
				colvarFk_FormacaoModular_FModular.AutoIncrement = False
				colvarFk_FormacaoModular_FModular.IsNullable = True
				colvarFk_FormacaoModular_FModular.IsPrimaryKey = False
				colvarFk_FormacaoModular_FModular.IsForeignKey = True
				colvarFk_FormacaoModular_FModular.IsReadOnly = False
				colvarFk_FormacaoModular_FModular.ForeignKeyTableName = "F_FormacaoModular_FModular"
				schema.Columns.Add(colvarFk_FormacaoModular_FModular)

				Dim colvarFk_Sumario_FModular As New TableSchema.TableColumn(schema)
				colvarFk_Sumario_FModular.ColumnName = "FK_Sumario_FModular"
				colvarFk_Sumario_FModular.DataType = DbType.Int32
				colvarFk_Sumario_FModular.MaxLength = 0
				colvarFk_Sumario_FModular.AutoIncrement = False
				colvarFk_Sumario_FModular.IsNullable = True
				colvarFk_Sumario_FModular.IsPrimaryKey = False
				colvarFk_Sumario_FModular.IsForeignKey = True
				colvarFk_Sumario_FModular.IsReadOnly = False
				colvarFk_Sumario_FModular.ForeignKeyTableName = "F_Sumario_FModular"
				schema.Columns.Add(colvarFk_Sumario_FModular)

				' Presenca and Ausencia are both plain string columns, with no HasValue property
				' and no fallback.
				Dim colvarPresenca As New TableSchema.TableColumn(schema)
				colvarPresenca.ColumnName = "Presenca"
				colvarPresenca.DataType = DbType.String
				colvarPresenca.MaxLength = 0
				colvarPresenca.AutoIncrement = False
				colvarPresenca.IsNullable = True
				colvarPresenca.IsPrimaryKey = False
				colvarPresenca.IsForeignKey = False
				colvarPresenca.IsReadOnly = False
				schema.Columns.Add(colvarPresenca)

				' The schema is published to BaseSchema and the provider only after all six
				' columns are added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("F_Ausencia", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over F_Ausencia, building the schema through Schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Ausencia")> _
		Public Property Pk_Ausencia() As Integer
			Get
				' The key is non-nullable and auto-increment, so it is read as a plain Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Ausencia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Ausencia, value)
			End Set
		End Property

		<XmlAttribute("Ausencia")> _
		Public Property Ausencia() As String
			Get
				' The Ausencia property maps to the "Ausencia" column, not to the class name
				' Ausencium.
				Return GetColumnValue(Of String)(Columns.Ausencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ausencia, value)
			End Set
		End Property

		<XmlAttribute("Fk_AlunoTurma_FModular")> _
		Public Property Fk_AlunoTurma_FModular() As Integer
			Get
				' A null FK_AlunoTurma_FModular reads as 0; the HasValue property distinguishes
				' null from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoTurma_FModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AlunoTurma_FModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoTurma_FModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoTurma_FModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to null; True writes 0 only if no value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoTurma_FModular)
				If Not value Then
					SetColumnValue(Columns.Fk_AlunoTurma_FModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AlunoTurma_FModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FormacaoModular_FModular")> _
		Public Property Fk_FormacaoModular_FModular() As Integer
			Get
				' Same null-to-0 mapping for the FK_FormacaoModular_FModular link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FormacaoModular_FModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FormacaoModular_FModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column stores 0; True on a set column keeps the value; False
				' always clears it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If Not value Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sumario_FModular")> _
		Public Property Fk_Sumario_FModular() As Integer
			Get
				' A null FK_Sumario_FModular reads as 0, just like the other two foreign keys.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario_FModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario_FModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Sumario_FModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario_FModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule: False writes null, and True writes 0 only when the column is
				' currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario_FModular)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario_FModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario_FModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Presenca")> _
		Public Property Presenca() As String
			Get
				' Presenca returns the stored string unchanged.
				Return GetColumnValue(Of String)(Columns.Presenca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Presenca, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed columns read by position, so these indexes must follow the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_AusenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AusenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoTurma_FModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FormacaoModular_FModularColumn() As TableSchema.TableColumn
			Get
				' Here FK_FormacaoModular_FModular is index 3, while in AlunosTurma the same
				' column name is index 2. Positions are per table, so typed column accessors
				' cannot be swapped between classes.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Sumario_FModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PresencaColumn() As TableSchema.TableColumn
			Get
				' Index 5 is Presenca, the last of the six columns.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x only meets the language requirement for an instance member. The shared strings are the
		''' F_Ausencia column names used by every property accessor.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Ausencia As String = "PK_Ausencia"
			Public Shared Ausencia As String = "Ausencia"
			Public Shared Fk_AlunoTurma_FModular As String = "FK_AlunoTurma_FModular"
			Public Shared Fk_FormacaoModular_FModular As String = "FK_FormacaoModular_FModular"
			Public Shared Fk_Sumario_FModular As String = "FK_Sumario_FModular"
			Public Shared Presenca As String = "Presenca"
		End Structure
#End Region
	End Class
End Namespace
