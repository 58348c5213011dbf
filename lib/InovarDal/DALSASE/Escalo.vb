Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Escaloes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escalo
		Inherits ActiveRecord(Of Escalo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a fresh record to insert: the schema is built first, then defaults are applied,
		''' then MarkNew makes a later save perform an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call InitSetDefaults, so SetDefaults never runs on this path. When
		''' useDatabaseDefaults is True, ForceDefaults supplies the database defaults instead; when
		''' False, the columns get no defaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the two loading constructors so defaults are set before loaded values replace
		''' them.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_Escalao equals keyID. MarkNew is not called, leaving the
		''' record's state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by matching one column, e.g. Columns.Fk_Escola with value 4; columnName should
		''' be a database name from Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the first call in every constructor and in Schema, so the column list exists
		''' before anything reads it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: if no constructor has run yet, reading it builds and registers the
		''' schema.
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
		''' Describes table S_Escaloes with eleven columns, added once under the IsSchemaInitialized
		''' guard. The Add order sets the indexes 0 to 10 used by the Typed Columns region.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Escaloes", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and not nullable, so the database assigns it
				' on insert.
				Dim colvarPk_Escalao As New TableSchema.TableColumn(schema)
				colvarPk_Escalao.ColumnName = "PK_Escalao"
				colvarPk_Escalao.DataType = DbType.Int32
				colvarPk_Escalao.MaxLength = 0
				colvarPk_Escalao.AutoIncrement = True
				colvarPk_Escalao.IsNullable = False
				colvarPk_Escalao.IsPrimaryKey = True
				colvarPk_Escalao.IsForeignKey = False
				colvarPk_Escalao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escalao)

				' String columns are declared nullable with MaxLength 0, and their properties have
				' no HasValue companion.
				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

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

				Dim colvarContinente As New TableSchema.TableColumn(schema)
				colvarContinente.ColumnName = "Continente"
				colvarContinente.DataType = DbType.String
				colvarContinente.MaxLength = 0
				colvarContinente.AutoIncrement = False
				colvarContinente.IsNullable = True
				colvarContinente.IsPrimaryKey = False
				colvarContinente.IsForeignKey = False
				colvarContinente.IsReadOnly = False
				schema.Columns.Add(colvarContinente)

				' This Boolean column is nullable, and its property reads a null as False.
				Dim colvarDisponivel As New TableSchema.TableColumn(schema)
				colvarDisponivel.ColumnName = "Disponivel"
				colvarDisponivel.DataType = DbType.Boolean
				colvarDisponivel.MaxLength = 0
				colvarDisponivel.AutoIncrement = False
				colvarDisponivel.IsNullable = True
				colvarDisponivel.IsPrimaryKey = False
				colvarDisponivel.IsForeignKey = False
				colvarDisponivel.IsReadOnly = False
				schema.Columns.Add(colvarDisponivel)

				Dim colvarEscalaoAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarEscalaoAbonoFamilia.ColumnName = "EscalaoAbonoFamilia"
				colvarEscalaoAbonoFamilia.DataType = DbType.Int32
				colvarEscalaoAbonoFamilia.MaxLength = 0
				colvarEscalaoAbonoFamilia.AutoIncrement = False
				colvarEscalaoAbonoFamilia.IsNullable = True
				colvarEscalaoAbonoFamilia.IsPrimaryKey = False
				colvarEscalaoAbonoFamilia.IsForeignKey = False
				colvarEscalaoAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAbonoFamilia)

				Dim colvarEscalaoParaDeficientes As New TableSchema.TableColumn(schema)
				colvarEscalaoParaDeficientes.ColumnName = "EscalaoParaDeficientes"
				colvarEscalaoParaDeficientes.DataType = DbType.String
				colvarEscalaoParaDeficientes.MaxLength = 0
				colvarEscalaoParaDeficientes.AutoIncrement = False
				colvarEscalaoParaDeficientes.IsNullable = True
				colvarEscalaoParaDeficientes.IsPrimaryKey = False
				colvarEscalaoParaDeficientes.IsForeignKey = False
				colvarEscalaoParaDeficientes.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoParaDeficientes)

				' There are two nullable foreign keys: FK_Escola refers to S_Escola and
				' FK_NivelEnsino refers to S_NivelEnsino.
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

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "S_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				' LimiteMaximo and LimiteMinimo are independent nullable Decimals; nothing in this
				' class checks that the minimum is not above the maximum.
				Dim colvarLimiteMaximo As New TableSchema.TableColumn(schema)
				colvarLimiteMaximo.ColumnName = "LimiteMaximo"
				colvarLimiteMaximo.DataType = DbType.Decimal
				colvarLimiteMaximo.MaxLength = 0
				colvarLimiteMaximo.AutoIncrement = False
				colvarLimiteMaximo.IsNullable = True
				colvarLimiteMaximo.IsPrimaryKey = False
				colvarLimiteMaximo.IsForeignKey = False
				colvarLimiteMaximo.IsReadOnly = False
				schema.Columns.Add(colvarLimiteMaximo)

				Dim colvarLimiteMinimo As New TableSchema.TableColumn(schema)
				colvarLimiteMinimo.ColumnName = "LimiteMinimo"
				colvarLimiteMinimo.DataType = DbType.Decimal
				colvarLimiteMinimo.MaxLength = 0
				colvarLimiteMinimo.AutoIncrement = False
				colvarLimiteMinimo.IsNullable = True
				colvarLimiteMinimo.IsPrimaryKey = False
				colvarLimiteMinimo.IsForeignKey = False
				colvarLimiteMinimo.IsReadOnly = False
				schema.Columns.Add(colvarLimiteMinimo)

				' The schema is stored on the base class and registered with the
				' SubSonicProviderSase provider under S_Escaloes.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Escaloes", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; the Schema getter makes sure the schema is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is a plain Integer read with no null check, because its column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Escalao")> _
		Public Property Pk_Escalao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escalao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escalao, value)
			End Set
		End Property

		''' <summary>
		''' The String passes straight through to the column with no null-to-default conversion,
		''' unlike the value-type properties.
		''' </summary>
		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0; use AnoLectivoHasValue to tell an unset value from a
		''' stored 0.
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
		''' Setting False writes null. Setting True writes 0 only when the column is null, so an
		''' existing value is kept.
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

		<XmlAttribute("Continente")> _
		Public Property Continente() As String
			Get
				Return GetColumnValue(Of String)(Columns.Continente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Continente, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as False, which makes null and False indistinguishable here; check
		''' DisponivelHasValue to separate them.
		''' </summary>
		<XmlAttribute("Disponivel")> _
		Public Property Disponivel() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Disponivel, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True: it only makes the column non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DisponivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Disponivel)
				If Not value Then
					SetColumnValue(Columns.Disponivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Disponivel, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-as-0 rule as AnoLectivo; EscalaoAbonoFamiliaHasValue separates
		''' null from 0.
		''' </summary>
		<XmlAttribute("EscalaoAbonoFamilia")> _
		Public Property EscalaoAbonoFamilia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscalaoAbonoFamilia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EscalaoAbonoFamiliaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If Not value Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The schema declares this column as a String, so the value is read and written unchanged
		''' with no HasValue pair.
		''' </summary>
		<XmlAttribute("EscalaoParaDeficientes")> _
		Public Property EscalaoParaDeficientes() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoParaDeficientes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoParaDeficientes, value)
			End Set
		End Property

		''' <summary>
		''' A null foreign key reads as 0. Without Fk_EscolaHasValue, a row with no FK_Escola cannot
		''' be told apart from one whose FK_Escola holds 0.
		''' </summary>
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

		''' <summary>
		''' Setting False nulls the link. Setting True stores 0 only when the link is null.
		''' </summary>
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
		''' Follows the same null-as-0 rule as Fk_Escola; Fk_NivelEnsinoHasValue tells the two cases
		''' apart.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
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

		''' <summary>
		''' A null upper limit reads as 0, so a caller comparing against LimiteMaximo sees 0 when it
		''' is unset unless it checks LimiteMaximoHasValue.
		''' </summary>
		<XmlAttribute("LimiteMaximo")> _
		Public Property LimiteMaximo() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMaximo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.LimiteMaximo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteMaximoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMaximo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMaximo)
				If Not value Then
					SetColumnValue(Columns.LimiteMaximo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteMaximo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The lower limit follows the same rule: a row with only LimiteMaximo 500 set reads
		''' LimiteMinimo as 0.
		''' </summary>
		<XmlAttribute("LimiteMinimo")> _
		Public Property LimiteMinimo() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMinimo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.LimiteMinimo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True writes 0 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property LimiteMinimoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMinimo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.LimiteMinimo)
				If Not value Then
					SetColumnValue(Columns.LimiteMinimo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteMinimo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The indexes follow the Add order: 0 is the key, 1 is Abreviatura, and so on up to 10 for
		''' LimiteMinimo. Adding a column in the middle of GetTableSchema shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ContinenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Disponivel because it is the fifth Add call in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DisponivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoParaDeficientesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteMaximoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteMinimoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps property names to database column names, e.g. Fk_Escola to "FK_Escola".
		''' GetColumnValue and SetColumnValue find columns by these strings, so they must stay equal
		''' to the ColumnName values in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This field is needed because a Visual Basic structure must declare at least one
			''' instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Escalao As String = "PK_Escalao"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Continente As String = "Continente"
			Public Shared Disponivel As String = "Disponivel"
			Public Shared EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
			Public Shared EscalaoParaDeficientes As String = "EscalaoParaDeficientes"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared LimiteMaximo As String = "LimiteMaximo"
			Public Shared LimiteMinimo As String = "LimiteMinimo"
		End Structure
#End Region
	End Class
End Namespace
