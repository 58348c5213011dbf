Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the AnexosFichaApoio table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnexosFichaApoio
		Inherits ActiveRecord(Of AnexosFichaApoio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The shared schema is built first, because
		''' SetDefaults and the later save work from its column list. Then defaults are applied, and
		''' MarkNew flags the record so that a save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the other constructors, this one skips InitSetDefaults. When useDatabaseDefaults
		''' is False no defaults are applied at all, and when True ForceDefaults is used instead. In
		''' both cases the record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Only the parameterless, key and column constructors call this; the useDatabaseDefaults
		''' constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_AnexosFichaApoio equals keyID. Defaults are set before loading,
		''' so values read from the row replace them. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by equality on a single column. Pass one of the Columns names so that the string
		''' matches a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter come through here. It only delegates, so
		''' repeated calls cost just the IsSchemaInitialized check inside GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table description lazily on first access. This lets CreateQuery and the typed
		''' column properties work before any instance has been constructed.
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
		''' Builds the five-column description of dbo.AnexosFichaApoio once and stores it in
		''' BaseSchema. It also registers the description with the SubSonicProviderImagens provider
		''' under the table name, so lookups through that provider resolve to the same object. The
		''' order of the Columns.Add calls fixes the indexes used in the Typed Columns region.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("AnexosFichaApoio", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AnexosFichaApoio As New TableSchema.TableColumn(schema)
				colvarPk_AnexosFichaApoio.ColumnName = "PK_AnexosFichaApoio"
				colvarPk_AnexosFichaApoio.DataType = DbType.Int32
				colvarPk_AnexosFichaApoio.MaxLength = 0
				' The database generates the key, so a new record can be saved without setting
				' Pk_AnexosFichaApoio.
				colvarPk_AnexosFichaApoio.AutoIncrement = True
				colvarPk_AnexosFichaApoio.IsNullable = False
				colvarPk_AnexosFichaApoio.IsPrimaryKey = True
				colvarPk_AnexosFichaApoio.IsForeignKey = False
				colvarPk_AnexosFichaApoio.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnexosFichaApoio)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarFk_FichaApoio As New TableSchema.TableColumn(schema)
				colvarFk_FichaApoio.ColumnName = "FK_FichaApoio"
				colvarFk_FichaApoio.DataType = DbType.Int32
				colvarFk_FichaApoio.MaxLength = 0
				colvarFk_FichaApoio.AutoIncrement = False
				colvarFk_FichaApoio.IsNullable = True
				colvarFk_FichaApoio.IsPrimaryKey = False
				colvarFk_FichaApoio.IsForeignKey = True
				colvarFk_FichaApoio.IsReadOnly = False
				' Records the referenced table for the provider. Because the column is nullable,
				' an attachment row can exist with no linked I_FichaApoio row.
				colvarFk_FichaApoio.ForeignKeyTableName = "I_FichaApoio"
				schema.Columns.Add(colvarFk_FichaApoio)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("AnexosFichaApoio", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnexosFichaApoio")> _
		Public Property Pk_AnexosFichaApoio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnexosFichaApoio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnexosFichaApoio, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' Maps NULL to 1 January 1900, so callers always get a DateTime. A stored value of
				' that same date reads identically, so use DataHasValue to tell the two apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Reports and toggles NULL for Data. Setting False writes NULL. Setting True on a NULL
		''' column writes 1900-01-01, and on a column that already holds a date it leaves that date
		''' unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' With XmlAttribute, the XmlSerializer writes these bytes as base64 text inside the
		''' attribute.
		''' </summary>
		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("Fk_FichaApoio")> _
		Public Property Fk_FichaApoio() As Integer
			Get
				' NULL maps to 0, so a missing link and a link to key 0 read the same. Check
				' Fk_FichaApoioHasValue when that difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FichaApoio, value)
			End Set
		End Property

		''' <summary>
		''' Works like DataHasValue, except that 0 is the placeholder written when switching on from
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FichaApoioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaApoio)
				If Not value Then
					SetColumnValue(Columns.Fk_FichaApoio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FichaApoio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds because PK_AnexosFichaApoio is added first in GetTableSchema. Inserting or
		''' reordering Columns.Add calls there shifts every index in this region; for example,
		''' adding a column before Data would make DataColumn return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnexosFichaApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FichaApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to GetColumnValue and SetColumnValue. Each must match the
		''' ColumnName set in GetTableSchema, including the upper-case PK_ and FK_ prefixes that
		''' differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' exists only to meet that rule.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AnexosFichaApoio As String = "PK_AnexosFichaApoio"
			Public Shared Data As String = "Data"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared Fk_FichaApoio As String = "FK_FichaApoio"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
