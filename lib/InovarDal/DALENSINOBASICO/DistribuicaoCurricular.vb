Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_DistribuicaoCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DistribuicaoCurricular
		Inherits ActiveRecord(Of DistribuicaoCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is prepared first because SetDefaults works from the
		''' column definitions, and MarkNew last so Save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call InitSetDefaults. True applies database defaults through ForceDefaults;
		''' False leaves all nine columns unset.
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
		''' Loads the row whose PK_DistribuicaoCurricular equals keyID. The defaults applied just
		''' before are replaced by the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a name from the Columns structure so it matches the
		''' schema.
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
		''' Creates the table definition the first time it is needed, so the shared accessors below
		''' work without an instance.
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
			' Building happens only while the schema is uninitialized, so the nine columns are
			' defined once per type.
			If Not IsSchemaInitialized Then
				' The provider name must match a configured data provider, and it must match the
				' name used for registration at the end of this method.
				Dim schema As New TableSchema.Table("C_DistribuicaoCurricular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-increment and non-nullable; the database supplies it on insert.
				Dim colvarPk_DistribuicaoCurricular As New TableSchema.TableColumn(schema)
				colvarPk_DistribuicaoCurricular.ColumnName = "PK_DistribuicaoCurricular"
				colvarPk_DistribuicaoCurricular.DataType = DbType.Int32
				colvarPk_DistribuicaoCurricular.MaxLength = 0
				colvarPk_DistribuicaoCurricular.AutoIncrement = True
				colvarPk_DistribuicaoCurricular.IsNullable = False
				colvarPk_DistribuicaoCurricular.IsPrimaryKey = True
				colvarPk_DistribuicaoCurricular.IsForeignKey = False
				colvarPk_DistribuicaoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_DistribuicaoCurricular)

				' Every column from here on is nullable. The Int32 ones get a HasValue companion,
				' while the two String ones do not.
				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				colvarCargaHoraria.DataType = DbType.Int32
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				' The four FK columns carry IsForeignKey False, so the schema declares no relation
				' to other tables.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = False
				colvarFk_TipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				' Ordem is an ordinary nullable Int32 column at index 6; nothing here enforces
				' uniqueness or a range.
				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' Ects and Semestre are String columns with MaxLength 0, added last at indexes 7
				' and 8.
				Dim colvarEcts As New TableSchema.TableColumn(schema)
				colvarEcts.ColumnName = "Ects"
				colvarEcts.DataType = DbType.String
				colvarEcts.MaxLength = 0
				colvarEcts.AutoIncrement = False
				colvarEcts.IsNullable = True
				colvarEcts.IsPrimaryKey = False
				colvarEcts.IsForeignKey = False
				colvarEcts.IsReadOnly = False
				schema.Columns.Add(colvarEcts)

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

				' Storing BaseSchema stops the guard from rebuilding. Registration puts the
				' definition under the table name with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_DistribuicaoCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the query is built on an initialized table definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DistribuicaoCurricular")> _
		Public Property Pk_DistribuicaoCurricular() As Integer
			Get
				' Read without a null check because the key column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DistribuicaoCurricular, value)
			End Set
		End Property

		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Integer
			Get
				' A NULL workload reads as 0; CargaHorariaHasValue tells an unset value from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				' False writes NULL. True only turns NULL into 0. Example: with 30 stored, True
				' keeps 30; False clears it, and CargaHoraria then reads 0.
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' Same NULL-to-0 mapping as CargaHoraria.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Same NULL-to-0 mapping; check Fk_EscolaHasValue before treating 0 as "no
				' school".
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
				' Same set rule as the other HasValue flags: clear on False, 0 only when NULL on
				' True.
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' Same NULL-to-0 mapping as the other FK getters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				' Same NULL-to-0 mapping as the other FK getters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' A NULL Ordem reads as 0. Sorting on this property therefore places unset rows
				' together with rows stored as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				' Clearing writes NULL; raising the flag on a NULL Ordem stores 0 and leaves any
				' existing position untouched.
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ects")> _
		Public Property Ects() As String
			Get
				' No substitute value is applied; the getter returns whatever GetColumnValue
				' yields for the column. For that reason this string column has no HasValue
				' companion.
				Return GetColumnValue(Of String)(Columns.Ects)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ects, value)
			End Set
		End Property

		<XmlAttribute("Semestre")> _
		Public Property Semestre() As String
			Get
				' Same direct read as Ects, with no null substitution and no HasValue pair.
				Return GetColumnValue(Of String)(Columns.Semestre)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Semestre, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the Add order in GetTableSchema: 0 key, 1 CargaHoraria, 2 Fk_Ano, 3
		''' Fk_Escola, 4 Fk_MatrizCurricular, 5 Fk_TipoAvaliacao, 6 Ordem, 7 Ects, 8 Semestre.
		''' </summary>
		Public Shared ReadOnly Property Pk_DistribuicaoCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EctsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last column; adding a column before it in GetTableSchema would shift this
		''' value.
		''' </summary>
		Public Shared ReadOnly Property SemestreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists because a VB Structure must declare an instance member. The shared strings are
		''' the names every property passes to GetColumnValue and SetColumnValue, so they must stay
		''' in step with the ColumnName values in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DistribuicaoCurricular As String = "PK_DistribuicaoCurricular"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared Ordem As String = "Ordem"
			Public Shared Ects As String = "Ects"
			Public Shared Semestre As String = "Semestre"
		End Structure
#End Region
	End Class
End Namespace
