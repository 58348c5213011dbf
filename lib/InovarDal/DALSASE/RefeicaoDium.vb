Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RefeicaoDia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RefeicaoDium
		Inherits ActiveRecord(Of RefeicaoDium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up the schema, applies defaults and marks the record new, so the first save inserts
		''' a row into S_RefeicaoDia.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips all defaults, because InitSetDefaults is not called here. True applies
		''' ForceDefaults. Both paths leave the record marked new.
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
		''' Fetches an existing row by primary key once the schema exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column and value. Pass a name from Columns, for example
		''' Columns.Fk_Refeicao, so it matches the schema.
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
		''' Lazily builds the schema when BaseSchema is Nothing, so static callers such as
		''' CreateQuery and the typed column properties never see an unbuilt table.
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
		''' Guarded by IsSchemaInitialized, so the fourteen columns are created and registered once
		''' per type. BaseSchema and the provider registration receive the same table object.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_RefeicaoDia", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls below sets each column's index from 0 for the key to
				' 13 for TotalMultasOutros. The Typed Columns region hard-codes those numbers.
				Dim colvarPk_RefeicaoDia As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoDia.ColumnName = "PK_RefeicaoDia"
				colvarPk_RefeicaoDia.DataType = DbType.Int32
				colvarPk_RefeicaoDia.MaxLength = 0
				colvarPk_RefeicaoDia.AutoIncrement = True
				colvarPk_RefeicaoDia.IsNullable = False
				colvarPk_RefeicaoDia.IsPrimaryKey = True
				colvarPk_RefeicaoDia.IsForeignKey = False
				colvarPk_RefeicaoDia.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoDia)

				' Decimal columns, here and for the prices and totals, are declared with MaxLength
				' 0 and no precision or scale. Only the DbType tells the provider they are
				' decimal.
				Dim colvarCustoMedio As New TableSchema.TableColumn(schema)
				colvarCustoMedio.ColumnName = "CustoMedio"
				colvarCustoMedio.DataType = DbType.Decimal
				colvarCustoMedio.MaxLength = 0
				colvarCustoMedio.AutoIncrement = False
				colvarCustoMedio.IsNullable = True
				colvarCustoMedio.IsPrimaryKey = False
				colvarCustoMedio.IsForeignKey = False
				colvarCustoMedio.IsReadOnly = False
				schema.Columns.Add(colvarCustoMedio)

				Dim colvarDiaRefeicao As New TableSchema.TableColumn(schema)
				colvarDiaRefeicao.ColumnName = "DiaRefeicao"
				colvarDiaRefeicao.DataType = DbType.DateTime
				colvarDiaRefeicao.MaxLength = 0
				colvarDiaRefeicao.AutoIncrement = False
				colvarDiaRefeicao.IsNullable = True
				colvarDiaRefeicao.IsPrimaryKey = False
				colvarDiaRefeicao.IsForeignKey = False
				colvarDiaRefeicao.IsReadOnly = False
				schema.Columns.Add(colvarDiaRefeicao)

				' FK_Refeicao points at S_Refeicao, the table wrapped by the Refeicao class; like
				' the other foreign keys it is stored only as an integer.
				Dim colvarFk_Refeicao As New TableSchema.TableColumn(schema)
				colvarFk_Refeicao.ColumnName = "FK_Refeicao"
				colvarFk_Refeicao.DataType = DbType.Int32
				colvarFk_Refeicao.MaxLength = 0
				colvarFk_Refeicao.AutoIncrement = False
				colvarFk_Refeicao.IsNullable = True
				colvarFk_Refeicao.IsPrimaryKey = False
				colvarFk_Refeicao.IsForeignKey = True
				colvarFk_Refeicao.IsReadOnly = False
				colvarFk_Refeicao.ForeignKeyTableName = "S_Refeicao"
				schema.Columns.Add(colvarFk_Refeicao)

				Dim colvarFk_TipoEmenta As New TableSchema.TableColumn(schema)
				colvarFk_TipoEmenta.ColumnName = "FK_TipoEmenta"
				colvarFk_TipoEmenta.DataType = DbType.Int32
				colvarFk_TipoEmenta.MaxLength = 0
				colvarFk_TipoEmenta.AutoIncrement = False
				colvarFk_TipoEmenta.IsNullable = True
				colvarFk_TipoEmenta.IsPrimaryKey = False
				colvarFk_TipoEmenta.IsForeignKey = True
				colvarFk_TipoEmenta.IsReadOnly = False
				colvarFk_TipoEmenta.ForeignKeyTableName = "S_TipoEmenta"
				schema.Columns.Add(colvarFk_TipoEmenta)

				Dim colvarFk_TipoRefeicao As New TableSchema.TableColumn(schema)
				colvarFk_TipoRefeicao.ColumnName = "FK_TipoRefeicao"
				colvarFk_TipoRefeicao.DataType = DbType.Int32
				colvarFk_TipoRefeicao.MaxLength = 0
				colvarFk_TipoRefeicao.AutoIncrement = False
				colvarFk_TipoRefeicao.IsNullable = True
				colvarFk_TipoRefeicao.IsPrimaryKey = False
				colvarFk_TipoRefeicao.IsForeignKey = True
				colvarFk_TipoRefeicao.IsReadOnly = False
				colvarFk_TipoRefeicao.ForeignKeyTableName = "S_TipoRefeicao"
				schema.Columns.Add(colvarFk_TipoRefeicao)

				Dim colvarNumeroMultasAlunos As New TableSchema.TableColumn(schema)
				colvarNumeroMultasAlunos.ColumnName = "NumeroMultasAlunos"
				colvarNumeroMultasAlunos.DataType = DbType.Int32
				colvarNumeroMultasAlunos.MaxLength = 0
				colvarNumeroMultasAlunos.AutoIncrement = False
				colvarNumeroMultasAlunos.IsNullable = True
				colvarNumeroMultasAlunos.IsPrimaryKey = False
				colvarNumeroMultasAlunos.IsForeignKey = False
				colvarNumeroMultasAlunos.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMultasAlunos)

				Dim colvarNumeroMultasOutros As New TableSchema.TableColumn(schema)
				colvarNumeroMultasOutros.ColumnName = "NumeroMultasOutros"
				colvarNumeroMultasOutros.DataType = DbType.Int32
				colvarNumeroMultasOutros.MaxLength = 0
				colvarNumeroMultasOutros.AutoIncrement = False
				colvarNumeroMultasOutros.IsNullable = True
				colvarNumeroMultasOutros.IsPrimaryKey = False
				colvarNumeroMultasOutros.IsForeignKey = False
				colvarNumeroMultasOutros.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMultasOutros)

				Dim colvarNumeroRefeicoes As New TableSchema.TableColumn(schema)
				colvarNumeroRefeicoes.ColumnName = "NumeroRefeicoes"
				colvarNumeroRefeicoes.DataType = DbType.Int32
				colvarNumeroRefeicoes.MaxLength = 0
				colvarNumeroRefeicoes.AutoIncrement = False
				colvarNumeroRefeicoes.IsNullable = True
				colvarNumeroRefeicoes.IsPrimaryKey = False
				colvarNumeroRefeicoes.IsForeignKey = False
				colvarNumeroRefeicoes.IsReadOnly = False
				schema.Columns.Add(colvarNumeroRefeicoes)

				Dim colvarPrecoMultaAlunos As New TableSchema.TableColumn(schema)
				colvarPrecoMultaAlunos.ColumnName = "PrecoMultaAlunos"
				colvarPrecoMultaAlunos.DataType = DbType.Decimal
				colvarPrecoMultaAlunos.MaxLength = 0
				colvarPrecoMultaAlunos.AutoIncrement = False
				colvarPrecoMultaAlunos.IsNullable = True
				colvarPrecoMultaAlunos.IsPrimaryKey = False
				colvarPrecoMultaAlunos.IsForeignKey = False
				colvarPrecoMultaAlunos.IsReadOnly = False
				schema.Columns.Add(colvarPrecoMultaAlunos)

				Dim colvarPrecoMultaOutros As New TableSchema.TableColumn(schema)
				colvarPrecoMultaOutros.ColumnName = "PrecoMultaOutros"
				colvarPrecoMultaOutros.DataType = DbType.Decimal
				colvarPrecoMultaOutros.MaxLength = 0
				colvarPrecoMultaOutros.AutoIncrement = False
				colvarPrecoMultaOutros.IsNullable = True
				colvarPrecoMultaOutros.IsPrimaryKey = False
				colvarPrecoMultaOutros.IsForeignKey = False
				colvarPrecoMultaOutros.IsReadOnly = False
				schema.Columns.Add(colvarPrecoMultaOutros)

				Dim colvarTotalFuncionarios As New TableSchema.TableColumn(schema)
				colvarTotalFuncionarios.ColumnName = "TotalFuncionarios"
				colvarTotalFuncionarios.DataType = DbType.Decimal
				colvarTotalFuncionarios.MaxLength = 0
				colvarTotalFuncionarios.AutoIncrement = False
				colvarTotalFuncionarios.IsNullable = True
				colvarTotalFuncionarios.IsPrimaryKey = False
				colvarTotalFuncionarios.IsForeignKey = False
				colvarTotalFuncionarios.IsReadOnly = False
				schema.Columns.Add(colvarTotalFuncionarios)

				Dim colvarTotalMultasAlunos As New TableSchema.TableColumn(schema)
				colvarTotalMultasAlunos.ColumnName = "TotalMultasAlunos"
				colvarTotalMultasAlunos.DataType = DbType.Decimal
				colvarTotalMultasAlunos.MaxLength = 0
				colvarTotalMultasAlunos.AutoIncrement = False
				colvarTotalMultasAlunos.IsNullable = True
				colvarTotalMultasAlunos.IsPrimaryKey = False
				colvarTotalMultasAlunos.IsForeignKey = False
				colvarTotalMultasAlunos.IsReadOnly = False
				schema.Columns.Add(colvarTotalMultasAlunos)

				Dim colvarTotalMultasOutros As New TableSchema.TableColumn(schema)
				colvarTotalMultasOutros.ColumnName = "TotalMultasOutros"
				colvarTotalMultasOutros.DataType = DbType.Decimal
				colvarTotalMultasOutros.MaxLength = 0
				colvarTotalMultasOutros.AutoIncrement = False
				colvarTotalMultasOutros.IsNullable = True
				colvarTotalMultasOutros.IsPrimaryKey = False
				colvarTotalMultasOutros.IsForeignKey = False
				colvarTotalMultasOutros.IsReadOnly = False
				schema.Columns.Add(colvarTotalMultasOutros)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RefeicaoDia", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The non-nullable key is read as a plain Integer. Every other property in this class goes
		''' through a nullable read with a fallback.
		''' </summary>
		<XmlAttribute("Pk_RefeicaoDia")> _
		Public Property Pk_RefeicaoDia() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RefeicaoDia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoDia, value)
			End Set
		End Property

		''' <summary>
		''' A null average cost reads as 0, so a real zero cost and a missing one look the same. Use
		''' CustoMedioHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("CustoMedio")> _
		Public Property CustoMedio() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoMedio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.CustoMedio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CustoMedioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoMedio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True leaves a non-null cost such as 3.75 as it is and turns only null into 0.
				' False always nulls the column.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.CustoMedio)
				If Not value Then
					SetColumnValue(Columns.CustoMedio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CustoMedio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date comes back as 1 January 1900 instead of failing. Code comparing or sorting
		''' dates should check DiaRefeicaoHasValue, or that placeholder will appear as a real, very
		''' early day.
		''' </summary>
		<XmlAttribute("DiaRefeicao")> _
		Public Property DiaRefeicao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRefeicao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaRefeicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaRefeicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRefeicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' With True on a null column, the date 1 January 1900 is written. The getter
				' showed that same date before, so only HasValue and the saved row change.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRefeicao)
				If Not value Then
					SetColumnValue(Columns.DiaRefeicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaRefeicao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null reference reads as 0. The setter stores whatever Integer it is given, without
		''' checking that a matching S_Refeicao row exists.
		''' </summary>
		<XmlAttribute("Fk_Refeicao")> _
		Public Property Fk_Refeicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Refeicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Refeicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RefeicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Refeicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The setter keeps an existing reference such as 12 when set to True and nulls it
				' when set to False. This is the only way to store null in FK_Refeicao.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Refeicao)
				If Not value Then
					SetColumnValue(Columns.Fk_Refeicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Refeicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 read as the other foreign keys. Fk_TipoEmentaHasValue reports whether the
		''' column really holds a value.
		''' </summary>
		<XmlAttribute("Fk_TipoEmenta")> _
		Public Property Fk_TipoEmenta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoEmenta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoEmentaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoEmenta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoEmenta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoEmenta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads null as 0 and writes any Integer, including 0, directly to FK_TipoRefeicao.
		''' </summary>
		<XmlAttribute("Fk_TipoRefeicao")> _
		Public Property Fk_TipoRefeicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRefeicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoRefeicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoRefeicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRefeicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 0 only when the column is null, so
				' an existing type such as 2 is preserved.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoRefeicao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoRefeicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoRefeicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Count columns read null as 0. Summing NumeroMultasAlunos over several rows therefore
		''' treats missing counts as zero, unless callers filter on NumeroMultasAlunosHasValue.
		''' </summary>
		<XmlAttribute("NumeroMultasAlunos")> _
		Public Property NumeroMultasAlunos() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasAlunos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMultasAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroMultasAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasAlunos)
				If Not value Then
					SetColumnValue(Columns.NumeroMultasAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMultasAlunos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same rule for the second count: null reads as 0, and any Integer, negative values
		''' included, is stored as given.
		''' </summary>
		<XmlAttribute("NumeroMultasOutros")> _
		Public Property NumeroMultasOutros() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasOutros)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMultasOutros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroMultasOutrosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasOutros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMultasOutros)
				If Not value Then
					SetColumnValue(Columns.NumeroMultasOutros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMultasOutros, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null number of meals reads as 0. For example, a row with no count and a row with an
		''' explicit count of 0 both return 0 here.
		''' </summary>
		<XmlAttribute("NumeroRefeicoes")> _
		Public Property NumeroRefeicoes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRefeicoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroRefeicoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroRefeicoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRefeicoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True turns a null count into an explicit 0 and leaves a count such as 150
				' untouched. False always writes null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroRefeicoes)
				If Not value Then
					SetColumnValue(Columns.NumeroRefeicoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroRefeicoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null price reads as 0, a Decimal zero. The setter stores the Decimal unchanged, with
		''' no rounding in this class.
		''' </summary>
		<XmlAttribute("PrecoMultaAlunos")> _
		Public Property PrecoMultaAlunos() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaAlunos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoMultaAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoMultaAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaAlunos)
				If Not value Then
					SetColumnValue(Columns.PrecoMultaAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoMultaAlunos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 read for the second price. PrecoMultaOutrosHasValue is the only way to
		''' see whether a price was actually stored.
		''' </summary>
		<XmlAttribute("PrecoMultaOutros")> _
		Public Property PrecoMultaOutros() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaOutros)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoMultaOutros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoMultaOutrosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaOutros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True writes 0 only over a null price, keeping a value such as 2.50. False clears
				' it regardless.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoMultaOutros)
				If Not value Then
					SetColumnValue(Columns.PrecoMultaOutros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoMultaOutros, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as Decimal, like the other totals, and null reads as 0. The value is stored
		''' independently; nothing here derives it from the other columns.
		''' </summary>
		<XmlAttribute("TotalFuncionarios")> _
		Public Property TotalFuncionarios() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalFuncionarios)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalFuncionarios, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalFuncionariosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalFuncionarios) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalFuncionarios)
				If Not value Then
					SetColumnValue(Columns.TotalFuncionarios, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalFuncionarios, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null total reads as 0. The setter writes the given Decimal directly, and this class
		''' keeps it in no particular relation to NumeroMultasAlunos or PrecoMultaAlunos.
		''' </summary>
		<XmlAttribute("TotalMultasAlunos")> _
		Public Property TotalMultasAlunos() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasAlunos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalMultasAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalMultasAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasAlunos)
				If Not value Then
					SetColumnValue(Columns.TotalMultasAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalMultasAlunos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last of the nullable Decimal columns. Null reads as 0, and TotalMultasOutrosHasValue
		''' distinguishes that from a stored zero.
		''' </summary>
		<XmlAttribute("TotalMultasOutros")> _
		Public Property TotalMultasOutros() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasOutros)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.TotalMultasOutros, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalMultasOutrosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasOutros) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False nulls the total. True converts only a null total into 0, so an existing
				' 12.30 is kept.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.TotalMultasOutros)
				If Not value Then
					SetColumnValue(Columns.TotalMultasOutros, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalMultasOutros, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns the column at a fixed position, from 0 here to 13 for
		''' TotalMultasOutrosColumn. These positions must match the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CustoMedioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoEmentaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoRefeicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Indices 6 to 8 are the three Int32 count columns, and 9 to 13 are the Decimal prices and
		''' totals, following the order the columns were added.
		''' </summary>
		Public Shared ReadOnly Property NumeroMultasAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroMultasOutrosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroRefeicoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoMultaAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoMultaOutrosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TotalFuncionariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TotalMultasAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TotalMultasOutrosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The column-name strings used by every property accessor in this class. The instance
		''' field x exists because a Visual Basic Structure must declare at least one non-shared
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RefeicaoDia As String = "PK_RefeicaoDia"
			Public Shared CustoMedio As String = "CustoMedio"
			Public Shared DiaRefeicao As String = "DiaRefeicao"
			Public Shared Fk_Refeicao As String = "FK_Refeicao"
			Public Shared Fk_TipoEmenta As String = "FK_TipoEmenta"
			Public Shared Fk_TipoRefeicao As String = "FK_TipoRefeicao"
			Public Shared NumeroMultasAlunos As String = "NumeroMultasAlunos"
			Public Shared NumeroMultasOutros As String = "NumeroMultasOutros"
			Public Shared NumeroRefeicoes As String = "NumeroRefeicoes"
			Public Shared PrecoMultaAlunos As String = "PrecoMultaAlunos"
			Public Shared PrecoMultaOutros As String = "PrecoMultaOutros"
			Public Shared TotalFuncionarios As String = "TotalFuncionarios"
			Public Shared TotalMultasAlunos As String = "TotalMultasAlunos"
			Public Shared TotalMultasOutros As String = "TotalMultasOutros"
		End Structure
#End Region
	End Class
End Namespace
