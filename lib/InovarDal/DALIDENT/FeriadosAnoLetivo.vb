Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_FeriadosAnoLetivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FeriadosAnoLetivo
		Inherits ActiveRecord(Of FeriadosAnoLetivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a record not yet in the database. The schema is ensured
		''' first so that SetDefaults and MarkNew act on a registered table definition. Defaults are
		''' applied next, and the instance is flagged new last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither InitSetDefaults nor ForceDefaults runs, so the
		''' record starts with no defaults applied. With True, ForceDefaults takes the place of the
		''' SetDefaults step that the parameterless constructor uses.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless and loading constructors, so each of them applies the same
		''' defaults before any load fills the record.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key after defaults are set. Unlike the two constructors
		''' above, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column given by name, which should be one of the Columns strings, e.g.
		''' Columns.AnoLetivo with a year value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema. The IsSchemaInitialized check in
		''' GetTableSchema means only the first call builds anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table definition lazily on first access, so shared members such as
		''' CreateQuery and the typed column properties work before any instance exists.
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
		''' Columns are added in a fixed order that the typed column properties rely on by index:
		''' PK_FeriadosAnoLetivo at 0, AnoLetivo at 1, Dia at 2. The finished table is stored in
		''' BaseSchema and then registered with the SubSonicProviderIdentificacao provider under the
		''' same table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_FeriadosAnoLetivo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FeriadosAnoLetivo As New TableSchema.TableColumn(schema)
				colvarPk_FeriadosAnoLetivo.ColumnName = "PK_FeriadosAnoLetivo"
				colvarPk_FeriadosAnoLetivo.DataType = DbType.Int32
				colvarPk_FeriadosAnoLetivo.MaxLength = 0
				' The key is database-generated and not nullable, unlike the two data columns that
				' follow.
				colvarPk_FeriadosAnoLetivo.AutoIncrement = True
				colvarPk_FeriadosAnoLetivo.IsNullable = False
				colvarPk_FeriadosAnoLetivo.IsPrimaryKey = True
				colvarPk_FeriadosAnoLetivo.IsForeignKey = False
				colvarPk_FeriadosAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_FeriadosAnoLetivo)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_FeriadosAnoLetivo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the query is never built on an
		''' uninitialized table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FeriadosAnoLetivo")> _
		Public Property Pk_FeriadosAnoLetivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FeriadosAnoLetivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FeriadosAnoLetivo, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A database null reads as 0, so callers that must tell a stored 0 from no value
				' need AnoLetivoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores null. Setting True writes 0 only when the column is null, so an
		''' existing year such as 2021 is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				' A null Dia reads as 1 January 1900 instead of failing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as AnoLetivoHasValue, with 1 January 1900 as the value
				' written when True is set on a null column.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema. Reordering those calls would make these
		''' accessors return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_FeriadosAnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings hold the exact database column names, e.g. PK_FeriadosAnoLetivo with
		''' upper-case PK. Every getter and setter uses them as lookup keys.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_FeriadosAnoLetivo As String = "PK_FeriadosAnoLetivo"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Dia As String = "Dia"
		End Structure
#End Region
	End Class
End Namespace
