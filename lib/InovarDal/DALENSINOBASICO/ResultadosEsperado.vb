Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ResultadosEsperados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ResultadosEsperado
		Inherits ActiveRecord(Of ResultadosEsperado)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults: with True it
		''' takes the database defaults through ForceDefaults, and with False no default of any kind
		''' is applied before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that lets every constructor except the useDatabaseDefaults one apply the same
		''' defaults, always after the schema exists.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value; MarkNew is not called here, so the
		''' record state after construction comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the value; columnName should be one of the
		''' Columns strings so that it matches a column built in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, because applying defaults
		''' and loading a row both need the column list that GetTableSchema builds.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first static access, so CreateQuery and the typed column
		''' properties work even before any instance has been constructed.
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
		''' Runs only while IsSchemaInitialized is false, so repeated construction reuses one
		''' schema. The order in which columns are added fixes their indexes for the typed column
		''' properties: 0 key, 1 AnoLectivo, 2 Descricao, 3 FK_Disciplina, 4 FK_NivelEnsino.
		''' Reordering these blocks would make those properties return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used in AddSchema below, so the table
				' is registered with the same data service it is built against.
				Dim schema As New TableSchema.Table("M_ResultadosEsperados", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ResultadoEsperado As New TableSchema.TableColumn(schema)
				colvarPk_ResultadoEsperado.ColumnName = "PK_ResultadoEsperado"
				colvarPk_ResultadoEsperado.DataType = DbType.Int32
				colvarPk_ResultadoEsperado.MaxLength = 0
				' The key value is generated by the database, so a new record normally leaves
				' Pk_ResultadoEsperado unset.
				colvarPk_ResultadoEsperado.AutoIncrement = True
				colvarPk_ResultadoEsperado.IsNullable = False
				colvarPk_ResultadoEsperado.IsPrimaryKey = True
				colvarPk_ResultadoEsperado.IsForeignKey = False
				colvarPk_ResultadoEsperado.IsReadOnly = False
				schema.Columns.Add(colvarPk_ResultadoEsperado)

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

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' FK_Disciplina and FK_NivelEnsino are declared with IsForeignKey False, so this
				' schema records no relationship for them; they behave as plain nullable integers.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ResultadosEsperados", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query bound to this table, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ResultadoEsperado")> _
		Public Property Pk_ResultadoEsperado() As Integer
			Get
				' Read as a plain Integer rather than Nullable, matching the key column being
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ResultadoEsperado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ResultadoEsperado, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A database null reads back as 0, so 0 cannot tell an empty year from a stored
				' zero; AnoLectivoHasValue makes that distinction.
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
		''' Excluded from XML, so only the value attribute is serialized. Setting False writes null.
		''' Setting True writes 0 only when the column is currently null and leaves an existing
		''' value alone: with AnoLectivo at 7, the value stays 7.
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

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Has no HasValue companion; a null Descricao is returned as is, without any
				' substitute value.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Null reads back as 0, as with AnoLectivo, so check Fk_DisciplinaHasValue before
				' treating 0 as a real reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as AnoLectivoHasValue: False stores null, while True turns a null into 0 and
		''' keeps any non-null value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Null reads back as 0; Fk_NivelEnsinoHasValue tells a missing level apart from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Fetches by position, so it depends on the order of the Add calls in GetTableSchema;
		''' going through Schema also builds the table if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_ResultadoEsperadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the database column names passed to GetColumnValue and SetColumnValue.
		''' They must match the ColumnName values in GetTableSchema exactly, including the uppercase
		''' PK_ and FK_ prefixes that differ from the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ResultadoEsperado As String = "PK_ResultadoEsperado"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
		End Structure
#End Region
	End Class
End Namespace
