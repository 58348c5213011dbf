Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasDescontaVencimentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasDescontaVencimento
		Inherits ActiveRecord(Of FaltasDescontaVencimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The schema is set up first because
		''' SetDefaults works from its column definitions. MarkNew runs last so that a later save
		''' inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. With useDatabaseDefaults False this constructor applies no
		''' defaults, and with True it applies ForceDefaults instead. As a result, this constructor
		''' and the parameterless one can leave columns in different starting states.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that want defaults a single call site.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_FaltaDescontaVencimento value. Defaults come first so
		''' that values read from the row take their place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by one column and value. Pass a name from the Columns structure; for
		''' example, Columns.Fk_Escola gives "FK_Escola".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema. GetTableSchema does its work only while
		''' IsSchemaInitialized is False, so later calls return at once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition on the first read, so shared members such as CreateQuery and the
		''' typed column properties work without an instance.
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
		''' Builds the definition of FaltasDescontaVencimentos once per type. It then stores the
		''' definition in BaseSchema and registers it with the SubSonicProviderPessoal provider.
		''' Columns are indexed in the order they are added here: 19 columns, at indexes 0 to 18.
		''' The key sits in the middle at index 15, not first or last, and the typed column
		''' properties depend on this exact order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FaltasDescontaVencimentos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Falta is a nullable Int32 with IsForeignKey False, so this schema declares no
				' relation for it.
				Dim colvarFk_Falta As New TableSchema.TableColumn(schema)
				colvarFk_Falta.ColumnName = "FK_Falta"
				colvarFk_Falta.DataType = DbType.Int32
				colvarFk_Falta.MaxLength = 0
				colvarFk_Falta.AutoIncrement = False
				colvarFk_Falta.IsNullable = True
				colvarFk_Falta.IsPrimaryKey = False
				colvarFk_Falta.IsForeignKey = False
				colvarFk_Falta.IsReadOnly = False
				schema.Columns.Add(colvarFk_Falta)

				' Most columns from here on are nullable Booleans. The Rc_ and Rss_ columns come
				' in pairs with the same suffix: SubRef, Parentalidade, Vencimento, Doenca,
				' ParentalidadeTipoTaxa, Injustificada and Adse. Rc_Cga and Rss_Ss have no
				' partner.
				Dim colvarRc_SubRef As New TableSchema.TableColumn(schema)
				colvarRc_SubRef.ColumnName = "Rc_SubRef"
				colvarRc_SubRef.DataType = DbType.Boolean
				colvarRc_SubRef.MaxLength = 0
				colvarRc_SubRef.AutoIncrement = False
				colvarRc_SubRef.IsNullable = True
				colvarRc_SubRef.IsPrimaryKey = False
				colvarRc_SubRef.IsForeignKey = False
				colvarRc_SubRef.IsReadOnly = False
				schema.Columns.Add(colvarRc_SubRef)

				' Index 2, paired with Rss_Parentalidade at index 4.
				Dim colvarRc_Parentalidade As New TableSchema.TableColumn(schema)
				colvarRc_Parentalidade.ColumnName = "Rc_Parentalidade"
				colvarRc_Parentalidade.DataType = DbType.Boolean
				colvarRc_Parentalidade.MaxLength = 0
				colvarRc_Parentalidade.AutoIncrement = False
				colvarRc_Parentalidade.IsNullable = True
				colvarRc_Parentalidade.IsPrimaryKey = False
				colvarRc_Parentalidade.IsForeignKey = False
				colvarRc_Parentalidade.IsReadOnly = False
				schema.Columns.Add(colvarRc_Parentalidade)

				' Index 3, the Rss_ partner of Rc_SubRef at index 1.
				Dim colvarRss_SubRef As New TableSchema.TableColumn(schema)
				colvarRss_SubRef.ColumnName = "Rss_SubRef"
				colvarRss_SubRef.DataType = DbType.Boolean
				colvarRss_SubRef.MaxLength = 0
				colvarRss_SubRef.AutoIncrement = False
				colvarRss_SubRef.IsNullable = True
				colvarRss_SubRef.IsPrimaryKey = False
				colvarRss_SubRef.IsForeignKey = False
				colvarRss_SubRef.IsReadOnly = False
				schema.Columns.Add(colvarRss_SubRef)

				' Index 4, which completes the first four-column block of paired flags.
				Dim colvarRss_Parentalidade As New TableSchema.TableColumn(schema)
				colvarRss_Parentalidade.ColumnName = "Rss_Parentalidade"
				colvarRss_Parentalidade.DataType = DbType.Boolean
				colvarRss_Parentalidade.MaxLength = 0
				colvarRss_Parentalidade.AutoIncrement = False
				colvarRss_Parentalidade.IsNullable = True
				colvarRss_Parentalidade.IsPrimaryKey = False
				colvarRss_Parentalidade.IsForeignKey = False
				colvarRss_Parentalidade.IsReadOnly = False
				schema.Columns.Add(colvarRss_Parentalidade)

				' Index 5. Its partner Rss_Vencimento is added later at index 10, so pairs are not
				' adjacent in the index order.
				Dim colvarRc_Vencimento As New TableSchema.TableColumn(schema)
				colvarRc_Vencimento.ColumnName = "Rc_Vencimento"
				colvarRc_Vencimento.DataType = DbType.Boolean
				colvarRc_Vencimento.MaxLength = 0
				colvarRc_Vencimento.AutoIncrement = False
				colvarRc_Vencimento.IsNullable = True
				colvarRc_Vencimento.IsPrimaryKey = False
				colvarRc_Vencimento.IsForeignKey = False
				colvarRc_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarRc_Vencimento)

				' Index 6, paired with Rss_Doenca at index 11.
				Dim colvarRc_Doenca As New TableSchema.TableColumn(schema)
				colvarRc_Doenca.ColumnName = "Rc_Doenca"
				colvarRc_Doenca.DataType = DbType.Boolean
				colvarRc_Doenca.MaxLength = 0
				colvarRc_Doenca.AutoIncrement = False
				colvarRc_Doenca.IsNullable = True
				colvarRc_Doenca.IsPrimaryKey = False
				colvarRc_Doenca.IsForeignKey = False
				colvarRc_Doenca.IsReadOnly = False
				schema.Columns.Add(colvarRc_Doenca)

				' Unlike its neighbours, this column is a nullable Int32 rather than a Boolean, so
				' its property reads 0 instead of False when the value is NULL. It takes index 7.
				Dim colvarRc_ParentalidadeTipoTaxa As New TableSchema.TableColumn(schema)
				colvarRc_ParentalidadeTipoTaxa.ColumnName = "Rc_ParentalidadeTipoTaxa"
				colvarRc_ParentalidadeTipoTaxa.DataType = DbType.Int32
				colvarRc_ParentalidadeTipoTaxa.MaxLength = 0
				colvarRc_ParentalidadeTipoTaxa.AutoIncrement = False
				colvarRc_ParentalidadeTipoTaxa.IsNullable = True
				colvarRc_ParentalidadeTipoTaxa.IsPrimaryKey = False
				colvarRc_ParentalidadeTipoTaxa.IsForeignKey = False
				colvarRc_ParentalidadeTipoTaxa.IsReadOnly = False
				schema.Columns.Add(colvarRc_ParentalidadeTipoTaxa)

				' Index 8, paired with Rss_Injustificada at index 13.
				Dim colvarRc_Injustificada As New TableSchema.TableColumn(schema)
				colvarRc_Injustificada.ColumnName = "Rc_Injustificada"
				colvarRc_Injustificada.DataType = DbType.Boolean
				colvarRc_Injustificada.MaxLength = 0
				colvarRc_Injustificada.AutoIncrement = False
				colvarRc_Injustificada.IsNullable = True
				colvarRc_Injustificada.IsPrimaryKey = False
				colvarRc_Injustificada.IsForeignKey = False
				colvarRc_Injustificada.IsReadOnly = False
				schema.Columns.Add(colvarRc_Injustificada)

				' Index 9. Rc_Cga has no Rss_ counterpart.
				Dim colvarRc_Cga As New TableSchema.TableColumn(schema)
				colvarRc_Cga.ColumnName = "Rc_Cga"
				colvarRc_Cga.DataType = DbType.Boolean
				colvarRc_Cga.MaxLength = 0
				colvarRc_Cga.AutoIncrement = False
				colvarRc_Cga.IsNullable = True
				colvarRc_Cga.IsPrimaryKey = False
				colvarRc_Cga.IsForeignKey = False
				colvarRc_Cga.IsReadOnly = False
				schema.Columns.Add(colvarRc_Cga)

				' Index 10, the first of the Rss_ run that mirrors the Rc_ columns at indexes 5 to
				' 8.
				Dim colvarRss_Vencimento As New TableSchema.TableColumn(schema)
				colvarRss_Vencimento.ColumnName = "Rss_Vencimento"
				colvarRss_Vencimento.DataType = DbType.Boolean
				colvarRss_Vencimento.MaxLength = 0
				colvarRss_Vencimento.AutoIncrement = False
				colvarRss_Vencimento.IsNullable = True
				colvarRss_Vencimento.IsPrimaryKey = False
				colvarRss_Vencimento.IsForeignKey = False
				colvarRss_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarRss_Vencimento)

				' Index 11, the partner of Rc_Doenca.
				Dim colvarRss_Doenca As New TableSchema.TableColumn(schema)
				colvarRss_Doenca.ColumnName = "Rss_Doenca"
				colvarRss_Doenca.DataType = DbType.Boolean
				colvarRss_Doenca.MaxLength = 0
				colvarRss_Doenca.AutoIncrement = False
				colvarRss_Doenca.IsNullable = True
				colvarRss_Doenca.IsPrimaryKey = False
				colvarRss_Doenca.IsForeignKey = False
				colvarRss_Doenca.IsReadOnly = False
				schema.Columns.Add(colvarRss_Doenca)

				' Another Int32, at index 12, mirroring Rc_ParentalidadeTipoTaxa at index 7.
				Dim colvarRss_ParentalidadeTipoTaxa As New TableSchema.TableColumn(schema)
				colvarRss_ParentalidadeTipoTaxa.ColumnName = "Rss_ParentalidadeTipoTaxa"
				colvarRss_ParentalidadeTipoTaxa.DataType = DbType.Int32
				colvarRss_ParentalidadeTipoTaxa.MaxLength = 0
				colvarRss_ParentalidadeTipoTaxa.AutoIncrement = False
				colvarRss_ParentalidadeTipoTaxa.IsNullable = True
				colvarRss_ParentalidadeTipoTaxa.IsPrimaryKey = False
				colvarRss_ParentalidadeTipoTaxa.IsForeignKey = False
				colvarRss_ParentalidadeTipoTaxa.IsReadOnly = False
				schema.Columns.Add(colvarRss_ParentalidadeTipoTaxa)

				' Index 13, the partner of Rc_Injustificada.
				Dim colvarRss_Injustificada As New TableSchema.TableColumn(schema)
				colvarRss_Injustificada.ColumnName = "Rss_Injustificada"
				colvarRss_Injustificada.DataType = DbType.Boolean
				colvarRss_Injustificada.MaxLength = 0
				colvarRss_Injustificada.AutoIncrement = False
				colvarRss_Injustificada.IsNullable = True
				colvarRss_Injustificada.IsPrimaryKey = False
				colvarRss_Injustificada.IsForeignKey = False
				colvarRss_Injustificada.IsReadOnly = False
				schema.Columns.Add(colvarRss_Injustificada)

				' Index 14. Rss_Ss has no Rc_ counterpart.
				Dim colvarRss_Ss As New TableSchema.TableColumn(schema)
				colvarRss_Ss.ColumnName = "Rss_Ss"
				colvarRss_Ss.DataType = DbType.Boolean
				colvarRss_Ss.MaxLength = 0
				colvarRss_Ss.AutoIncrement = False
				colvarRss_Ss.IsNullable = True
				colvarRss_Ss.IsPrimaryKey = False
				colvarRss_Ss.IsForeignKey = False
				colvarRss_Ss.IsReadOnly = False
				schema.Columns.Add(colvarRss_Ss)

				' The only column that is non-nullable and auto-incremented, so the database
				' supplies its value on insert. It lands at index 15 rather than at the end
				' because three more columns are added after it.
				Dim colvarPk_FaltaDescontaVencimento As New TableSchema.TableColumn(schema)
				colvarPk_FaltaDescontaVencimento.ColumnName = "PK_FaltaDescontaVencimento"
				colvarPk_FaltaDescontaVencimento.DataType = DbType.Int32
				colvarPk_FaltaDescontaVencimento.MaxLength = 0
				colvarPk_FaltaDescontaVencimento.AutoIncrement = True
				colvarPk_FaltaDescontaVencimento.IsNullable = False
				colvarPk_FaltaDescontaVencimento.IsPrimaryKey = True
				colvarPk_FaltaDescontaVencimento.IsForeignKey = False
				colvarPk_FaltaDescontaVencimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_FaltaDescontaVencimento)

				' Index 16, added after the key and paired with Rss_Adse at index 17.
				Dim colvarRc_Adse As New TableSchema.TableColumn(schema)
				colvarRc_Adse.ColumnName = "Rc_Adse"
				colvarRc_Adse.DataType = DbType.Boolean
				colvarRc_Adse.MaxLength = 0
				colvarRc_Adse.AutoIncrement = False
				colvarRc_Adse.IsNullable = True
				colvarRc_Adse.IsPrimaryKey = False
				colvarRc_Adse.IsForeignKey = False
				colvarRc_Adse.IsReadOnly = False
				schema.Columns.Add(colvarRc_Adse)

				' Index 17, which completes the Adse pair.
				Dim colvarRss_Adse As New TableSchema.TableColumn(schema)
				colvarRss_Adse.ColumnName = "Rss_Adse"
				colvarRss_Adse.DataType = DbType.Boolean
				colvarRss_Adse.MaxLength = 0
				colvarRss_Adse.AutoIncrement = False
				colvarRss_Adse.IsNullable = True
				colvarRss_Adse.IsPrimaryKey = False
				colvarRss_Adse.IsForeignKey = False
				colvarRss_Adse.IsReadOnly = False
				schema.Columns.Add(colvarRss_Adse)

				' FK_Escola is a nullable Int32 at index 18, the last column. Like FK_Falta, it is
				' not marked as a foreign key.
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

				' The provider keeps the schema under the table name FaltasDescontaVencimentos, so
				' lookups by that name through this provider return this definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FaltasDescontaVencimentos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table on each call. Reading Schema ensures the
		''' definition exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL FK_Falta reads 0, which cannot be told apart from a stored 0; check
		''' Fk_FaltaHasValue to distinguish them. The setter always stores a non-null Integer.
		''' </summary>
		<XmlAttribute("Fk_Falta")> _
		Public Property Fk_Falta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Falta, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. Setting False clears the column. Setting True writes 0 only when the
		''' column is null, so a stored 42 stays 42; call this the keep-or-fill rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If Not value Then
					SetColumnValue(Columns.Fk_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Falta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean columns read NULL as False, so three database states collapse to two: NULL and
		''' False both read False, and only True reads True.
		''' </summary>
		<XmlAttribute("Rc_SubRef")> _
		Public Property Rc_SubRef() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_SubRef)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_SubRef, value)
			End Set
		End Property

		''' <summary>
		''' Returns True for a stored False and False for NULL, a difference Rc_SubRef alone cannot
		''' show. Setting True on a NULL writes False, not True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_SubRefHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_SubRef) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_SubRef)
				If Not value Then
					SetColumnValue(Columns.Rc_SubRef, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_SubRef, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Parentalidade reads False. Assigning Nothing stores False, because VB converts
		''' Nothing to False for a Boolean parameter; clear the column through
		''' Rc_ParentalidadeHasValue instead.
		''' </summary>
		<XmlAttribute("Rc_Parentalidade")> _
		Public Property Rc_Parentalidade() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Parentalidade)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Parentalidade, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a column that already holds True leaves it True; only a NULL is
		''' replaced, and it becomes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_ParentalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Parentalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Parentalidade)
				If Not value Then
					SetColumnValue(Columns.Rc_Parentalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Parentalidade, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_SubRef reads False, like its partner Rc_SubRef.
		''' </summary>
		<XmlAttribute("Rss_SubRef")> _
		Public Property Rss_SubRef() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_SubRef)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_SubRef, value)
			End Set
		End Property

		''' <summary>
		''' Set this False to store NULL. Set it True to make sure a value exists without changing
		''' one already stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_SubRefHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_SubRef) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_SubRef)
				If Not value Then
					SetColumnValue(Columns.Rss_SubRef, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_SubRef, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Parentalidade reads False.
		''' </summary>
		<XmlAttribute("Rss_Parentalidade")> _
		Public Property Rss_Parentalidade() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Parentalidade)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Parentalidade, value)
			End Set
		End Property

		''' <summary>
		''' Follows the keep-or-fill rule: True on a NULL writes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_ParentalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Parentalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Parentalidade)
				If Not value Then
					SetColumnValue(Columns.Rss_Parentalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Parentalidade, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Vencimento reads False. Any assignment, True or False, makes the column
		''' non-null.
		''' </summary>
		<XmlAttribute("Rc_Vencimento")> _
		Public Property Rc_Vencimento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Vencimento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' On a stored True, setting this False and then True leaves False. The first step clears
		''' the column to NULL, and the second fills that NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Rc_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Vencimento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Doenca reads False.
		''' </summary>
		<XmlAttribute("Rc_Doenca")> _
		Public Property Rc_Doenca() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Doenca)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Doenca, value)
			End Set
		End Property

		''' <summary>
		''' Reports the nullness of Rc_Doenca; True on a NULL writes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_DoencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Doenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Doenca)
				If Not value Then
					SetColumnValue(Columns.Rc_Doenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Doenca, False)
				End If
			End Set
		End Property

		''' <summary>
		''' An Integer, not a Boolean: a NULL Rc_ParentalidadeTipoTaxa reads 0, so 0 and unset look
		''' the same here.
		''' </summary>
		<XmlAttribute("Rc_ParentalidadeTipoTaxa")> _
		Public Property Rc_ParentalidadeTipoTaxa() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Rc_ParentalidadeTipoTaxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Rc_ParentalidadeTipoTaxa, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL writes 0 rather than False, matching the Int32 column type. A stored 2
		''' stays 2.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_ParentalidadeTipoTaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Rc_ParentalidadeTipoTaxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Rc_ParentalidadeTipoTaxa)
				If Not value Then
					SetColumnValue(Columns.Rc_ParentalidadeTipoTaxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_ParentalidadeTipoTaxa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Injustificada reads False.
		''' </summary>
		<XmlAttribute("Rc_Injustificada")> _
		Public Property Rc_Injustificada() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Injustificada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Injustificada, value)
			End Set
		End Property

		''' <summary>
		''' Follows the keep-or-fill rule, filling a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_InjustificadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Injustificada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Injustificada)
				If Not value Then
					SetColumnValue(Columns.Rc_Injustificada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Injustificada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Cga reads False. This column has no Rss_ partner.
		''' </summary>
		<XmlAttribute("Rc_Cga")> _
		Public Property Rc_Cga() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Cga)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Cga, value)
			End Set
		End Property

		''' <summary>
		''' Set this False to store NULL in Rc_Cga.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_CgaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Cga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Cga)
				If Not value Then
					SetColumnValue(Columns.Rc_Cga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Cga, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Vencimento reads False.
		''' </summary>
		<XmlAttribute("Rss_Vencimento")> _
		Public Property Rss_Vencimento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Vencimento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True leaves an existing Rss_Vencimento untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Rss_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Vencimento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Doenca reads False.
		''' </summary>
		<XmlAttribute("Rss_Doenca")> _
		Public Property Rss_Doenca() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Doenca)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Doenca, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as Rc_DoencaHasValue for its partner column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_DoencaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Doenca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Doenca)
				If Not value Then
					SetColumnValue(Columns.Rss_Doenca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Doenca, False)
				End If
			End Set
		End Property

		''' <summary>
		''' An Integer like Rc_ParentalidadeTipoTaxa: a NULL reads 0, and assigning Nothing stores 0
		''' rather than NULL.
		''' </summary>
		<XmlAttribute("Rss_ParentalidadeTipoTaxa")> _
		Public Property Rss_ParentalidadeTipoTaxa() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Rss_ParentalidadeTipoTaxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Rss_ParentalidadeTipoTaxa, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL writes 0, and False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_ParentalidadeTipoTaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Rss_ParentalidadeTipoTaxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Rss_ParentalidadeTipoTaxa)
				If Not value Then
					SetColumnValue(Columns.Rss_ParentalidadeTipoTaxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_ParentalidadeTipoTaxa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Injustificada reads False.
		''' </summary>
		<XmlAttribute("Rss_Injustificada")> _
		Public Property Rss_Injustificada() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Injustificada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Injustificada, value)
			End Set
		End Property

		''' <summary>
		''' Follows the keep-or-fill rule, filling a NULL with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_InjustificadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Injustificada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Injustificada)
				If Not value Then
					SetColumnValue(Columns.Rss_Injustificada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Injustificada, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Ss reads False. This column has no Rc_ partner.
		''' </summary>
		<XmlAttribute("Rss_Ss")> _
		Public Property Rss_Ss() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Ss)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Ss, value)
			End Set
		End Property

		''' <summary>
		''' Set this False to store NULL in Rss_Ss.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_SsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Ss) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Ss)
				If Not value Then
					SetColumnValue(Columns.Rss_Ss, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Ss, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer, not Nullable, because the key column is declared non-nullable.
		''' There is no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_FaltaDescontaVencimento")> _
		Public Property Pk_FaltaDescontaVencimento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FaltaDescontaVencimento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FaltaDescontaVencimento, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Rc_Adse reads False.
		''' </summary>
		<XmlAttribute("Rc_Adse")> _
		Public Property Rc_Adse() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Adse)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rc_Adse, value)
			End Set
		End Property

		''' <summary>
		''' Applies the keep-or-fill rule to Rc_Adse.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rc_AdseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Adse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rc_Adse)
				If Not value Then
					SetColumnValue(Columns.Rc_Adse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rc_Adse, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Rss_Adse reads False.
		''' </summary>
		<XmlAttribute("Rss_Adse")> _
		Public Property Rss_Adse() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Adse)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Rss_Adse, value)
			End Set
		End Property

		''' <summary>
		''' Applies the keep-or-fill rule to Rss_Adse.
		''' </summary>
		<XmlIgnore()> _
		Public Property Rss_AdseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Adse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Rss_Adse)
				If Not value Then
					SetColumnValue(Columns.Rss_Adse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Rss_Adse, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_Escola reads 0, so 0 cannot signal an unset value; use Fk_EscolaHasValue for
		''' that.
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
		''' Setting True on a NULL writes 0, while a stored 15 stays 15.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks up by position. Index 0 is FK_Falta only because GetTableSchema adds it first, so
		''' changing the Add order would make each accessor here return a different column.
		''' </summary>
		Public Shared ReadOnly Property Fk_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is Rc_SubRef, the first Boolean added.
		''' </summary>
		Public Shared ReadOnly Property Rc_SubRefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Rc_ParentalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is Rss_SubRef, two places after its partner.
		''' </summary>
		Public Shared ReadOnly Property Rss_SubRefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Rss_ParentalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Rc_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Rc_DoencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the Int32 Rc_ParentalidadeTipoTaxa.
		''' </summary>
		Public Shared ReadOnly Property Rc_ParentalidadeTipoTaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Rc_InjustificadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Rc_CgaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Rss_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Rss_DoencaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the Int32 Rss_ParentalidadeTipoTaxa.
		''' </summary>
		Public Shared ReadOnly Property Rss_ParentalidadeTipoTaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Rss_InjustificadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is the last column added before the key.
		''' </summary>
		Public Shared ReadOnly Property Rss_SsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the key. It is not the last index, because Rc_Adse, Rss_Adse and FK_Escola
		''' are added after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_FaltaDescontaVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is the first of the three columns added after the key.
		''' </summary>
		Public Shared ReadOnly Property Rc_AdseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Rss_AdseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is the last column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The field x is present because a VB Structure must declare at least one instance member.
		''' The shared strings are the database column names used by the property getters and
		''' setters.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Holds the database spelling FK_Falta, while the property and its XML attribute use
			''' Fk_Falta.
			''' </summary>
			Public Shared Fk_Falta As String = "FK_Falta"
			Public Shared Rc_SubRef As String = "Rc_SubRef"
			Public Shared Rc_Parentalidade As String = "Rc_Parentalidade"
			Public Shared Rss_SubRef As String = "Rss_SubRef"
			Public Shared Rss_Parentalidade As String = "Rss_Parentalidade"
			Public Shared Rc_Vencimento As String = "Rc_Vencimento"
			Public Shared Rc_Doenca As String = "Rc_Doenca"
			Public Shared Rc_ParentalidadeTipoTaxa As String = "Rc_ParentalidadeTipoTaxa"
			Public Shared Rc_Injustificada As String = "Rc_Injustificada"
			Public Shared Rc_Cga As String = "Rc_Cga"
			Public Shared Rss_Vencimento As String = "Rss_Vencimento"
			Public Shared Rss_Doenca As String = "Rss_Doenca"
			Public Shared Rss_ParentalidadeTipoTaxa As String = "Rss_ParentalidadeTipoTaxa"
			Public Shared Rss_Injustificada As String = "Rss_Injustificada"
			Public Shared Rss_Ss As String = "Rss_Ss"
			''' <summary>
			''' Holds the database spelling PK_FaltaDescontaVencimento, while the property uses Pk_.
			''' </summary>
			Public Shared Pk_FaltaDescontaVencimento As String = "PK_FaltaDescontaVencimento"
			Public Shared Rc_Adse As String = "Rc_Adse"
			Public Shared Rss_Adse As String = "Rss_Adse"
			''' <summary>
			''' Holds the database spelling FK_Escola, while the property uses Fk_Escola.
			''' </summary>
			Public Shared Fk_Escola As String = "FK_Escola"
		End Structure
#End Region
	End Class
End Namespace
