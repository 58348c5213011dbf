Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatricModuloHistorico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatricModuloHistorico
		Inherits ActiveRecord(Of LinhaMatricModuloHistorico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New empty record. SetSQLProps must run before SetDefaults and MarkNew so that the
		''' fifteen column definitions exist. MarkNew makes the first save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied, not even those from
		''' SetDefaults, which this constructor never calls. When it is True, ForceDefaults is used
		''' instead.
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
		''' Loads an existing row by key without marking it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads using a database column name and value. Names from the Columns structure, such as
		''' Columns.Fk_LinhaMatriculaModulo, match the schema exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook that every constructor calls first. It only builds the schema while
		''' IsSchemaInitialized is false.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first use, so CreateQuery and the typed-column accessors
				' work from shared code.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Defines the fifteen columns in a fixed order, stores them in BaseSchema and registers
		''' them with the "SubSonicProvider" provider under the table name. The typed-column
		''' accessors use indices 0 to 14 that follow this exact order, so a column inserted in the
		''' middle shifts every later accessor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_LinhaMatricModuloHistorico", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LinhaMatricModuloHistorico As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatricModuloHistorico.ColumnName = "PK_LinhaMatricModuloHistorico"
				colvarPk_LinhaMatricModuloHistorico.DataType = DbType.Int32
				colvarPk_LinhaMatricModuloHistorico.MaxLength = 0
				' The key is generated on insert and is the only non-nullable column. Every other
				' column below accepts NULL.
				colvarPk_LinhaMatricModuloHistorico.AutoIncrement = True
				colvarPk_LinhaMatricModuloHistorico.IsNullable = False
				colvarPk_LinhaMatricModuloHistorico.IsPrimaryKey = True
				colvarPk_LinhaMatricModuloHistorico.IsForeignKey = False
				colvarPk_LinhaMatricModuloHistorico.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatricModuloHistorico)

				Dim colvarFk_LinhaMatriculaModulo As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaModulo.ColumnName = "FK_LinhaMatriculaModulo"
				colvarFk_LinhaMatriculaModulo.DataType = DbType.Int32
				colvarFk_LinhaMatriculaModulo.MaxLength = 0
				colvarFk_LinhaMatriculaModulo.AutoIncrement = False
				colvarFk_LinhaMatriculaModulo.IsNullable = True
				colvarFk_LinhaMatriculaModulo.IsPrimaryKey = False
				' Unlike the key columns in the licence tables, this one is not marked as a
				' foreign key and has no ForeignKeyTableName, so the schema records no reference
				' target for it.
				colvarFk_LinhaMatriculaModulo.IsForeignKey = False
				colvarFk_LinhaMatriculaModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaModulo)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				' Mapped as DbType.Double, which is read back through Nullable(Of Double) in the
				' Nota property.
				colvarNota.DataType = DbType.Double
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarDataNota As New TableSchema.TableColumn(schema)
				colvarDataNota.ColumnName = "DataNota"
				colvarDataNota.DataType = DbType.DateTime
				colvarDataNota.MaxLength = 0
				colvarDataNota.AutoIncrement = False
				colvarDataNota.IsNullable = True
				colvarDataNota.IsPrimaryKey = False
				colvarDataNota.IsForeignKey = False
				colvarDataNota.IsReadOnly = False
				schema.Columns.Add(colvarDataNota)

				Dim colvarNotaTipoProposta As New TableSchema.TableColumn(schema)
				colvarNotaTipoProposta.ColumnName = "NotaTipoProposta"
				' NotaTipoProposta, CriteriosDeAvaliacao and EpocaRecuperacao are nullable
				' booleans, so each has three states: True, False and NULL.
				colvarNotaTipoProposta.DataType = DbType.Boolean
				colvarNotaTipoProposta.MaxLength = 0
				colvarNotaTipoProposta.AutoIncrement = False
				colvarNotaTipoProposta.IsNullable = True
				colvarNotaTipoProposta.IsPrimaryKey = False
				colvarNotaTipoProposta.IsForeignKey = False
				colvarNotaTipoProposta.IsReadOnly = False
				schema.Columns.Add(colvarNotaTipoProposta)

				Dim colvarCriteriosDeAvaliacao As New TableSchema.TableColumn(schema)
				colvarCriteriosDeAvaliacao.ColumnName = "CriteriosDeAvaliacao"
				colvarCriteriosDeAvaliacao.DataType = DbType.Boolean
				colvarCriteriosDeAvaliacao.MaxLength = 0
				colvarCriteriosDeAvaliacao.AutoIncrement = False
				colvarCriteriosDeAvaliacao.IsNullable = True
				colvarCriteriosDeAvaliacao.IsPrimaryKey = False
				colvarCriteriosDeAvaliacao.IsForeignKey = False
				colvarCriteriosDeAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarCriteriosDeAvaliacao)

				Dim colvarEpocaRecuperacao As New TableSchema.TableColumn(schema)
				colvarEpocaRecuperacao.ColumnName = "EpocaRecuperacao"
				colvarEpocaRecuperacao.DataType = DbType.Boolean
				colvarEpocaRecuperacao.MaxLength = 0
				colvarEpocaRecuperacao.AutoIncrement = False
				colvarEpocaRecuperacao.IsNullable = True
				colvarEpocaRecuperacao.IsPrimaryKey = False
				colvarEpocaRecuperacao.IsForeignKey = False
				colvarEpocaRecuperacao.IsReadOnly = False
				schema.Columns.Add(colvarEpocaRecuperacao)

				Dim colvarFk_DocenteLancouNota As New TableSchema.TableColumn(schema)
				colvarFk_DocenteLancouNota.ColumnName = "FK_DocenteLancouNota"
				colvarFk_DocenteLancouNota.DataType = DbType.Int32
				colvarFk_DocenteLancouNota.MaxLength = 0
				colvarFk_DocenteLancouNota.AutoIncrement = False
				colvarFk_DocenteLancouNota.IsNullable = True
				colvarFk_DocenteLancouNota.IsPrimaryKey = False
				colvarFk_DocenteLancouNota.IsForeignKey = False
				' FK_DocenteLancouNota is also not flagged as a foreign key in this schema.
				colvarFk_DocenteLancouNota.IsReadOnly = False
				schema.Columns.Add(colvarFk_DocenteLancouNota)

				Dim colvarNotaObs As New TableSchema.TableColumn(schema)
				colvarNotaObs.ColumnName = "NotaObs"
				colvarNotaObs.DataType = DbType.String
				' MaxLength 0 here, while CreatedBy, ModifiedBy and DeletedBy below declare 250.
				colvarNotaObs.MaxLength = 0
				colvarNotaObs.AutoIncrement = False
				colvarNotaObs.IsNullable = True
				colvarNotaObs.IsPrimaryKey = False
				colvarNotaObs.IsForeignKey = False
				colvarNotaObs.IsReadOnly = False
				schema.Columns.Add(colvarNotaObs)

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

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				' The schema limits this column to 250 characters. The CreatedBy property setter
				' does not check the length itself.
				colvarCreatedBy.MaxLength = 250
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 250
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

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

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 250
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' The schema is assigned to BaseSchema before being registered, so later calls
				' find IsSchemaInitialized true and skip the rebuild.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_LinhaMatricModuloHistorico", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Going through Schema ensures the table definition exists before the query is built.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LinhaMatricModuloHistorico")> _
		Public Property Pk_LinhaMatricModuloHistorico() As Integer
			Get
				' The key is read as a plain Integer with no nullable wrapper, matching its
				' non-nullable definition.
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatricModuloHistorico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatricModuloHistorico, value)
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaModulo")> _
		Public Property Fk_LinhaMatriculaModulo() As Integer
			Get
				' NULL maps to 0. The paired Fk_LinhaMatriculaModuloHasValue property is the only
				' way to tell NULL from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores 0 only if the column is NULL, so an existing link
				' such as 35 survives setting True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As Double
			Get
				' A NULL Nota reads as 0, so 0 cannot be told apart from an absent value without
				' NotaHasValue.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nota)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Nota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, starting from NULL, setting True writes 0, after which NotaHasValue
				' is True and Nota is 0. Setting True again changes nothing.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Nota)
				If Not value Then
					SetColumnValue(Columns.Nota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataNota")> _
		Public Property DataNota() As DateTime
			Get
				' NULL dates read as 1 January 1900. A row that genuinely holds that date looks
				' identical, so use DataNotaHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column writes the same 1 January 1900 value that the getter
				' returns for NULL. False writes NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If Not value Then
					SetColumnValue(Columns.DataNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NotaTipoProposta")> _
		Public Property NotaTipoProposta() As Boolean
			Get
				' NULL is reported as False, so False and NULL look the same through this
				' property.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaTipoProposta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaTipoProposta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaTipoPropostaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaTipoProposta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The same tri-state pattern as the other flags. False stores NULL, and True
				' stores False only when the column is NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaTipoProposta)
				If Not value Then
					SetColumnValue(Columns.NotaTipoProposta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaTipoProposta, False)
				End If
			End Set
		End Property

		<XmlAttribute("CriteriosDeAvaliacao")> _
		Public Property CriteriosDeAvaliacao() As Boolean
			Get
				' NULL reads as False. Use CriteriosDeAvaliacaoHasValue to tell the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CriteriosDeAvaliacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CriteriosDeAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CriteriosDeAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CriteriosDeAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on an existing True or False value leaves that value as it is.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CriteriosDeAvaliacao)
				If Not value Then
					SetColumnValue(Columns.CriteriosDeAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CriteriosDeAvaliacao, False)
				End If
			End Set
		End Property

		<XmlAttribute("EpocaRecuperacao")> _
		Public Property EpocaRecuperacao() As Boolean
			Get
				' NULL reads as False, the same as the other two flag columns.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EpocaRecuperacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EpocaRecuperacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EpocaRecuperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EpocaRecuperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing writes NULL. Setting True on NULL writes False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EpocaRecuperacao)
				If Not value Then
					SetColumnValue(Columns.EpocaRecuperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EpocaRecuperacao, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DocenteLancouNota")> _
		Public Property Fk_DocenteLancouNota() As Integer
			Get
				' NULL maps to 0, which a caller could otherwise mistake for a real key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteLancouNota)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DocenteLancouNota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DocenteLancouNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteLancouNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on NULL writes 0. Setting True on an existing value such as 4 keeps
				' 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteLancouNota)
				If Not value Then
					SetColumnValue(Columns.Fk_DocenteLancouNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DocenteLancouNota, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaObs")> _
		Public Property NotaObs() As String
			Get
				' String columns get no substitute value on read, unlike the numeric, boolean and
				' date properties of this class.
				Return GetColumnValue(Of String)(Columns.NotaObs)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaObs, value)
			End Set
		End Property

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

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL CreatedOn stores 1 January 1900. Setting False clears it
				' to NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				' This setter passes the value through unchanged. The column is declared with a
				' maximum length of 250 in the schema.
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' NULL reads as 1 January 1900. ModifiedOnHasValue reports whether a real value is
				' stored.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The same rule as the other date flags: True fills only a NULL column, with 1
				' January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				' Limited to 250 characters in the schema, with no length check here.
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' NULL reads as 1 January 1900. DeletedOnHasValue distinguishes a missing date
				' from a stored one.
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

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears DeletedOn to NULL. True on NULL writes 1 January 1900 and leaves
				' any existing date untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				' The last column, index 14, declared with a maximum length of 250.
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_LinhaMatricModuloHistoricoColumn() As TableSchema.TableColumn
			Get
				' Each accessor below returns the column at a fixed index, so it stays correct
				' only while GetTableSchema adds columns in the same order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
			Get
				' Index 3 is DataNota, the fourth column added.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NotaTipoPropostaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CriteriosDeAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EpocaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DocenteLancouNotaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is FK_DocenteLancouNota, the eighth column added.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NotaObsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				' Index 14 is the final column, DeletedBy, as the fifteenth Add in GetTableSchema.
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure needs an instance member. The shared
			''' fields hold the exact database column names used by the properties.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaMatricModuloHistorico As String = "PK_LinhaMatricModuloHistorico"
			Public Shared Fk_LinhaMatriculaModulo As String = "FK_LinhaMatriculaModulo"
			Public Shared Nota As String = "Nota"
			Public Shared DataNota As String = "DataNota"
			Public Shared NotaTipoProposta As String = "NotaTipoProposta"
			Public Shared CriteriosDeAvaliacao As String = "CriteriosDeAvaliacao"
			Public Shared EpocaRecuperacao As String = "EpocaRecuperacao"
			Public Shared Fk_DocenteLancouNota As String = "FK_DocenteLancouNota"
			Public Shared NotaObs As String = "NotaObs"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
