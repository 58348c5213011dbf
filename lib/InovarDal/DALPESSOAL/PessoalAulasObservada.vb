Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalAulasObservadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalAulasObservada
		Inherits ActiveRecord(Of PessoalAulasObservada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. SetSQLProps makes sure the shared schema exists before
		''' SetDefaults applies the column defaults. MarkNew then flags the instance as new, so that
		''' saving it inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills the columns from the database
		''' defaults. When it is False, no defaults are applied at all. InitSetDefaults is not
		''' called on either branch. MarkNew still flags the object for insertion.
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
		''' Runs the same setup as the parameterless constructor, then loads the row whose primary
		''' key (PK_PessoalAulasObservada) equals keyID. MarkNew is not called here, so the record's
		''' new or loaded state comes from what LoadByKey does.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a record by matching columnName against columnValue instead of by key. columnName
		''' should be one of the strings in the Columns structure so it matches a column added in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the column metadata is registered before any
		''' GetColumnValue or SetColumnValue call needs it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so shared code such as CreateQuery or the typed column
		''' properties works even before any instance has been constructed.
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
		''' Builds the table metadata only when IsSchemaInitialized is False, so repeated calls from
		''' constructors and accessors do no extra work. The order of the Columns.Add calls sets the
		''' positional indexes that the typed column properties rely on: FK_Pessoal is 0 and
		''' OutrasObservacoes is 11.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProviderPessoal" must match a configured SubSonic
				' provider. The same name is used when the schema is registered at the end of this
				' method, so changing it in one place but not the other would split the
				' registration.
				Dim schema As New TableSchema.Table("PessoalAulasObservadas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Pessoal is a nullable Int32. It is marked IsForeignKey False, so no relation
				' metadata is attached even though the name points to another table.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarDataObservacao As New TableSchema.TableColumn(schema)
				colvarDataObservacao.ColumnName = "DataObservacao"
				colvarDataObservacao.DataType = DbType.DateTime
				colvarDataObservacao.MaxLength = 0
				colvarDataObservacao.AutoIncrement = False
				colvarDataObservacao.IsNullable = True
				colvarDataObservacao.IsPrimaryKey = False
				colvarDataObservacao.IsForeignKey = False
				colvarDataObservacao.IsReadOnly = False
				schema.Columns.Add(colvarDataObservacao)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' The only primary key, and the only auto-increment column. The database assigns
				' its value on insert, and it is the one column declared not nullable. It is added
				' fourth, so its typed accessor reads index 3.
				Dim colvarPk_PessoalAulasObservada As New TableSchema.TableColumn(schema)
				colvarPk_PessoalAulasObservada.ColumnName = "PK_PessoalAulasObservada"
				colvarPk_PessoalAulasObservada.DataType = DbType.Int32
				colvarPk_PessoalAulasObservada.MaxLength = 0
				colvarPk_PessoalAulasObservada.AutoIncrement = True
				colvarPk_PessoalAulasObservada.IsNullable = False
				colvarPk_PessoalAulasObservada.IsPrimaryKey = True
				colvarPk_PessoalAulasObservada.IsForeignKey = False
				colvarPk_PessoalAulasObservada.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalAulasObservada)

				' A nullable Boolean. Its property maps a database null to False, and
				' DispensadoObservacaoHasValue tells the two apart.
				Dim colvarDispensadoObservacao As New TableSchema.TableColumn(schema)
				colvarDispensadoObservacao.ColumnName = "DispensadoObservacao"
				colvarDispensadoObservacao.DataType = DbType.Boolean
				colvarDispensadoObservacao.MaxLength = 0
				colvarDispensadoObservacao.AutoIncrement = False
				colvarDispensadoObservacao.IsNullable = True
				colvarDispensadoObservacao.IsPrimaryKey = False
				colvarDispensadoObservacao.IsForeignKey = False
				colvarDispensadoObservacao.IsReadOnly = False
				schema.Columns.Add(colvarDispensadoObservacao)

				Dim colvarDataDaDispensa As New TableSchema.TableColumn(schema)
				colvarDataDaDispensa.ColumnName = "DataDaDispensa"
				colvarDataDaDispensa.DataType = DbType.DateTime
				colvarDataDaDispensa.MaxLength = 0
				colvarDataDaDispensa.AutoIncrement = False
				colvarDataDaDispensa.IsNullable = True
				colvarDataDaDispensa.IsPrimaryKey = False
				colvarDataDaDispensa.IsForeignKey = False
				colvarDataDaDispensa.IsReadOnly = False
				schema.Columns.Add(colvarDataDaDispensa)

				' DeletedBy, CreatedBy and OutrasObservacoes are strings with MaxLength 0. All the
				' other columns here, which are not strings, also carry MaxLength 0.
				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' EscalaoObservacao and MobilizaEscalaoObservacao are nullable Int32 columns. Like
				' FK_Pessoal, each has a HasValue companion property because 0 is returned for
				' null.
				Dim colvarEscalaoObservacao As New TableSchema.TableColumn(schema)
				colvarEscalaoObservacao.ColumnName = "EscalaoObservacao"
				colvarEscalaoObservacao.DataType = DbType.Int32
				colvarEscalaoObservacao.MaxLength = 0
				colvarEscalaoObservacao.AutoIncrement = False
				colvarEscalaoObservacao.IsNullable = True
				colvarEscalaoObservacao.IsPrimaryKey = False
				colvarEscalaoObservacao.IsForeignKey = False
				colvarEscalaoObservacao.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoObservacao)

				Dim colvarMobilizaEscalaoObservacao As New TableSchema.TableColumn(schema)
				colvarMobilizaEscalaoObservacao.ColumnName = "MobilizaEscalaoObservacao"
				colvarMobilizaEscalaoObservacao.DataType = DbType.Int32
				colvarMobilizaEscalaoObservacao.MaxLength = 0
				colvarMobilizaEscalaoObservacao.AutoIncrement = False
				colvarMobilizaEscalaoObservacao.IsNullable = True
				colvarMobilizaEscalaoObservacao.IsPrimaryKey = False
				colvarMobilizaEscalaoObservacao.IsForeignKey = False
				colvarMobilizaEscalaoObservacao.IsReadOnly = False
				schema.Columns.Add(colvarMobilizaEscalaoObservacao)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarOutrasObservacoes As New TableSchema.TableColumn(schema)
				colvarOutrasObservacoes.ColumnName = "OutrasObservacoes"
				colvarOutrasObservacoes.DataType = DbType.String
				colvarOutrasObservacoes.MaxLength = 0
				colvarOutrasObservacoes.AutoIncrement = False
				colvarOutrasObservacoes.IsNullable = True
				colvarOutrasObservacoes.IsPrimaryKey = False
				colvarOutrasObservacoes.IsForeignKey = False
				colvarOutrasObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarOutrasObservacoes)

				' BaseSchema is set before the provider registration below. Schema returns
				' BaseSchema, so later calls see the finished table, and the provider can resolve
				' the table by name for queries built elsewhere.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalAulasObservadas", schema)
			End If
		End Sub

		''' <summary>
		''' Passing the Schema property, not BaseSchema, guarantees the table metadata is built
		''' before the Query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter maps a database null to 0, so a returned 0 cannot tell null apart from a
		''' stored zero. Read Fk_PessoalHasValue for that. The setter always writes a non-null
		''' Integer.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Setting this to False writes Nothing to the column. Setting it to True writes 0 only
		''' when the column is currently null, so an existing value is kept. For example, a stored
		''' 42 stays 42 after assigning True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date comes back as the fixed sentinel DateTime built in the getter, not as
		''' DateTime.MinValue. Callers comparing against MinValue will not detect the missing value.
		''' DataObservacaoHasValue is the reliable test.
		''' </summary>
		<XmlAttribute("DataObservacao")> _
		Public Property DataObservacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataObservacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataObservacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the same sentinel date the getter returns for null.
		''' After that, the column is no longer null in the database even though the visible value
		''' looks unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataObservacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataObservacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataObservacao)
				If Not value Then
					SetColumnValue(Columns.DataObservacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataObservacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-sentinel mapping as DataObservacao. The sentinel is returned
		''' whenever DeletedOn is null in the row.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Clearing with False writes Nothing. Setting True on a null column stores the sentinel
		''' date, so DeletedOnHasValue reads True afterwards.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no null handling, unlike the other numeric columns. The
		''' schema declares this column not nullable. Because the column is auto-increment, its
		''' value for an inserted row comes from the database.
		''' </summary>
		<XmlAttribute("Pk_PessoalAulasObservada")> _
		Public Property Pk_PessoalAulasObservada() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalAulasObservada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalAulasObservada, value)
			End Set
		End Property

		''' <summary>
		''' The getter returns False for null, so an unset flag and an explicit False look the same
		''' here.
		''' </summary>
		<XmlAttribute("DispensadoObservacao")> _
		Public Property DispensadoObservacao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DispensadoObservacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DispensadoObservacao, value)
			End Set
		End Property

		''' <summary>
		''' Assigning True on a null column stores False. For example, a null flag becomes a stored
		''' False, and DispensadoObservacao still reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property DispensadoObservacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DispensadoObservacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DispensadoObservacao)
				If Not value Then
					SetColumnValue(Columns.DispensadoObservacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DispensadoObservacao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null maps to the same sentinel DateTime used by the other date columns.
		''' </summary>
		<XmlAttribute("DataDaDispensa")> _
		Public Property DataDaDispensa() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDaDispensa)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDaDispensa, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as the other HasValue setters. False clears the column, and True
		''' fills a null column with the sentinel date while leaving an existing date untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDaDispensaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDaDispensa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDaDispensa)
				If Not value Then
					SetColumnValue(Columns.DataDaDispensa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDaDispensa, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A string column with no HasValue companion. The getter returns whatever GetColumnValue
		''' yields for the column, with no substitution for null.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0. EscalaoObservacaoHasValue separates a stored zero from a
		''' missing value.
		''' </summary>
		<XmlAttribute("EscalaoObservacao")> _
		Public Property EscalaoObservacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoObservacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscalaoObservacao, value)
			End Set
		End Property

		''' <summary>
		''' Assigning True to a null column stores 0. Assigning False stores Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscalaoObservacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoObservacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoObservacao)
				If Not value Then
					SetColumnValue(Columns.EscalaoObservacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscalaoObservacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same 0-for-null mapping as EscalaoObservacao.
		''' </summary>
		<XmlAttribute("MobilizaEscalaoObservacao")> _
		Public Property MobilizaEscalaoObservacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalaoObservacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MobilizaEscalaoObservacao, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True stores 0 only when the column was null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MobilizaEscalaoObservacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalaoObservacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MobilizaEscalaoObservacao)
				If Not value Then
					SetColumnValue(Columns.MobilizaEscalaoObservacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MobilizaEscalaoObservacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passes the string straight through in both directions, with no default applied by this
		''' class.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' Null maps to the sentinel DateTime, so a record that never received a CreatedOn value
		''' still returns a date.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores the sentinel date. Setting False clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The free-text column is passed through unchanged. A null read stays Nothing.
		''' </summary>
		<XmlAttribute("OutrasObservacoes")> _
		Public Property OutrasObservacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.OutrasObservacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.OutrasObservacoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column is fetched by position, not by name, so these indexes depend on the
		''' order of the Columns.Add calls. Reordering those calls would silently return the wrong
		''' column. For example, Columns(0) is FK_Pessoal only because it is added first.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataObservacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the primary key because it is the fourth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalAulasObservadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DispensadoObservacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataDaDispensaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoObservacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MobilizaEscalaoObservacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column added, so the collection must hold all twelve columns for
		''' this lookup to succeed.
		''' </summary>
		Public Shared ReadOnly Property OutrasObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings passed to GetColumnValue and SetColumnValue. Each string
		''' must equal the ColumnName given in GetTableSchema, or the lookups will not find the
		''' column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field
			''' exists only to satisfy that requirement, and the structure is used purely for its
			''' Shared members.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The stored text is "FK_Pessoal", matching the schema's ColumnName, while the member
			''' and property are spelled Fk_Pessoal. The same casing difference applies to
			''' PK_PessoalAulasObservada.
			''' </summary>
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared DataObservacao As String = "DataObservacao"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Pk_PessoalAulasObservada As String = "PK_PessoalAulasObservada"
			Public Shared DispensadoObservacao As String = "DispensadoObservacao"
			Public Shared DataDaDispensa As String = "DataDaDispensa"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared EscalaoObservacao As String = "EscalaoObservacao"
			Public Shared MobilizaEscalaoObservacao As String = "MobilizaEscalaoObservacao"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			''' <summary>
			''' These are Shared fields, not constants, so assigning a different string at runtime
			''' would change the name every property uses for that column.
			''' </summary>
			Public Shared OutrasObservacoes As String = "OutrasObservacoes"
		End Structure
#End Region
	End Class
End Namespace
