Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSinteseIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSinteseIntercalar
		Inherits ActiveRecord(Of ProfessorSinteseIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema is built or reused before anything else, because SetDefaults and every
		''' column read or write need it. Schema defaults are applied next, and MarkNew comes last
		''' so the base ActiveRecord treats a later save as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor does not call SetDefaults, unlike the parameterless one. With False the
		''' columns get no defaults at all, and with True the base ForceDefaults supplies them. In
		''' both cases the record ends up flagged as new.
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
		''' Loads an existing row whose primary key equals keyID. MarkNew is not called here, so
		''' whether the record counts as new or loaded is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. columnName is a database column name,
		''' so the strings in the Columns structure fit it.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first, so BaseSchema exists before any column value is
		''' touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The schema is built lazily. If no constructor has run yet, reading this property builds
		''' it, so shared callers such as CreateQuery never get an empty schema.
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
		''' The IsSchemaInitialized guard makes the build happen only once. The order in which
		''' columns are added fixes their positions: key 0, DeletedOn 1, FK_SinteseIntercalarMomento
		''' 2. The typed column properties read those exact indices, so inserting a column ahead of
		''' another shifts them all.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSinteseIntercalar", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorSinteseIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseIntercalar.ColumnName = "PK_ProfessorSinteseIntercalar"
				colvarPk_ProfessorSinteseIntercalar.DataType = DbType.Int32
				colvarPk_ProfessorSinteseIntercalar.MaxLength = 0
				' The database generates the key on insert, so a new record's key is only
				' meaningful after it has been saved.
				colvarPk_ProfessorSinteseIntercalar.AutoIncrement = True
				colvarPk_ProfessorSinteseIntercalar.IsNullable = False
				colvarPk_ProfessorSinteseIntercalar.IsPrimaryKey = True
				colvarPk_ProfessorSinteseIntercalar.IsForeignKey = False
				colvarPk_ProfessorSinteseIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseIntercalar)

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

				Dim colvarFk_SinteseIntercalarMomento As New TableSchema.TableColumn(schema)
				colvarFk_SinteseIntercalarMomento.ColumnName = "FK_SinteseIntercalarMomento"
				colvarFk_SinteseIntercalarMomento.DataType = DbType.Int32
				colvarFk_SinteseIntercalarMomento.MaxLength = 0
				colvarFk_SinteseIntercalarMomento.AutoIncrement = False
				colvarFk_SinteseIntercalarMomento.IsNullable = True
				colvarFk_SinteseIntercalarMomento.IsPrimaryKey = False
				colvarFk_SinteseIntercalarMomento.IsForeignKey = False
				colvarFk_SinteseIntercalarMomento.IsReadOnly = False
				schema.Columns.Add(colvarFk_SinteseIntercalarMomento)

				' The Schema accessor and the typed column properties read BaseSchema. Registering
				' the schema with the named provider under the table name lets that provider look
				' the table up.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSinteseIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be built before any instance
		''' exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorSinteseIntercalar")> _
		Public Property Pk_ProfessorSinteseIntercalar() As Integer
			Get
				' Read as a plain Integer with no null substitution, since the schema marks the
				' key non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseIntercalar, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A database null reads back as 1 January 1900, so a real 1900-01-01 and a null
				' look the same here. Use DeletedOnHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Stores a non-null date, so DeletedOnHasValue reads True afterwards.
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True only replaces a null with 1900-01-01 and
				' leaves an existing date alone. For example, null then True gives 1900-01-01,
				' while a stored date then True keeps that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SinteseIntercalarMomento")> _
		Public Property Fk_SinteseIntercalarMomento() As Integer
			Get
				' A null foreign key reads as 0, the same as a stored 0.
				' Fk_SinteseIntercalarMomentoHasValue is the only way to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SinteseIntercalarMomento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SinteseIntercalarMomento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SinteseIntercalarMomentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SinteseIntercalarMomento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as DeletedOnHasValue: False writes null, and True fills only a null,
				' with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SinteseIntercalarMomento)
				If Not value Then
					SetColumnValue(Columns.Fk_SinteseIntercalarMomento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SinteseIntercalarMomento, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 depends on the key being added first in GetTableSchema, and the same holds for
		''' indices 1 and 2 below.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SinteseIntercalarMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names used as keys for GetColumnValue and SetColumnValue.
		''' They must match the ColumnName values in GetTableSchema, which use upper-case
		''' "PK_"/"FK_", while the property and XmlAttribute names use "Pk_"/"Fk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and this field provides
			''' it. Every other member is shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseIntercalar As String = "PK_ProfessorSinteseIntercalar"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Fk_SinteseIntercalarMomento As String = "FK_SinteseIntercalarMomento"
		End Structure
#End Region
	End Class
End Namespace
