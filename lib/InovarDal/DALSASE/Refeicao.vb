Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Refeicao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Refeicao
		Inherits ActiveRecord(Of Refeicao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, defaults second, MarkNew last: the record starts unsaved, so saving it
		''' inserts a row into S_Refeicao.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False neither SetDefaults nor ForceDefaults runs, so columns start without
		''' defaults. With True ForceDefaults is used instead of InitSetDefaults. The record is
		''' marked new either way.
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
		''' Loads a row by primary key value after the schema is guaranteed to exist.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. The column name should come from the Columns structure,
		''' for example Columns.AnoCivil, so it matches the schema.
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
		''' Returns the cached BaseSchema, building it on first access. Because of this, CreateQuery
		''' can be called without ever creating a Refeicao.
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
		''' The IsSchemaInitialized guard makes the build happen once per type. The resulting table
		''' is stored in BaseSchema and registered with the SubSonicProviderSase provider under the
		''' name S_Refeicao.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Refeicao", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The five columns are added in this order: key 0, AnoCivil 1,
				' FK_EscolaAgrupamento 2, FK_TipoCantina 3, Mes 4. The Typed Columns accessors
				' depend on exactly these positions.
				Dim colvarPk_Refeicao As New TableSchema.TableColumn(schema)
				colvarPk_Refeicao.ColumnName = "PK_Refeicao"
				colvarPk_Refeicao.DataType = DbType.Int32
				colvarPk_Refeicao.MaxLength = 0
				colvarPk_Refeicao.AutoIncrement = True
				colvarPk_Refeicao.IsNullable = False
				colvarPk_Refeicao.IsPrimaryKey = True
				colvarPk_Refeicao.IsForeignKey = False
				colvarPk_Refeicao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Refeicao)

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' Two of the five columns, FK_EscolaAgrupamento and FK_TipoCantina, are flagged as
				' foreign keys, each recording only its target table name.
				Dim colvarFk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarFk_EscolaAgrupamento.ColumnName = "FK_EscolaAgrupamento"
				colvarFk_EscolaAgrupamento.DataType = DbType.Int32
				colvarFk_EscolaAgrupamento.MaxLength = 0
				colvarFk_EscolaAgrupamento.AutoIncrement = False
				colvarFk_EscolaAgrupamento.IsNullable = True
				colvarFk_EscolaAgrupamento.IsPrimaryKey = False
				colvarFk_EscolaAgrupamento.IsForeignKey = True
				colvarFk_EscolaAgrupamento.IsReadOnly = False
				colvarFk_EscolaAgrupamento.ForeignKeyTableName = "S_EscolaAgrupamento"
				schema.Columns.Add(colvarFk_EscolaAgrupamento)

				Dim colvarFk_TipoCantina As New TableSchema.TableColumn(schema)
				colvarFk_TipoCantina.ColumnName = "FK_TipoCantina"
				colvarFk_TipoCantina.DataType = DbType.Int32
				colvarFk_TipoCantina.MaxLength = 0
				colvarFk_TipoCantina.AutoIncrement = False
				colvarFk_TipoCantina.IsNullable = True
				colvarFk_TipoCantina.IsPrimaryKey = False
				colvarFk_TipoCantina.IsForeignKey = True
				colvarFk_TipoCantina.IsReadOnly = False
				colvarFk_TipoCantina.ForeignKeyTableName = "S_TipoCantina"
				schema.Columns.Add(colvarFk_TipoCantina)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Refeicao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is non-nullable in the schema, so it is read straight as Integer without the
		''' nullable check used by the other columns.
		''' </summary>
		<XmlAttribute("Pk_Refeicao")> _
		Public Property Pk_Refeicao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Refeicao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Refeicao, value)
			End Set
		End Property

		''' <summary>
		''' A null year comes back as 0. AnoCivilHasValue distinguishes a stored 0 from no value.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that True can leave a non-null year such as
				' 2014 untouched and only turn null into 0. False always clears the column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing link reads as 0, which could be mistaken for a real key of 0; check
		''' Fk_EscolaAgrupamentoHasValue first.
		''' </summary>
		<XmlAttribute("Fk_EscolaAgrupamento")> _
		Public Property Fk_EscolaAgrupamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any Integer is stored as given, including 0. Only the HasValue setter can write
				' null.
				SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 rule as the other foreign key. The setter writes the integer directly,
		''' with no lookup in S_TipoCantina.
		''' </summary>
		<XmlAttribute("Fk_TipoCantina")> _
		Public Property Fk_TipoCantina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCantina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoCantina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoCantinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCantina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoCantina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoCantina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoCantina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null month reads as 0. The setter stores any Integer unchanged, so values outside 1 to
		''' 12 are kept as they are.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only if the month is currently null, so a
				' stored 5 stays 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 4 mirror the Add order in GetTableSchema. Reordering the columns there
		''' without changing these indices makes each accessor return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoCantinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The column names here are the keys used for every GetColumnValue and SetColumnValue call
		''' in this class. The field x satisfies the Visual Basic rule that a Structure needs an
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Refeicao As String = "PK_Refeicao"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Fk_EscolaAgrupamento As String = "FK_EscolaAgrupamento"
			Public Shared Fk_TipoCantina As String = "FK_TipoCantina"
			Public Shared Mes As String = "Mes"
		End Structure
#End Region
	End Class
End Namespace
