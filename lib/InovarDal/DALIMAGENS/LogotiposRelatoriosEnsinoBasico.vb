Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the LogotiposRelatoriosEnsinoBasico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogotiposRelatoriosEnsinoBasico
		Inherits ActiveRecord(Of LogotiposRelatoriosEnsinoBasico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The shared schema is built first, then defaults are
		''' applied, and MarkNew flags the instance as new for SubSonic's ActiveRecord.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither InitSetDefaults nor ForceDefaults runs, so no defaults are set. With
		''' True, only ForceDefaults is applied before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A single private entry point to SetDefaults, shared by three of the constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row identified by keyID through the PK_LogotiposRelatoriosEnsinoBasicoes key.
		''' SetSQLProps runs first so the schema exists before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column. Pass a name from the Columns structure, for example
		''' Columns.Fk_Escola with a school key, so the name matches the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor and by the Schema property. All of the real
		''' work is in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the cached BaseSchema, building it on first use. This lets shared members such
		''' as CreateQuery and the Column accessors be used without constructing an instance.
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
		''' Builds the table definition once, guarded by IsSchemaInitialized, then caches it in
		''' BaseSchema and registers it with the SubSonicProviderImagens provider. The fifteen
		''' columns are added in a fixed order. The typed column accessors further down read them by
		''' index 0 to 14, so this order and those indexes must change together.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("LogotiposRelatoriosEnsinoBasico", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is the Int32 auto-increment primary key and the only non-nullable
				' column. Its name has a suffix that differs from the table name and must be used
				' as it stands.
				Dim colvarPk_LogotiposRelatoriosEnsinoBasicoes As New TableSchema.TableColumn(schema)
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.ColumnName = "PK_LogotiposRelatoriosEnsinoBasicoes"
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.DataType = DbType.Int32
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.MaxLength = 0
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.AutoIncrement = True
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.IsNullable = False
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.IsPrimaryKey = True
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.IsForeignKey = False
				colvarPk_LogotiposRelatoriosEnsinoBasicoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogotiposRelatoriosEnsinoBasicoes)

				' Index 1 is a Binary column; every column in this table declares MaxLength 0.
				Dim colvarCabecalhoOficio As New TableSchema.TableColumn(schema)
				colvarCabecalhoOficio.ColumnName = "CabecalhoOficio"
				colvarCabecalhoOficio.DataType = DbType.Binary
				colvarCabecalhoOficio.MaxLength = 0
				colvarCabecalhoOficio.AutoIncrement = False
				colvarCabecalhoOficio.IsNullable = True
				colvarCabecalhoOficio.IsPrimaryKey = False
				colvarCabecalhoOficio.IsForeignKey = False
				colvarCabecalhoOficio.IsReadOnly = False
				schema.Columns.Add(colvarCabecalhoOficio)

				' Index 2 is a nullable Boolean paired with the binary column above. Each of the
				' five binary columns is followed by such a flag, and three of them are also
				' followed by an Int32 position column.
				Dim colvarCabecalhoOficioNaImpressao As New TableSchema.TableColumn(schema)
				colvarCabecalhoOficioNaImpressao.ColumnName = "CabecalhoOficioNaImpressao"
				colvarCabecalhoOficioNaImpressao.DataType = DbType.Boolean
				colvarCabecalhoOficioNaImpressao.MaxLength = 0
				colvarCabecalhoOficioNaImpressao.AutoIncrement = False
				colvarCabecalhoOficioNaImpressao.IsNullable = True
				colvarCabecalhoOficioNaImpressao.IsPrimaryKey = False
				colvarCabecalhoOficioNaImpressao.IsForeignKey = False
				colvarCabecalhoOficioNaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarCabecalhoOficioNaImpressao)

				' Index 3 is the one foreign key in the table, a nullable Int32 referring to
				' I_Escola. Because it is nullable, a row can exist without any I_Escola link.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "I_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Index 4 is the second binary column. Its flag and its position follow at indexes
				' 5 and 6.
				Dim colvarLogotipoEscola As New TableSchema.TableColumn(schema)
				colvarLogotipoEscola.ColumnName = "LogotipoEscola"
				colvarLogotipoEscola.DataType = DbType.Binary
				colvarLogotipoEscola.MaxLength = 0
				colvarLogotipoEscola.AutoIncrement = False
				colvarLogotipoEscola.IsNullable = True
				colvarLogotipoEscola.IsPrimaryKey = False
				colvarLogotipoEscola.IsForeignKey = False
				colvarLogotipoEscola.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoEscola)

				Dim colvarLogotipoEscolaNaImpressao As New TableSchema.TableColumn(schema)
				colvarLogotipoEscolaNaImpressao.ColumnName = "LogotipoEscolaNaImpressao"
				colvarLogotipoEscolaNaImpressao.DataType = DbType.Boolean
				colvarLogotipoEscolaNaImpressao.MaxLength = 0
				colvarLogotipoEscolaNaImpressao.AutoIncrement = False
				colvarLogotipoEscolaNaImpressao.IsNullable = True
				colvarLogotipoEscolaNaImpressao.IsPrimaryKey = False
				colvarLogotipoEscolaNaImpressao.IsForeignKey = False
				colvarLogotipoEscolaNaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoEscolaNaImpressao)

				' Index 6 is a nullable Int32 position. The same shape repeats at indexes 9 and 12
				' for the next two binary-flag-position groups.
				Dim colvarLogotipoEscolaPosicao As New TableSchema.TableColumn(schema)
				colvarLogotipoEscolaPosicao.ColumnName = "LogotipoEscolaPosicao"
				colvarLogotipoEscolaPosicao.DataType = DbType.Int32
				colvarLogotipoEscolaPosicao.MaxLength = 0
				colvarLogotipoEscolaPosicao.AutoIncrement = False
				colvarLogotipoEscolaPosicao.IsNullable = True
				colvarLogotipoEscolaPosicao.IsPrimaryKey = False
				colvarLogotipoEscolaPosicao.IsForeignKey = False
				colvarLogotipoEscolaPosicao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoEscolaPosicao)

				' Indexes 7 to 9 form the next group: Binary data, a Boolean flag and an Int32
				' position.
				Dim colvarLogotipoFundoSocialEuropeu As New TableSchema.TableColumn(schema)
				colvarLogotipoFundoSocialEuropeu.ColumnName = "LogotipoFundoSocialEuropeu"
				colvarLogotipoFundoSocialEuropeu.DataType = DbType.Binary
				colvarLogotipoFundoSocialEuropeu.MaxLength = 0
				colvarLogotipoFundoSocialEuropeu.AutoIncrement = False
				colvarLogotipoFundoSocialEuropeu.IsNullable = True
				colvarLogotipoFundoSocialEuropeu.IsPrimaryKey = False
				colvarLogotipoFundoSocialEuropeu.IsForeignKey = False
				colvarLogotipoFundoSocialEuropeu.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoFundoSocialEuropeu)

				Dim colvarLogotipoFundoSocialEuropeuNaImpressao As New TableSchema.TableColumn(schema)
				colvarLogotipoFundoSocialEuropeuNaImpressao.ColumnName = "LogotipoFundoSocialEuropeuNaImpressao"
				colvarLogotipoFundoSocialEuropeuNaImpressao.DataType = DbType.Boolean
				colvarLogotipoFundoSocialEuropeuNaImpressao.MaxLength = 0
				colvarLogotipoFundoSocialEuropeuNaImpressao.AutoIncrement = False
				colvarLogotipoFundoSocialEuropeuNaImpressao.IsNullable = True
				colvarLogotipoFundoSocialEuropeuNaImpressao.IsPrimaryKey = False
				colvarLogotipoFundoSocialEuropeuNaImpressao.IsForeignKey = False
				colvarLogotipoFundoSocialEuropeuNaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoFundoSocialEuropeuNaImpressao)

				Dim colvarLogotipoFundoSocialEuropeuPosicao As New TableSchema.TableColumn(schema)
				colvarLogotipoFundoSocialEuropeuPosicao.ColumnName = "LogotipoFundoSocialEuropeuPosicao"
				colvarLogotipoFundoSocialEuropeuPosicao.DataType = DbType.Int32
				colvarLogotipoFundoSocialEuropeuPosicao.MaxLength = 0
				colvarLogotipoFundoSocialEuropeuPosicao.AutoIncrement = False
				colvarLogotipoFundoSocialEuropeuPosicao.IsNullable = True
				colvarLogotipoFundoSocialEuropeuPosicao.IsPrimaryKey = False
				colvarLogotipoFundoSocialEuropeuPosicao.IsForeignKey = False
				colvarLogotipoFundoSocialEuropeuPosicao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoFundoSocialEuropeuPosicao)

				' Indexes 10 to 12 form the third such group, with the same three column types in
				' the same order.
				Dim colvarLogotipoMinisterio As New TableSchema.TableColumn(schema)
				colvarLogotipoMinisterio.ColumnName = "LogotipoMinisterio"
				colvarLogotipoMinisterio.DataType = DbType.Binary
				colvarLogotipoMinisterio.MaxLength = 0
				colvarLogotipoMinisterio.AutoIncrement = False
				colvarLogotipoMinisterio.IsNullable = True
				colvarLogotipoMinisterio.IsPrimaryKey = False
				colvarLogotipoMinisterio.IsForeignKey = False
				colvarLogotipoMinisterio.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoMinisterio)

				Dim colvarLogotipoMinisterioNaImpressao As New TableSchema.TableColumn(schema)
				colvarLogotipoMinisterioNaImpressao.ColumnName = "LogotipoMinisterioNaImpressao"
				colvarLogotipoMinisterioNaImpressao.DataType = DbType.Boolean
				colvarLogotipoMinisterioNaImpressao.MaxLength = 0
				colvarLogotipoMinisterioNaImpressao.AutoIncrement = False
				colvarLogotipoMinisterioNaImpressao.IsNullable = True
				colvarLogotipoMinisterioNaImpressao.IsPrimaryKey = False
				colvarLogotipoMinisterioNaImpressao.IsForeignKey = False
				colvarLogotipoMinisterioNaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoMinisterioNaImpressao)

				Dim colvarLogotipoMinisterioPosicao As New TableSchema.TableColumn(schema)
				colvarLogotipoMinisterioPosicao.ColumnName = "LogotipoMinisterioPosicao"
				colvarLogotipoMinisterioPosicao.DataType = DbType.Int32
				colvarLogotipoMinisterioPosicao.MaxLength = 0
				colvarLogotipoMinisterioPosicao.AutoIncrement = False
				colvarLogotipoMinisterioPosicao.IsNullable = True
				colvarLogotipoMinisterioPosicao.IsPrimaryKey = False
				colvarLogotipoMinisterioPosicao.IsForeignKey = False
				colvarLogotipoMinisterioPosicao.IsReadOnly = False
				schema.Columns.Add(colvarLogotipoMinisterioPosicao)

				' Indexes 13 and 14 close the table with a binary column and its flag. Like the
				' pair at indexes 1 and 2, this pair has no position column.
				Dim colvarRodapeOficio As New TableSchema.TableColumn(schema)
				colvarRodapeOficio.ColumnName = "RodapeOficio"
				colvarRodapeOficio.DataType = DbType.Binary
				colvarRodapeOficio.MaxLength = 0
				colvarRodapeOficio.AutoIncrement = False
				colvarRodapeOficio.IsNullable = True
				colvarRodapeOficio.IsPrimaryKey = False
				colvarRodapeOficio.IsForeignKey = False
				colvarRodapeOficio.IsReadOnly = False
				schema.Columns.Add(colvarRodapeOficio)

				Dim colvarRodapeOficioNaImpressao As New TableSchema.TableColumn(schema)
				colvarRodapeOficioNaImpressao.ColumnName = "RodapeOficioNaImpressao"
				colvarRodapeOficioNaImpressao.DataType = DbType.Boolean
				colvarRodapeOficioNaImpressao.MaxLength = 0
				colvarRodapeOficioNaImpressao.AutoIncrement = False
				colvarRodapeOficioNaImpressao.IsNullable = True
				colvarRodapeOficioNaImpressao.IsPrimaryKey = False
				colvarRodapeOficioNaImpressao.IsForeignKey = False
				colvarRodapeOficioNaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarRodapeOficioNaImpressao)

				' BaseSchema is assigned only after all fifteen columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("LogotiposRelatoriosEnsinoBasico", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query over this table. It goes through Schema, so the schema is built
		''' even if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A non-nullable Integer getter for the key. The name comes from Columns, which holds the
		''' upper-case PK_ form used in the schema.
		''' </summary>
		<XmlAttribute("Pk_LogotiposRelatoriosEnsinoBasicoes")> _
		Public Property Pk_LogotiposRelatoriosEnsinoBasicoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogotiposRelatoriosEnsinoBasicoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogotiposRelatoriosEnsinoBasicoes, value)
			End Set
		End Property

		''' <summary>
		''' There is no HasValue companion for byte-array columns, because a Byte() can already be
		''' Nothing.
		''' </summary>
		<XmlAttribute("CabecalhoOficio")> _
		Public Property CabecalhoOficio() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.CabecalhoOficio)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.CabecalhoOficio, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as False, so a False result is ambiguous. Check
		''' CabecalhoOficioNaImpressaoHasValue to tell an unset flag from a stored False. Assigning
		''' always stores a non-null Boolean.
		''' </summary>
		<XmlAttribute("CabecalhoOficioNaImpressao")> _
		Public Property CabecalhoOficioNaImpressao() As Boolean
			Get
				' Reading as Nullable(Of Boolean) lets a NULL column come back as Nothing, which
				' the branch below turns into False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CabecalhoOficioNaImpressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CabecalhoOficioNaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this out of serialization. Get is True only when the column is non-null.
		''' Set False writes NULL. Set True writes False only when the column is currently NULL;
		''' otherwise it leaves the stored value alone, so a stored True survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property CabecalhoOficioNaImpressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CabecalhoOficioNaImpressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CabecalhoOficioNaImpressao)
				If Not value Then
					SetColumnValue(Columns.CabecalhoOficioNaImpressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CabecalhoOficioNaImpressao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so 0 cannot be told apart from no link. For example, a row with
		''' FK_Escola NULL gives Fk_Escola = 0 and Fk_EscolaHasValue = False, while a row storing 0
		''' gives 0 and True.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Read as Nullable(Of Integer) so that a NULL column arrives as Nothing and maps
				' to 0 below.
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
		''' Setting True on a NULL column stores 0. Setting it True after Fk_Escola = 5 keeps 5.
		''' Setting it False clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before any write so that the True branch can tell
				' whether the column is already set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The byte array is passed straight to and from the Binary LogotipoEscola column,
		''' including Nothing.
		''' </summary>
		<XmlAttribute("LogotipoEscola")> _
		Public Property LogotipoEscola() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.LogotipoEscola)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogotipoEscola, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same NULL-as-False rule as the other flags. Pair it with
		''' LogotipoEscolaNaImpressaoHasValue when a NULL must be distinguished.
		''' </summary>
		<XmlAttribute("LogotipoEscolaNaImpressao")> _
		Public Property LogotipoEscolaNaImpressao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaNaImpressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.LogotipoEscolaNaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' False nulls the flag. True stores False only when the flag is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoEscolaNaImpressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaNaImpressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoEscolaNaImpressao)
				If Not value Then
					SetColumnValue(Columns.LogotipoEscolaNaImpressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoEscolaNaImpressao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a stored position of 0 and a missing one look the same here.
		''' LogotipoEscolaPosicaoHasValue tells them apart.
		''' </summary>
		<XmlAttribute("LogotipoEscolaPosicao")> _
		Public Property LogotipoEscolaPosicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoEscolaPosicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LogotipoEscolaPosicao, value)
			End Set
		End Property

		''' <summary>
		''' For example, on a NULL position, setting this True stores 0. After LogotipoEscolaPosicao
		''' = 2, setting it True keeps 2, and setting it False resets the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoEscolaPosicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoEscolaPosicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoEscolaPosicao)
				If Not value Then
					SetColumnValue(Columns.LogotipoEscolaPosicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoEscolaPosicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Binary column of the second three-column group, read and written as a whole array.
		''' </summary>
		<XmlAttribute("LogotipoFundoSocialEuropeu")> _
		Public Property LogotipoFundoSocialEuropeu() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.LogotipoFundoSocialEuropeu)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogotipoFundoSocialEuropeu, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False here too. Assigning any value makes the column non-null.
		''' </summary>
		<XmlAttribute("LogotipoFundoSocialEuropeuNaImpressao")> _
		Public Property LogotipoFundoSocialEuropeuNaImpressao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoFundoSocialEuropeuNaImpressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.LogotipoFundoSocialEuropeuNaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' This uses the same three-way setter as the other companions. False nulls the column,
		''' True fills a NULL with False, and True on a set flag changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoFundoSocialEuropeuNaImpressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoFundoSocialEuropeuNaImpressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoFundoSocialEuropeuNaImpressao)
				If Not value Then
					SetColumnValue(Columns.LogotipoFundoSocialEuropeuNaImpressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoFundoSocialEuropeuNaImpressao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The position column of the second group. NULL reads as 0.
		''' </summary>
		<XmlAttribute("LogotipoFundoSocialEuropeuPosicao")> _
		Public Property LogotipoFundoSocialEuropeuPosicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoFundoSocialEuropeuPosicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LogotipoFundoSocialEuropeuPosicao, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL position writes 0, and False writes NULL. The getter is excluded from XML
		''' like every HasValue property.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoFundoSocialEuropeuPosicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoFundoSocialEuropeuPosicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoFundoSocialEuropeuPosicao)
				If Not value Then
					SetColumnValue(Columns.LogotipoFundoSocialEuropeuPosicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoFundoSocialEuropeuPosicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The Binary column of the third three-column group, read and written as a whole byte
		''' array.
		''' </summary>
		<XmlAttribute("LogotipoMinisterio")> _
		Public Property LogotipoMinisterio() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.LogotipoMinisterio)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogotipoMinisterio, value)
			End Set
		End Property

		''' <summary>
		''' NULL is reported as False. Consult LogotipoMinisterioNaImpressaoHasValue to see whether
		''' any value is stored.
		''' </summary>
		<XmlAttribute("LogotipoMinisterioNaImpressao")> _
		Public Property LogotipoMinisterioNaImpressao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoMinisterioNaImpressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.LogotipoMinisterioNaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' Writing True never overwrites an existing True or False. It only replaces a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoMinisterioNaImpressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoMinisterioNaImpressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LogotipoMinisterioNaImpressao)
				If Not value Then
					SetColumnValue(Columns.LogotipoMinisterioNaImpressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoMinisterioNaImpressao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The position column of the third group. NULL reads as 0, so its companion below is
		''' needed to detect an unset position.
		''' </summary>
		<XmlAttribute("LogotipoMinisterioPosicao")> _
		Public Property LogotipoMinisterioPosicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoMinisterioPosicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.LogotipoMinisterioPosicao, value)
			End Set
		End Property

		''' <summary>
		''' For example, on a NULL column, setting True stores 0, and setting False afterwards
		''' returns it to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property LogotipoMinisterioPosicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoMinisterioPosicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LogotipoMinisterioPosicao)
				If Not value Then
					SetColumnValue(Columns.LogotipoMinisterioPosicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LogotipoMinisterioPosicao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last binary column. It has a flag but no position column.
		''' </summary>
		<XmlAttribute("RodapeOficio")> _
		Public Property RodapeOficio() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.RodapeOficio)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.RodapeOficio, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, and assigning stores the Boolean as given.
		''' </summary>
		<XmlAttribute("RodapeOficioNaImpressao")> _
		Public Property RodapeOficioNaImpressao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RodapeOficioNaImpressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RodapeOficioNaImpressao, value)
			End Set
		End Property

		''' <summary>
		''' This companion follows the same rules as the others. False nulls the column, and True
		''' fills only a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property RodapeOficioNaImpressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RodapeOficioNaImpressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RodapeOficioNaImpressao)
				If Not value Then
					SetColumnValue(Columns.RodapeOficioNaImpressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RodapeOficioNaImpressao, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 of the schema built in GetTableSchema. Each accessor below returns the column at
		''' the position where it was added.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogotiposRelatoriosEnsinoBasicoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CabecalhoOficioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CabecalhoOficioNaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the FK_Escola foreign key column, which carries the I_Escola table name in
		''' its definition.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoEscolaNaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoEscolaPosicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Indexes 7, 8 and 9 belong to the second binary-flag-position group and must stay aligned
		''' with the order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property LogotipoFundoSocialEuropeuColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoFundoSocialEuropeuNaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoFundoSocialEuropeuPosicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoMinisterioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoMinisterioNaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property LogotipoMinisterioPosicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property RodapeOficioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is the last column. Adding a column to the schema means adding an accessor at
		''' index 15, or renumbering these accessors if the column is inserted earlier.
		''' </summary>
		Public Shared ReadOnly Property RodapeOficioNaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact column names that every property uses as keys. Fk_Escola maps to the
		''' upper-case FK_Escola and the key to PK_LogotiposRelatoriosEnsinoBasicoes, matching the
		''' schema rather than the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and the shared
			''' fields do not qualify, so this field fills that requirement.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogotiposRelatoriosEnsinoBasicoes As String = "PK_LogotiposRelatoriosEnsinoBasicoes"
			Public Shared CabecalhoOficio As String = "CabecalhoOficio"
			Public Shared CabecalhoOficioNaImpressao As String = "CabecalhoOficioNaImpressao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared LogotipoEscola As String = "LogotipoEscola"
			Public Shared LogotipoEscolaNaImpressao As String = "LogotipoEscolaNaImpressao"
			Public Shared LogotipoEscolaPosicao As String = "LogotipoEscolaPosicao"
			Public Shared LogotipoFundoSocialEuropeu As String = "LogotipoFundoSocialEuropeu"
			Public Shared LogotipoFundoSocialEuropeuNaImpressao As String = "LogotipoFundoSocialEuropeuNaImpressao"
			Public Shared LogotipoFundoSocialEuropeuPosicao As String = "LogotipoFundoSocialEuropeuPosicao"
			Public Shared LogotipoMinisterio As String = "LogotipoMinisterio"
			Public Shared LogotipoMinisterioNaImpressao As String = "LogotipoMinisterioNaImpressao"
			Public Shared LogotipoMinisterioPosicao As String = "LogotipoMinisterioPosicao"
			Public Shared RodapeOficio As String = "RodapeOficio"
			Public Shared RodapeOficioNaImpressao As String = "RodapeOficioNaImpressao"
		End Structure
#End Region
	End Class
End Namespace
