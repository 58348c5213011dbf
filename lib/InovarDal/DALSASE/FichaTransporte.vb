Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_FichaTransporte table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FichaTransporte
		Inherits ActiveRecord(Of FichaTransporte)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema before anything else, applies the code-side
		''' defaults through InitSetDefaults, and then marks the instance as a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' calls ForceDefaults instead; with False the record is marked new with no defaults
		''' applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the base SetDefaults, shared by the three constructors that apply
		''' defaults in code.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called on this path, and
		''' defaults are put in place before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the Columns strings, for example
		''' Columns.Fk_Aluno, which holds "FK_Aluno".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema exists before defaults are
		''' applied or a row is loaded into the column values.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema is still Nothing, it builds the schema on first use.
		''' Shared members such as CreateQuery and the typed column properties therefore work before
		''' any instance has been constructed.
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
		''' Builds the table definition only when IsSchemaInitialized is false. It then stores the
		''' definition in BaseSchema and registers it under "S_FichaTransporte" with the same
		''' provider name used to create it. The order of the Columns.Add calls is a contract: the
		''' typed column properties read by position, so column 0 must stay PK_FichaTransporte and
		''' column 6 NomeTurma.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_FichaTransporte", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only column with IsPrimaryKey set. It is also the only one marked
				' AutoIncrement and non-nullable.
				Dim colvarPk_FichaTransporte As New TableSchema.TableColumn(schema)
				colvarPk_FichaTransporte.ColumnName = "PK_FichaTransporte"
				colvarPk_FichaTransporte.DataType = DbType.Int32
				colvarPk_FichaTransporte.MaxLength = 0
				colvarPk_FichaTransporte.AutoIncrement = True
				colvarPk_FichaTransporte.IsNullable = False
				colvarPk_FichaTransporte.IsPrimaryKey = True
				colvarPk_FichaTransporte.IsForeignKey = False
				colvarPk_FichaTransporte.IsReadOnly = False
				schema.Columns.Add(colvarPk_FichaTransporte)

				' Every Integer column after the key is nullable. For that reason each one gets a
				' property that turns null into 0, plus a matching HasValue flag.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Each of the four FK_ columns names its referenced table in ForeignKeyTableName.
				' This one points to S_Aluno.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "S_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = True
				colvarFk_AnoEscolar.IsReadOnly = False
				colvarFk_AnoEscolar.ForeignKeyTableName = "S_AnoEscolar"
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "S_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' NomeTurma is the only String column. Its property has no null substitution and
				' no HasValue companion.
				Dim colvarNomeTurma As New TableSchema.TableColumn(schema)
				colvarNomeTurma.ColumnName = "NomeTurma"
				colvarNomeTurma.DataType = DbType.String
				colvarNomeTurma.MaxLength = 0
				colvarNomeTurma.AutoIncrement = False
				colvarNomeTurma.IsNullable = True
				colvarNomeTurma.IsPrimaryKey = False
				colvarNomeTurma.IsForeignKey = False
				colvarNomeTurma.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_FichaTransporte", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. It goes through Schema, so the definition is built
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because the key column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_FichaTransporte")> _
		Public Property Pk_FichaTransporte() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FichaTransporte)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FichaTransporte, value)
			End Set
		End Property

		''' <summary>
		''' A database null and a stored 0 both come back as 0 here. For example, a row with
		''' AnoLectivo null gives AnoLectivo = 0 and AnoLectivoHasValue = False, so callers must
		''' check the flag to tell the two apart.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization. Setting False writes Nothing into the column. Setting
		''' True writes 0 only when the column is currently null; an existing value such as 5 stays
		''' 5.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 rule as AnoLectivo. An unset foreign key and a key of 0 look
		''' identical unless Fk_AlunoHasValue is checked.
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

		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 rule as the other foreign keys. Assigning any Integer, 0
		''' included, gives the column a non-null value.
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
		''' Same toggle rules as AnoLectivoHasValue: False clears FK_Turma to null, and True only
		''' fills a null with 0.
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
		''' Values pass straight through in both directions, so whatever GetColumnValue returns for
		''' a null is what callers see.
		''' </summary>
		<XmlAttribute("NomeTurma")> _
		Public Property NomeTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes Schema.Columns by position. Index 0 is PK_FichaTransporte, 1
		''' AnoLectivo and so on up to 6 for NomeTurma. Inserting or reordering an Add in
		''' GetTableSchema shifts every later accessor onto the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_FichaTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that the property accessors pass to GetColumnValue and
		''' SetColumnValue. Each string must equal the ColumnName set in GetTableSchema; for
		''' example, Pk_FichaTransporte holds "PK_FichaTransporte" with the uppercase prefix.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field meets
			''' that rule, and the useful members are the Shared strings.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FichaTransporte As String = "PK_FichaTransporte"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared NomeTurma As String = "NomeTurma"
		End Structure
#End Region
	End Class
End Namespace
