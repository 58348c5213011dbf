Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MediaAnoComponenteProfij table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MediaAnoComponenteProfij
		Inherits ActiveRecord(Of MediaAnoComponenteProfij)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is ensured first, SetDefaults then runs
		''' through InitSetDefaults, and MarkNew flags the object so that a later save inserts a row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. When useDatabaseDefaults is True,
		''' ForceDefaults runs instead; when it is False, no defaults step runs at all before
		''' MarkNew.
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
		''' Loads an existing row by its PK_MediaAnoComponenteProfij value through LoadByKey. Unlike
		''' the blank-record constructors, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass one of the Columns strings so the name matches the
		''' schema: for example, Columns.Fk_AnoEscolar holds the database name "FK_AnoEscolar".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table schema exists before LoadByKey,
		''' LoadByParam or the defaults steps run.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared callers such as CreateQuery and the typed column properties can run before any
		''' instance exists, so the schema is built here on first use.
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
		''' The body runs only while IsSchemaInitialized is False, so repeated construction reuses
		''' one schema. The order of the Columns.Add calls below fixes the indices 0 to 5 that the
		''' typed column properties read, so reordering them shifts every index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name passed here must match the one used to register the schema at
				' the end of this method.
				Dim schema As New TableSchema.Table("M_MediaAnoComponenteProfij", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MediaAnoComponenteProfij As New TableSchema.TableColumn(schema)
				colvarPk_MediaAnoComponenteProfij.ColumnName = "PK_MediaAnoComponenteProfij"
				colvarPk_MediaAnoComponenteProfij.DataType = DbType.Int32
				colvarPk_MediaAnoComponenteProfij.MaxLength = 0
				' The key is the only column flagged AutoIncrement and the only non-nullable
				' column in this table.
				colvarPk_MediaAnoComponenteProfij.AutoIncrement = True
				colvarPk_MediaAnoComponenteProfij.IsNullable = False
				colvarPk_MediaAnoComponenteProfij.IsPrimaryKey = True
				colvarPk_MediaAnoComponenteProfij.IsForeignKey = False
				colvarPk_MediaAnoComponenteProfij.IsReadOnly = False
				schema.Columns.Add(colvarPk_MediaAnoComponenteProfij)

				Dim colvarCientifica As New TableSchema.TableColumn(schema)
				colvarCientifica.ColumnName = "Cientifica"
				colvarCientifica.DataType = DbType.String
				colvarCientifica.MaxLength = 0
				colvarCientifica.AutoIncrement = False
				colvarCientifica.IsNullable = True
				colvarCientifica.IsPrimaryKey = False
				colvarCientifica.IsForeignKey = False
				colvarCientifica.IsReadOnly = False
				schema.Columns.Add(colvarCientifica)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = False
				colvarFk_AnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoEscolar)

				Dim colvarFk_HabilitacoesProfij As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesProfij.ColumnName = "FK_HabilitacoesProfij"
				colvarFk_HabilitacoesProfij.DataType = DbType.Int32
				colvarFk_HabilitacoesProfij.MaxLength = 0
				colvarFk_HabilitacoesProfij.AutoIncrement = False
				colvarFk_HabilitacoesProfij.IsNullable = True
				colvarFk_HabilitacoesProfij.IsPrimaryKey = False
				colvarFk_HabilitacoesProfij.IsForeignKey = False
				colvarFk_HabilitacoesProfij.IsReadOnly = False
				schema.Columns.Add(colvarFk_HabilitacoesProfij)

				Dim colvarPratica As New TableSchema.TableColumn(schema)
				colvarPratica.ColumnName = "Pratica"
				colvarPratica.DataType = DbType.String
				colvarPratica.MaxLength = 0
				colvarPratica.AutoIncrement = False
				colvarPratica.IsNullable = True
				colvarPratica.IsPrimaryKey = False
				colvarPratica.IsForeignKey = False
				colvarPratica.IsReadOnly = False
				schema.Columns.Add(colvarPratica)

				Dim colvarSocioCultural As New TableSchema.TableColumn(schema)
				colvarSocioCultural.ColumnName = "SocioCultural"
				colvarSocioCultural.DataType = DbType.String
				colvarSocioCultural.MaxLength = 0
				colvarSocioCultural.AutoIncrement = False
				colvarSocioCultural.IsNullable = True
				colvarSocioCultural.IsPrimaryKey = False
				colvarSocioCultural.IsForeignKey = False
				colvarSocioCultural.IsReadOnly = False
				schema.Columns.Add(colvarSocioCultural)

				' BaseSchema is assigned only after all six columns are added, and it is assigned
				' before the provider registration.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MediaAnoComponenteProfij", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if no constructor or other accessor has done so
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer rather than a Nullable, matching its non-nullable
		''' column.
		''' </summary>
		<XmlAttribute("Pk_MediaAnoComponenteProfij")> _
		Public Property Pk_MediaAnoComponenteProfij() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MediaAnoComponenteProfij)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MediaAnoComponenteProfij, value)
			End Set
		End Property

		<XmlAttribute("Cientifica")> _
		Public Property Cientifica() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cientifica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cientifica, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_AnoEscolar reads back as 0, so a stored 0 and a null look the same here; use
		''' Fk_AnoEscolarHasValue to tell them apart. Through XmlAttribute, a null is therefore
		''' written to XML as 0 and is read back as a stored 0.
		''' </summary>
		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True writes 0 only when the column is currently null
		''' and otherwise keeps the stored value, so 12 stays 12. XmlIgnore keeps this flag out of
		''' the XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping as Fk_AnoEscolar; pair it with
		''' Fk_HabilitacoesProfijHasValue.
		''' </summary>
		<XmlAttribute("Fk_HabilitacoesProfij")> _
		Public Property Fk_HabilitacoesProfij() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesProfij, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HabilitacoesProfijHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting True never overwrites an
				' existing number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesProfij)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesProfij, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesProfij, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pratica")> _
		Public Property Pratica() As String
			Get
				Return GetColumnValue(Of String)(Columns.Pratica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Pratica, value)
			End Set
		End Property

		<XmlAttribute("SocioCultural")> _
		Public Property SocioCultural() As String
			Get
				Return GetColumnValue(Of String)(Columns.SocioCultural)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SocioCultural, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 works only because the key is the first column added in GetTableSchema. Each
		''' typed column property below uses the position of its own add.
		''' </summary>
		Public Shared ReadOnly Property Pk_MediaAnoComponenteProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CientificaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesProfijColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PraticaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SocioCulturalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A VB Structure must declare at least one instance member, which is what x provides. The
		''' shared strings are the database column names, and they keep the "PK_"/"FK_" casing that
		''' differs from the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MediaAnoComponenteProfij As String = "PK_MediaAnoComponenteProfij"
			Public Shared Cientifica As String = "Cientifica"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_HabilitacoesProfij As String = "FK_HabilitacoesProfij"
			Public Shared Pratica As String = "Pratica"
			Public Shared SocioCultural As String = "SocioCultural"
		End Structure
#End Region
	End Class
End Namespace
