Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MotivoJustificacaoFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MotivoJustificacaoFaltum
		Inherits ActiveRecord(Of MotivoJustificacaoFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an empty record ready for insertion. The schema is built first so the defaults
		''' applied by SetDefaults have columns to act on. MarkNew comes last so that a later save
		''' is treated as an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults replaces the SetDefaults call that the
		''' other constructors make. When it is False, neither default step runs, so every column
		''' starts unset before MarkNew.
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
		''' Loads the existing row whose PK_MotivoJustificacaoFalta equals keyID. Defaults are
		''' applied before the load, so any column the load fills overwrites its default. MarkNew is
		''' not called, so this record is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column. columnName is a database column name such as
		''' Columns.Motivo, and columnValue is the value that column must equal.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property route through here, so the table definition
		''' exists before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. This lets shared members such
		''' as CreateQuery and the typed column properties work before any instance has been
		''' created.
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
			' The IsSchemaInitialized guard means the column list is built and registered with the
			' provider only once, even though every constructor calls in here.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderIdentificacao. The same
				' name is used below when the schema is registered, so the two strings must stay
				' in step.
				Dim schema As New TableSchema.Table("D_MotivoJustificacaoFalta", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MotivoJustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarPk_MotivoJustificacaoFalta.ColumnName = "PK_MotivoJustificacaoFalta"
				colvarPk_MotivoJustificacaoFalta.DataType = DbType.Int32
				colvarPk_MotivoJustificacaoFalta.MaxLength = 0
				' The key is auto-incremented and not nullable: the database assigns it on insert,
				' so a new record normally leaves Pk_MotivoJustificacaoFalta untouched.
				colvarPk_MotivoJustificacaoFalta.AutoIncrement = True
				colvarPk_MotivoJustificacaoFalta.IsNullable = False
				colvarPk_MotivoJustificacaoFalta.IsPrimaryKey = True
				colvarPk_MotivoJustificacaoFalta.IsForeignKey = False
				colvarPk_MotivoJustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_MotivoJustificacaoFalta)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				Dim colvarGalmelio As New TableSchema.TableColumn(schema)
				colvarGalmelio.ColumnName = "Galmelio"
				colvarGalmelio.DataType = DbType.Boolean
				colvarGalmelio.MaxLength = 0
				colvarGalmelio.AutoIncrement = False
				colvarGalmelio.IsNullable = True
				colvarGalmelio.IsPrimaryKey = False
				colvarGalmelio.IsForeignKey = False
				colvarGalmelio.IsReadOnly = False
				schema.Columns.Add(colvarGalmelio)

				Dim colvarMotivo As New TableSchema.TableColumn(schema)
				colvarMotivo.ColumnName = "Motivo"
				colvarMotivo.DataType = DbType.String
				colvarMotivo.MaxLength = 0
				colvarMotivo.AutoIncrement = False
				colvarMotivo.IsNullable = True
				colvarMotivo.IsPrimaryKey = False
				colvarMotivo.IsForeignKey = False
				colvarMotivo.IsReadOnly = False
				schema.Columns.Add(colvarMotivo)

				' The order of the Add calls above is significant, because the Typed Columns
				' properties read Schema.Columns by position 0 to 3 in exactly this order.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_MotivoJustificacaoFalta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MotivoJustificacaoFalta")> _
		Public Property Pk_MotivoJustificacaoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MotivoJustificacaoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MotivoJustificacaoFalta, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A NULL Activo reads as False, so this getter alone cannot tell NULL apart from a
				' stored False. ActivoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True on a NULL column stores
				' False. Setting True when a value is already present changes nothing. Example:
				' Activo is NULL and ActivoHasValue is set to True; Activo then reads False and is
				' stored as False rather than NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Galmelio follows the same NULL-to-False reading as Activo. GalmelioHasValue below is the
		''' only way to detect a NULL.
		''' </summary>
		<XmlAttribute("Galmelio")> _
		Public Property Galmelio() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Galmelio)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Galmelio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GalmelioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Galmelio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Galmelio)
				If Not value Then
					SetColumnValue(Columns.Galmelio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Galmelio, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Motivo is returned exactly as stored, so a NULL column reads as Nothing rather than as
		''' an empty string.
		''' </summary>
		<XmlAttribute("Motivo")> _
		Public Property Motivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Motivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Motivo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position. Reordering the Add calls
		''' in GetTableSchema would silently map these properties to the wrong columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_MotivoJustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property GalmelioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The string fields hold the database column names used by every GetColumnValue and
		''' SetColumnValue call, so they must match the ColumnName values set in GetTableSchema. x
		''' exists because a Visual Basic structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MotivoJustificacaoFalta As String = "PK_MotivoJustificacaoFalta"
			Public Shared Activo As String = "Activo"
			Public Shared Galmelio As String = "Galmelio"
			Public Shared Motivo As String = "Motivo"
		End Structure
#End Region
	End Class
End Namespace
