Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AvaliacaoQualitativaNivelEnsino table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AvaliacaoQualitativaNivelEnsino
		Inherits ActiveRecord(Of AvaliacaoQualitativaNivelEnsino)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. SetSQLProps runs first because SetDefaults and
		''' MarkNew work against the table schema, so the schema has to exist before any column
		''' value is touched.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With False no
		''' defaults are applied at all; with True, ForceDefaults replaces them.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column/value constructors; the Boolean constructor
		''' skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing row by its PK_AvaliacaoQualitativaNivelEnsino value. Defaults are
		''' applied before the load, and MarkNew is not called, unlike the two constructors for new
		''' records.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is a database column name, so pass one of the Columns strings; for example,
		''' Columns.Fk_NivelEnsino with 3 loads from a row whose FK_NivelEnsino is 3.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through here; the guard in GetTableSchema
		''' stops repeat calls from rebuilding the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor that builds the schema on first use even when no instance has been
		''' constructed, so CreateQuery and the typed column properties work from shared code.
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
		''' The body runs only while IsSchemaInitialized is False: it describes three columns,
		''' stores the result in BaseSchema and registers it with the named provider. The order of
		''' the Columns.Add calls fixes positions 0, 1 and 2, which the typed column properties
		''' read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table and provider names here must match the AddSchema call at the end of
				' this method, so the provider holds the schema under the same table name.
				Dim schema As New TableSchema.Table("D_AvaliacaoQualitativaNivelEnsino", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key, non-nullable and auto-incremented, which is why its property reads
				' a plain Integer with no null branch.
				Dim colvarPk_AvaliacaoQualitativaNivelEnsino As New TableSchema.TableColumn(schema)
				colvarPk_AvaliacaoQualitativaNivelEnsino.ColumnName = "PK_AvaliacaoQualitativaNivelEnsino"
				colvarPk_AvaliacaoQualitativaNivelEnsino.DataType = DbType.Int32
				colvarPk_AvaliacaoQualitativaNivelEnsino.MaxLength = 0
				colvarPk_AvaliacaoQualitativaNivelEnsino.AutoIncrement = True
				colvarPk_AvaliacaoQualitativaNivelEnsino.IsNullable = False
				colvarPk_AvaliacaoQualitativaNivelEnsino.IsPrimaryKey = True
				colvarPk_AvaliacaoQualitativaNivelEnsino.IsForeignKey = False
				colvarPk_AvaliacaoQualitativaNivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarPk_AvaliacaoQualitativaNivelEnsino)

				' Nullable column: the property getter maps a null to 0, and
				' Fk_NivelEnsinoHasValue reports whether a value is really stored.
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

				Dim colvarFk_TabelaAvaliacaoQuantitativaQualitativa As New TableSchema.TableColumn(schema)
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.ColumnName = "FK_TabelaAvaliacaoQuantitativaQualitativa"
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.DataType = DbType.Int32
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.MaxLength = 0
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.AutoIncrement = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsNullable = True
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsPrimaryKey = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsForeignKey = False
				colvarFk_TabelaAvaliacaoQuantitativaQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarFk_TabelaAvaliacaoQuantitativaQualitativa)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_AvaliacaoQualitativaNivelEnsino", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AvaliacaoQualitativaNivelEnsino")> _
		Public Property Pk_AvaliacaoQualitativaNivelEnsino() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoQualitativaNivelEnsino)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AvaliacaoQualitativaNivelEnsino, value)
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Example: a row with FK_NivelEnsino null returns 0 here, exactly as a stored 0
				' would; only Fk_NivelEnsinoHasValue tells the two apart.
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
				' Three cases: False writes null; True on a null column writes 0; True on a stored
				' value such as 7 leaves the 7 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TabelaAvaliacaoQuantitativaQualitativa")> _
		Public Property Fk_TabelaAvaliacaoQuantitativaQualitativa() As Integer
			Get
				' Same null-to-0 mapping as Fk_NivelEnsino.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TabelaAvaliacaoQuantitativaQualitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa)
				If Not value Then
					SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup: index 0 is right only while the primary key is the first column added
		''' in GetTableSchema. Reordering those Add calls would shift every index here.
		''' </summary>
		Public Shared ReadOnly Property Pk_AvaliacaoQualitativaNivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TabelaAvaliacaoQuantitativaQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each shared string must equal the ColumnName given in GetTableSchema, because the
		''' property accessors pass these strings to GetColumnValue and SetColumnValue. Note the
		''' case difference between property names (Pk_, Fk_) and column names (PK_, FK_).
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AvaliacaoQualitativaNivelEnsino As String = "PK_AvaliacaoQualitativaNivelEnsino"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_TabelaAvaliacaoQuantitativaQualitativa As String = "FK_TabelaAvaliacaoQuantitativaQualitativa"
		End Structure
#End Region
	End Class
End Namespace
