Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EpocasMatriculaElectronicas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EpocasMatriculaElectronica
		Inherits ActiveRecord(Of EpocasMatriculaElectronica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema setup runs before defaults and MarkNew, so a freshly created record has the table
		''' definition and starts out marked as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only ForceDefaults is involved here and only when the flag is True; passing False leaves
		''' the instance with neither kind of default.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column/value constructors, but not by the Boolean
		''' overload.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first and the row identified by keyID is loaded afterwards; the key is
		''' the auto-increment PK_EpocaME column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.AnoLectivo, so it
		''' matches a name registered in GetTableSchema.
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
		''' Lazy accessor: if no instance has been built yet, BaseSchema is still Nothing and this
		''' call builds the schema before returning it.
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
			' Guarded so the table definition is created and registered once; repeat calls fall
			' through and keep the existing schema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EpocasMatriculaElectronicas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order below fixes the positions used by the typed column accessors:
				' PK_EpocaME 0, AnoCurricular 1, AnoLectivo 2, DataFim 3, DataFimAvaliacoes 4,
				' DataInicio 5; DataInicio is added last even though it precedes DataFim by
				' meaning.
				Dim colvarPk_EpocaME As New TableSchema.TableColumn(schema)
				colvarPk_EpocaME.ColumnName = "PK_EpocaME"
				colvarPk_EpocaME.DataType = DbType.Int32
				colvarPk_EpocaME.MaxLength = 0
				colvarPk_EpocaME.AutoIncrement = True
				colvarPk_EpocaME.IsNullable = False
				colvarPk_EpocaME.IsPrimaryKey = True
				colvarPk_EpocaME.IsForeignKey = False
				colvarPk_EpocaME.IsReadOnly = False
				schema.Columns.Add(colvarPk_EpocaME)

				Dim colvarAnoCurricular As New TableSchema.TableColumn(schema)
				colvarAnoCurricular.ColumnName = "AnoCurricular"
				colvarAnoCurricular.DataType = DbType.Int32
				colvarAnoCurricular.MaxLength = 0
				colvarAnoCurricular.AutoIncrement = False
				colvarAnoCurricular.IsNullable = True
				colvarAnoCurricular.IsPrimaryKey = False
				colvarAnoCurricular.IsForeignKey = False
				colvarAnoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarAnoCurricular)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarDataFimAvaliacoes As New TableSchema.TableColumn(schema)
				colvarDataFimAvaliacoes.ColumnName = "DataFimAvaliacoes"
				colvarDataFimAvaliacoes.DataType = DbType.DateTime
				colvarDataFimAvaliacoes.MaxLength = 0
				colvarDataFimAvaliacoes.AutoIncrement = False
				colvarDataFimAvaliacoes.IsNullable = True
				colvarDataFimAvaliacoes.IsPrimaryKey = False
				colvarDataFimAvaliacoes.IsForeignKey = False
				colvarDataFimAvaliacoes.IsReadOnly = False
				schema.Columns.Add(colvarDataFimAvaliacoes)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				' The class keeps the schema in BaseSchema and also registers it with the provider
				' under the table name, so both lookups resolve to this same definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_EpocasMatriculaElectronicas", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema rather than BaseSchema guarantees the schema is built before the query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EpocaME")> _
		Public Property Pk_EpocaME() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EpocaME)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EpocaME, value)
			End Set
		End Property

		''' <summary>
		''' A NULL year reads as 0; use AnoCurricularHasValue to tell a missing value from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("AnoCurricular")> _
		Public Property AnoCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCurricular, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to Nothing; True writes 0 only when the column is null, so a
		''' stored value such as 3 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCurricular)
				If Not value Then
					SetColumnValue(Columns.AnoCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same substitution as AnoCurricular: NULL reads as 0, and AnoLectivoHasValue reports
		''' whether a value is really stored.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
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

		''' <summary>
		''' Setting True on an existing year, for example 2015, does nothing; on a null year it
		''' stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL end date reads as 1 January 1900, so with both DataInicio and DataFim null a
		''' check such as DataInicio &lt;= DataFim compares 1900-01-01 with itself and yields True;
		''' check the HasValue properties first when a date may be missing.
		''' </summary>
		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null end date stores 1 January 1900, matching what the getter already
		''' returned, so only the nullness changes.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1 January 1900 substitution for a NULL as the other date columns;
		''' DataFimAvaliacoesHasValue tells it apart from a stored date.
		''' </summary>
		<XmlAttribute("DataFimAvaliacoes")> _
		Public Property DataFimAvaliacoes() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFimAvaliacoes)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFimAvaliacoes, value)
			End Set
		End Property

		''' <summary>
		''' False writes Nothing; True fills 1 January 1900 only when the column is null and
		''' otherwise leaves the stored date alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFimAvaliacoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFimAvaliacoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFimAvaliacoes)
				If Not value Then
					SetColumnValue(Columns.DataFimAvaliacoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFimAvaliacoes, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL start date also reads as 1 January 1900, so any comparison with the other dates
		''' sees that day for a missing value.
		''' </summary>
		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null start date stores 1 January 1900; an existing date is never
		''' overwritten by this setter.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 follows from the add order in GetTableSchema; reading through Schema also
		''' triggers the lazy build.
		''' </summary>
		Public Shared ReadOnly Property Pk_EpocaMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimAvaliacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' DataInicio is the last column added, hence index 5, not its position by meaning between
		''' the dates.
		''' </summary>
		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names looked up by every property; each string must equal the ColumnName in
		''' GetTableSchema, as in member Pk_EpocaME carrying "PK_EpocaME".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EpocaME As String = "PK_EpocaME"
			Public Shared AnoCurricular As String = "AnoCurricular"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DataFim As String = "DataFim"
			Public Shared DataFimAvaliacoes As String = "DataFimAvaliacoes"
			Public Shared DataInicio As String = "DataInicio"
		End Structure
#End Region
	End Class
End Namespace
