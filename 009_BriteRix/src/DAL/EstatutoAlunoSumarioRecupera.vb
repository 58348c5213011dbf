Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EstatutoAlunoSumarioRecupera table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EstatutoAlunoSumarioRecupera
		Inherits ActiveRecord(Of EstatutoAlunoSumarioRecupera)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Produces a new record: the schema is registered, defaults are applied, and the record is
		''' marked so the first save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Only when useDatabaseDefaults is True are defaults applied,
		''' and then through ForceDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Indirection through which three constructors apply defaults; changing it affects all of
		''' them but not the boolean constructor.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Applies defaults, then loads the row whose PK_EstatutoAlunoSumarioRecupera equals keyID,
		''' replacing those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column rather than the key. For example, "FK_Sumario" with a value
		''' loads by that column. Use the Columns constants so the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor, so instances never touch columns before the
		''' shared schema exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' When BaseSchema is still Nothing, the schema is built here on demand, so the typed
		''' column properties are safe to call first.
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
		''' Building is guarded by IsSchemaInitialized, so the six columns are added only once.
		''' Their add order, key first and FK_TempoTipoFalta last, is what the typed column
		''' properties index as 0 to 5.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EstatutoAlunoSumarioRecupera", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EstatutoAlunoSumarioRecupera As New TableSchema.TableColumn(schema)
				colvarPk_EstatutoAlunoSumarioRecupera.ColumnName = "PK_EstatutoAlunoSumarioRecupera"
				colvarPk_EstatutoAlunoSumarioRecupera.DataType = DbType.Int32
				colvarPk_EstatutoAlunoSumarioRecupera.MaxLength = 0
				' The key is generated by the database when the row is inserted.
				colvarPk_EstatutoAlunoSumarioRecupera.AutoIncrement = True
				colvarPk_EstatutoAlunoSumarioRecupera.IsNullable = False
				colvarPk_EstatutoAlunoSumarioRecupera.IsPrimaryKey = True
				colvarPk_EstatutoAlunoSumarioRecupera.IsForeignKey = False
				colvarPk_EstatutoAlunoSumarioRecupera.IsReadOnly = False
				schema.Columns.Add(colvarPk_EstatutoAlunoSumarioRecupera)

				' Like the four columns after it, this is a nullable Int32, which is why each has
				' a matching HasValue property.
				Dim colvarFk_LinhaMatriculaFalta As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaFalta.ColumnName = "FK_LinhaMatriculaFalta"
				colvarFk_LinhaMatriculaFalta.DataType = DbType.Int32
				colvarFk_LinhaMatriculaFalta.MaxLength = 0
				colvarFk_LinhaMatriculaFalta.AutoIncrement = False
				colvarFk_LinhaMatriculaFalta.IsNullable = True
				colvarFk_LinhaMatriculaFalta.IsPrimaryKey = False
				colvarFk_LinhaMatriculaFalta.IsForeignKey = False
				colvarFk_LinhaMatriculaFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaFalta)

				Dim colvarFk_MediaCorretiva As New TableSchema.TableColumn(schema)
				colvarFk_MediaCorretiva.ColumnName = "FK_MediaCorretiva"
				colvarFk_MediaCorretiva.DataType = DbType.Int32
				colvarFk_MediaCorretiva.MaxLength = 0
				colvarFk_MediaCorretiva.AutoIncrement = False
				colvarFk_MediaCorretiva.IsNullable = True
				colvarFk_MediaCorretiva.IsPrimaryKey = False
				colvarFk_MediaCorretiva.IsForeignKey = False
				colvarFk_MediaCorretiva.IsReadOnly = False
				schema.Columns.Add(colvarFk_MediaCorretiva)

				Dim colvarFk_MedidaRecuperacao As New TableSchema.TableColumn(schema)
				colvarFk_MedidaRecuperacao.ColumnName = "FK_MedidaRecuperacao"
				colvarFk_MedidaRecuperacao.DataType = DbType.Int32
				colvarFk_MedidaRecuperacao.MaxLength = 0
				colvarFk_MedidaRecuperacao.AutoIncrement = False
				colvarFk_MedidaRecuperacao.IsNullable = True
				colvarFk_MedidaRecuperacao.IsPrimaryKey = False
				colvarFk_MedidaRecuperacao.IsForeignKey = False
				colvarFk_MedidaRecuperacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_MedidaRecuperacao)

				Dim colvarFk_Sumario As New TableSchema.TableColumn(schema)
				colvarFk_Sumario.ColumnName = "FK_Sumario"
				colvarFk_Sumario.DataType = DbType.Int32
				colvarFk_Sumario.MaxLength = 0
				colvarFk_Sumario.AutoIncrement = False
				colvarFk_Sumario.IsNullable = True
				colvarFk_Sumario.IsPrimaryKey = False
				colvarFk_Sumario.IsForeignKey = False
				colvarFk_Sumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_Sumario)

				Dim colvarFk_TempoTipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TempoTipoFalta.ColumnName = "FK_TempoTipoFalta"
				colvarFk_TempoTipoFalta.DataType = DbType.Int32
				colvarFk_TempoTipoFalta.MaxLength = 0
				colvarFk_TempoTipoFalta.AutoIncrement = False
				colvarFk_TempoTipoFalta.IsNullable = True
				colvarFk_TempoTipoFalta.IsPrimaryKey = False
				colvarFk_TempoTipoFalta.IsForeignKey = False
				colvarFk_TempoTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoTipoFalta)

				' Once BaseSchema is assigned, the Schema property no longer calls back into this
				' method.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EstatutoAlunoSumarioRecupera", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic query over this table, built from the Schema property.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable key read directly as Integer, without the null-to-0 mapping that the other
		''' properties use.
		''' </summary>
		<XmlAttribute("Pk_EstatutoAlunoSumarioRecupera")> _
		Public Property Pk_EstatutoAlunoSumarioRecupera() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EstatutoAlunoSumarioRecupera)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EstatutoAlunoSumarioRecupera, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_LinhaMatriculaFalta reads as 0, so check Fk_LinhaMatriculaFaltaHasValue before
		''' using the value as a reference.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatriculaFalta")> _
		Public Property Fk_LinhaMatriculaFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaFalta, value)
			End Set
		End Property

		''' <summary>
		''' Reading tells whether the column is non-null. Writing False stores null. Writing True
		''' stores 0 only if the column was null, so an existing 12 stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_MediaCorretiva is null; a stored 0 looks identical without the
		''' HasValue property.
		''' </summary>
		<XmlAttribute("Fk_MediaCorretiva")> _
		Public Property Fk_MediaCorretiva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MediaCorretiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MediaCorretiva, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as the other HasValue properties: False clears the column, and True fills
		''' only a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MediaCorretivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MediaCorretiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MediaCorretiva)
				If Not value Then
					SetColumnValue(Columns.Fk_MediaCorretiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MediaCorretiva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null FK_MedidaRecuperacao reads as 0; no check is made on the value written.
		''' </summary>
		<XmlAttribute("Fk_MedidaRecuperacao")> _
		Public Property Fk_MedidaRecuperacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MedidaRecuperacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MedidaRecuperacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting False detaches the value by writing null. Setting True on a null column records
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MedidaRecuperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MedidaRecuperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MedidaRecuperacao)
				If Not value Then
					SetColumnValue(Columns.Fk_MedidaRecuperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MedidaRecuperacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for a null FK_Sumario, so test Fk_SumarioHasValue before treating the result
		''' as a key.
		''' </summary>
		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		''' <summary>
		''' True leaves a stored FK_Sumario unchanged and only turns null into 0; False writes null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_TempoTipoFalta reads as 0, the same as a stored zero.
		''' </summary>
		<XmlAttribute("Fk_TempoTipoFalta")> _
		Public Property Fk_TempoTipoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoTipoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Reports and controls whether FK_TempoTipoFalta is null, using the same fill-with-0 rule
		''' as the other HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TempoTipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoTipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoTipoFalta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 assumes the key is the first column added in GetTableSchema; all the indexes
		''' below depend on that add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_EstatutoAlunoSumarioRecuperaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MediaCorretivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MedidaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5, the sixth and last column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_TempoTipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used as keys into the record's column values. Each must match a
		''' ColumnName set in GetTableSchema, including its capitals.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic Structure must have at least one instance member,
			''' and all the names here are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EstatutoAlunoSumarioRecupera As String = "PK_EstatutoAlunoSumarioRecupera"
			Public Shared Fk_LinhaMatriculaFalta As String = "FK_LinhaMatriculaFalta"
			Public Shared Fk_MediaCorretiva As String = "FK_MediaCorretiva"
			Public Shared Fk_MedidaRecuperacao As String = "FK_MedidaRecuperacao"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared Fk_TempoTipoFalta As String = "FK_TempoTipoFalta"
		End Structure
#End Region
	End Class
End Namespace
