Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquivalenciaNotasENE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquivalenciaNotasENE
		Inherits ActiveRecord(Of EquivalenciaNotasENE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. Building the schema first lets SetDefaults find the columns,
		''' and MarkNew makes the next save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' No InitSetDefaults call appears here. True fills columns with database defaults through
		''' ForceDefaults, and False leaves them without any defaults before MarkNew.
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
		''' Loads the row whose PK_EquivalenciaNotasENE equals keyID, replacing the defaults applied
		''' a line earlier.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Filters on one column. Use the database names in Columns, such as "AnoLectivo" or
		''' "FK_NivelEnsino", as columnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before any column access, because values are stored against
		''' the columns of the shared schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds BaseSchema on first use, so CreateQuery and the typed column accessors can run
		''' before any record is constructed.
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
			' Once BaseSchema is filled, later calls neither rebuild the table nor register it on
			' the provider again.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquivalenciaNotasENE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are appended in the order key, AnoLectivo, FK_NivelEnsino, Nota,
				' NotaENE, giving indexes 0 to 4. The typed accessors depend on exactly that
				' order.
				Dim colvarPk_EquivalenciaNotasENE As New TableSchema.TableColumn(schema)
				colvarPk_EquivalenciaNotasENE.ColumnName = "PK_EquivalenciaNotasENE"
				colvarPk_EquivalenciaNotasENE.DataType = DbType.Int32
				colvarPk_EquivalenciaNotasENE.MaxLength = 0
				' The database generates the key, so a new record leaves Pk_EquivalenciaNotasENE
				' unset.
				colvarPk_EquivalenciaNotasENE.AutoIncrement = True
				colvarPk_EquivalenciaNotasENE.IsNullable = False
				colvarPk_EquivalenciaNotasENE.IsPrimaryKey = True
				colvarPk_EquivalenciaNotasENE.IsForeignKey = False
				colvarPk_EquivalenciaNotasENE.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquivalenciaNotasENE)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				' AnoLectivo and FK_NivelEnsino are nullable integers, which is why their
				' properties read NULL as 0 and have HasValue companions.
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				' Nota and NotaENE are nullable strings with no NULL substitution and no HasValue
				' property.
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaENE As New TableSchema.TableColumn(schema)
				colvarNotaENE.ColumnName = "NotaENE"
				colvarNotaENE.DataType = DbType.String
				colvarNotaENE.MaxLength = 0
				colvarNotaENE.AutoIncrement = False
				colvarNotaENE.IsNullable = True
				colvarNotaENE.IsPrimaryKey = False
				colvarNotaENE.IsForeignKey = False
				colvarNotaENE.IsReadOnly = False
				schema.Columns.Add(colvarNotaENE)

				BaseSchema = schema
				' Adds the schema by table name to the same SubSonicProviderEnsinoBasico provider
				' used when the Table was created.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_EquivalenciaNotasENE", schema)
			End If
		End Sub

		''' <summary>
		''' Schema is read through the property, so this builds the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquivalenciaNotasENE")> _
		Public Property Pk_EquivalenciaNotasENE() As Integer
			Get
				' Read directly as Integer, because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquivalenciaNotasENE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquivalenciaNotasENE, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A NULL AnoLectivo is returned as 0, so callers that need to detect a missing
				' year must use AnoLectivoHasValue.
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

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when AnoLectivo is NULL, so an existing
				' value is never overwritten by this setter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' NULL maps to 0 here too, which makes a missing FK_NivelEnsino look like 0 unless
				' Fk_NivelEnsinoHasValue is checked.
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
				' Assigning False clears the column to NULL. Assigning True turns a NULL into 0
				' and keeps any stored value, for example 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				' Returns the stored string as is; the text columns get no NULL-to-default
				' mapping.
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("NotaENE")> _
		Public Property NotaENE() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaENE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaENE, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquivalenciaNotasENEColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key; indexes 1 to 4 below follow the Columns.Add order in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NotaENEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue and SetColumnValue. A rename
		''' must be made both here and in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires at least one instance field in a structure; this class uses
			''' only the shared members.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquivalenciaNotasENE As String = "PK_EquivalenciaNotasENE"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Nota As String = "Nota"
			Public Shared NotaENE As String = "NotaENE"
		End Structure
#End Region
	End Class
End Namespace
