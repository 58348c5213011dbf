Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_PercursoEscolarAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PercursoEscolarAluno
		Inherits ActiveRecord(Of PercursoEscolarAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Order matters. The schema must exist before SetDefaults reads the columns, and MarkNew
		''' comes last so the defaulted values belong to a new, unsaved row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. A record built with False has no defaults, and one built
		''' with True carries only the database defaults from ForceDefaults.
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
		''' Unlike the parameterless form, this does not call MarkNew. The record's state comes from
		''' LoadByKey with the given key value.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fills the record by matching columnValue against the column named columnName. Use the
		''' Columns strings so the name matches one registered in the schema.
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
		''' Returns the cached BaseSchema, building it on first use. CreateQuery and all five
		''' positional column accessors go through this property.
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
			' Builds the five-column description once, in the order PK_PercursoEscolarAluno,
			' AnoLectivo, FK_Aluno, FK_AnoEscolar, FK_NivelEscolar. Only the key column is
			' auto-incremented and non-nullable; every other column accepts NULL.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_PercursoEscolarAluno", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_PercursoEscolarAluno As New TableSchema.TableColumn(schema)
				colvarPk_PercursoEscolarAluno.ColumnName = "PK_PercursoEscolarAluno"
				colvarPk_PercursoEscolarAluno.DataType = DbType.Int32
				colvarPk_PercursoEscolarAluno.MaxLength = 0
				colvarPk_PercursoEscolarAluno.AutoIncrement = True
				colvarPk_PercursoEscolarAluno.IsNullable = False
				colvarPk_PercursoEscolarAluno.IsPrimaryKey = True
				colvarPk_PercursoEscolarAluno.IsForeignKey = False
				colvarPk_PercursoEscolarAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_PercursoEscolarAluno)

				' AnoLectivo is a nullable Int32 but, unlike the three FK_ columns that follow, is
				' not flagged as a foreign key, so no ForeignKeyTableName is set for it.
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

				' Each of the three foreign-key columns names its target table through
				' ForeignKeyTableName: D_Aluno here, then D_AnoEscolar and D_NivelEscolar.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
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
				colvarFk_AnoEscolar.ForeignKeyTableName = "D_AnoEscolar"
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarFk_NivelEscolar As New TableSchema.TableColumn(schema)
				colvarFk_NivelEscolar.ColumnName = "FK_NivelEscolar"
				colvarFk_NivelEscolar.DataType = DbType.Int32
				colvarFk_NivelEscolar.MaxLength = 0
				colvarFk_NivelEscolar.AutoIncrement = False
				colvarFk_NivelEscolar.IsNullable = True
				colvarFk_NivelEscolar.IsPrimaryKey = False
				colvarFk_NivelEscolar.IsForeignKey = True
				colvarFk_NivelEscolar.IsReadOnly = False
				colvarFk_NivelEscolar.ForeignKeyTableName = "D_NivelEscolar"
				schema.Columns.Add(colvarFk_NivelEscolar)

				' Stores the table in BaseSchema for the Schema property, then adds it to the
				' SubSonicProviderIdentificacao provider under D_PercursoEscolarAluno.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_PercursoEscolarAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query over this table's schema. It goes through Schema, so it also triggers
		''' schema creation if no instance has been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PercursoEscolarAluno")> _
		Public Property Pk_PercursoEscolarAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PercursoEscolarAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PercursoEscolarAluno, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as a nullable integer and turns NULL into 0. A row with no school year
		''' and a row holding 0 both return 0 here, and AnoLectivoHasValue separates them.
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
		''' Getter is True only when the column holds a value. Setter trace: True on NULL writes 0,
		''' True on a stored year leaves it alone, and False writes Nothing to clear it.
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
		''' Same NULL-to-0 mapping as AnoLectivo. Because 0 is returned for a missing link, callers
		''' must not treat 0 as a valid student key without checking Fk_AlunoHasValue.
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
		''' Marked XmlIgnore so only Fk_Aluno itself is serialized. Setting False is the way to
		''' store NULL, because the Fk_Aluno setter cannot express it.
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
		''' Assigning through this setter always stores an integer. To remove the link to
		''' D_AnoEscolar, set Fk_AnoEscolarHasValue to False instead of writing 0.
		''' </summary>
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

		<XmlAttribute("Fk_NivelEscolar")> _
		Public Property Fk_NivelEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEscolar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEscolar, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors fetch columns by index, so indexes 0 to 4 must stay aligned with the Add
		''' order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PercursoEscolarAlunoColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Fk_NivelEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs an instance member; the shared
			''' strings below are the actual column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PercursoEscolarAluno As String = "PK_PercursoEscolarAluno"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_NivelEscolar As String = "FK_NivelEscolar"
		End Structure
#End Region
	End Class
End Namespace
