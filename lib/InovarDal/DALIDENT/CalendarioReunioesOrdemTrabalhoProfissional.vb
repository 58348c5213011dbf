Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_CalendarioReunioesOrdemTrabalhoProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioReunioesOrdemTrabalhoProfissional
		Inherits ActiveRecord(Of CalendarioReunioesOrdemTrabalhoProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank-record constructor. It builds the schema, applies defaults through SetDefaults,
		''' and marks the record new so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. When useDatabaseDefaults is True, ForceDefaults is applied instead;
		''' otherwise the record is marked new with no defaults at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared defaults step for the blank constructor and both loading constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Looks the row up by its primary key. Defaults applied just before the load are replaced
		''' by the values that LoadByKey reads.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Matches one column against a value. columnName must be the database column name, as held
		''' in Columns, such as AnoLectivo or PK_CalendarioReunioesOrdemTrabalhoProfissional.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called before any column access in every constructor. Repeated calls are cheap, because
		''' GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. The first read of Schema, from any shared member, builds the table
		''' definition.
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
		''' Runs its body only while IsSchemaInitialized is False. It then fills BaseSchema and
		''' registers the table with the provider under its table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_CalendarioReunioesOrdemTrabalhoProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes each column's position: key 0, AnoLectivo 1,
				' ModifiedBy 2, Momento 3, OrdemTrabalho 4. The typed column properties depend on
				' these positions.
				Dim colvarPk_CalendarioReunioesOrdemTrabalhoProfissional As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.ColumnName = "PK_CalendarioReunioesOrdemTrabalhoProfissional"
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.DataType = DbType.Int32
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.MaxLength = 0
				' The auto-increment, non-nullable primary key; no other column here is a key.
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.AutoIncrement = True
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.IsNullable = False
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.IsPrimaryKey = True
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.IsForeignKey = False
				colvarPk_CalendarioReunioesOrdemTrabalhoProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioReunioesOrdemTrabalhoProfissional)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				' AnoLectivo is a plain nullable integer column and not a foreign key, even though
				' other tables' keys are also integers.
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarMomento As New TableSchema.TableColumn(schema)
				colvarMomento.ColumnName = "Momento"
				' Momento is stored as a string here, unlike the integer moment foreign key in the
				' meeting table.
				colvarMomento.DataType = DbType.String
				colvarMomento.MaxLength = 0
				colvarMomento.AutoIncrement = False
				colvarMomento.IsNullable = True
				colvarMomento.IsPrimaryKey = False
				colvarMomento.IsForeignKey = False
				colvarMomento.IsReadOnly = False
				schema.Columns.Add(colvarMomento)

				Dim colvarOrdemTrabalho As New TableSchema.TableColumn(schema)
				colvarOrdemTrabalho.ColumnName = "OrdemTrabalho"
				colvarOrdemTrabalho.DataType = DbType.Int32
				colvarOrdemTrabalho.MaxLength = 0
				colvarOrdemTrabalho.AutoIncrement = False
				colvarOrdemTrabalho.IsNullable = True
				colvarOrdemTrabalho.IsPrimaryKey = False
				colvarOrdemTrabalho.IsForeignKey = False
				colvarOrdemTrabalho.IsReadOnly = False
				schema.Columns.Add(colvarOrdemTrabalho)

				' BaseSchema is set first, so Schema stops rebuilding from here on. The provider
				' registration makes the table known by name to SubSonicProviderIdentificacao.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("P_CalendarioReunioesOrdemTrabalhoProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a new Query over this table, building the schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CalendarioReunioesOrdemTrabalhoProfissional")> _
		Public Property Pk_CalendarioReunioesOrdemTrabalhoProfissional() As Integer
			Get
				' The key is read as a non-nullable Integer, matching its column definition.
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioReunioesOrdemTrabalhoProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioReunioesOrdemTrabalhoProfissional, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null school year is returned as 0. AnoLectivoHasValue separates a stored 0
				' from a missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment stores a value; even 0 is stored as 0, not as null.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML, so after a round trip through XML a null AnoLectivo becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True stores 0 only if the column is null. True on an existing
				' year such as 2015 leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' String column read directly; a database null comes back as Nothing.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("Momento")> _
		Public Property Momento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Momento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Momento, value)
			End Set
		End Property

		<XmlAttribute("OrdemTrabalho")> _
		Public Property OrdemTrabalho() As Integer
			Get
				' Same null-to-0 mapping as AnoLectivo, so OrdemTrabalho 0 and a missing
				' OrdemTrabalho read the same.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemTrabalho, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemTrabalhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Changes the column only in two cases: False stores null, and True on a null
				' column stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If Not value Then
					SetColumnValue(Columns.OrdemTrabalho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemTrabalho, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CalendarioReunioesOrdemTrabalhoProfissionalColumn() As TableSchema.TableColumn
			Get
				' Position 0 is the key column. These indexes must match the order of the Add
				' calls in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemTrabalhoColumn() As TableSchema.TableColumn
			Get
				' Position 4 is OrdemTrabalho, the last of the five columns.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used as keys for reading and writing column values. The key name
		''' is uppercase PK_, unlike the property name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required instance member: a Visual Basic structure must have at least one. The
			''' column names are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CalendarioReunioesOrdemTrabalhoProfissional As String = "PK_CalendarioReunioesOrdemTrabalhoProfissional"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared Momento As String = "Momento"
			Public Shared OrdemTrabalho As String = "OrdemTrabalho"
		End Structure
#End Region
	End Class
End Namespace
