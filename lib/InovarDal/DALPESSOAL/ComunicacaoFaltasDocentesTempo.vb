Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ComunicacaoFaltasDocentesTempos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ComunicacaoFaltasDocentesTempo
		Inherits ActiveRecord(Of ComunicacaoFaltasDocentesTempo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is built first so that column names resolve in
		''' SetDefaults. Column defaults are applied next. MarkNew then flags the record so that a
		''' later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Creates a new row without calling SetDefaults. With True, ForceDefaults is applied
		''' instead. With False, no defaults are applied at all. MarkNew runs in both cases, so the
		''' record is always treated as an insert.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless constructor and both loading constructors, so all three
		''' apply defaults in the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value, the PK_ComunicacaoFaltasDocentesTempo
		''' column. SetSQLProps and defaults run before the load, because LoadByKey needs the schema
		''' to find the key column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by comparing one column with a value. Pass a name from the Columns
		''' structure, e.g. Columns.Fk_ComunicacaoFalta, so the name matches the schema spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. A column name can only be resolved against the
		''' static schema, so the schema must exist before any GetColumnValue, SetColumnValue or
		''' load call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. CreateQuery and the typed column properties
		''' can therefore be used before any instance has been constructed.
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
		''' Builds the column list only once, guarded by IsSchemaInitialized. The Add order fixes
		''' each column's position: the typed column properties read Schema.Columns(0) to (8) by
		''' index. Inserting, removing or reordering a block here shifts every later index, and
		''' those properties would then return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ComunicacaoFaltasDocentesTempos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Nullable, so a row can exist without this link. The Fk_ComunicacaoFalta property
				' then reads it as 0.
				Dim colvarFk_ComunicacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_ComunicacaoFalta.ColumnName = "FK_ComunicacaoFalta"
				colvarFk_ComunicacaoFalta.DataType = DbType.Int32
				colvarFk_ComunicacaoFalta.MaxLength = 0
				colvarFk_ComunicacaoFalta.AutoIncrement = False
				colvarFk_ComunicacaoFalta.IsNullable = True
				colvarFk_ComunicacaoFalta.IsPrimaryKey = False
				colvarFk_ComunicacaoFalta.IsForeignKey = False
				colvarFk_ComunicacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ComunicacaoFalta)

				' Falta1Tempo to Falta7Tempo are built the same way: nullable Boolean columns at
				' positions 1 to 7, in numeric order.
				Dim colvarFalta1Tempo As New TableSchema.TableColumn(schema)
				colvarFalta1Tempo.ColumnName = "Falta1Tempo"
				colvarFalta1Tempo.DataType = DbType.Boolean
				colvarFalta1Tempo.MaxLength = 0
				colvarFalta1Tempo.AutoIncrement = False
				colvarFalta1Tempo.IsNullable = True
				colvarFalta1Tempo.IsPrimaryKey = False
				colvarFalta1Tempo.IsForeignKey = False
				colvarFalta1Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta1Tempo)

				Dim colvarFalta2Tempo As New TableSchema.TableColumn(schema)
				colvarFalta2Tempo.ColumnName = "Falta2Tempo"
				colvarFalta2Tempo.DataType = DbType.Boolean
				colvarFalta2Tempo.MaxLength = 0
				colvarFalta2Tempo.AutoIncrement = False
				colvarFalta2Tempo.IsNullable = True
				colvarFalta2Tempo.IsPrimaryKey = False
				colvarFalta2Tempo.IsForeignKey = False
				colvarFalta2Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta2Tempo)

				Dim colvarFalta3Tempo As New TableSchema.TableColumn(schema)
				colvarFalta3Tempo.ColumnName = "Falta3Tempo"
				colvarFalta3Tempo.DataType = DbType.Boolean
				colvarFalta3Tempo.MaxLength = 0
				colvarFalta3Tempo.AutoIncrement = False
				colvarFalta3Tempo.IsNullable = True
				colvarFalta3Tempo.IsPrimaryKey = False
				colvarFalta3Tempo.IsForeignKey = False
				colvarFalta3Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta3Tempo)

				Dim colvarFalta4Tempo As New TableSchema.TableColumn(schema)
				colvarFalta4Tempo.ColumnName = "Falta4Tempo"
				colvarFalta4Tempo.DataType = DbType.Boolean
				colvarFalta4Tempo.MaxLength = 0
				colvarFalta4Tempo.AutoIncrement = False
				colvarFalta4Tempo.IsNullable = True
				colvarFalta4Tempo.IsPrimaryKey = False
				colvarFalta4Tempo.IsForeignKey = False
				colvarFalta4Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta4Tempo)

				Dim colvarFalta5Tempo As New TableSchema.TableColumn(schema)
				colvarFalta5Tempo.ColumnName = "Falta5Tempo"
				colvarFalta5Tempo.DataType = DbType.Boolean
				colvarFalta5Tempo.MaxLength = 0
				colvarFalta5Tempo.AutoIncrement = False
				colvarFalta5Tempo.IsNullable = True
				colvarFalta5Tempo.IsPrimaryKey = False
				colvarFalta5Tempo.IsForeignKey = False
				colvarFalta5Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta5Tempo)

				Dim colvarFalta6Tempo As New TableSchema.TableColumn(schema)
				colvarFalta6Tempo.ColumnName = "Falta6Tempo"
				colvarFalta6Tempo.DataType = DbType.Boolean
				colvarFalta6Tempo.MaxLength = 0
				colvarFalta6Tempo.AutoIncrement = False
				colvarFalta6Tempo.IsNullable = True
				colvarFalta6Tempo.IsPrimaryKey = False
				colvarFalta6Tempo.IsForeignKey = False
				colvarFalta6Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta6Tempo)

				Dim colvarFalta7Tempo As New TableSchema.TableColumn(schema)
				colvarFalta7Tempo.ColumnName = "Falta7Tempo"
				colvarFalta7Tempo.DataType = DbType.Boolean
				colvarFalta7Tempo.MaxLength = 0
				colvarFalta7Tempo.AutoIncrement = False
				colvarFalta7Tempo.IsNullable = True
				colvarFalta7Tempo.IsPrimaryKey = False
				colvarFalta7Tempo.IsForeignKey = False
				colvarFalta7Tempo.IsReadOnly = False
				schema.Columns.Add(colvarFalta7Tempo)

				' The only key and the only auto-increment column. It is added last, so it sits at
				' index 8. The schema marks it as not nullable, which is why its property has no
				' HasValue companion.
				Dim colvarPk_ComunicacaoFaltasDocentesTempo As New TableSchema.TableColumn(schema)
				colvarPk_ComunicacaoFaltasDocentesTempo.ColumnName = "PK_ComunicacaoFaltasDocentesTempo"
				colvarPk_ComunicacaoFaltasDocentesTempo.DataType = DbType.Int32
				colvarPk_ComunicacaoFaltasDocentesTempo.MaxLength = 0
				colvarPk_ComunicacaoFaltasDocentesTempo.AutoIncrement = True
				colvarPk_ComunicacaoFaltasDocentesTempo.IsNullable = False
				colvarPk_ComunicacaoFaltasDocentesTempo.IsPrimaryKey = True
				colvarPk_ComunicacaoFaltasDocentesTempo.IsForeignKey = False
				colvarPk_ComunicacaoFaltasDocentesTempo.IsReadOnly = False
				schema.Columns.Add(colvarPk_ComunicacaoFaltasDocentesTempo)

				' Both steps are needed. BaseSchema feeds the Schema property and the typed column
				' accessors. AddSchema registers the table with the SubSonicProviderPessoal
				' provider under the name ComunicacaoFaltasDocentesTempos.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ComunicacaoFaltasDocentesTempos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Going through Schema guarantees the
		''' table definition exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter turns a database null into 0, so a missing link cannot be told apart from a
		''' stored 0 here. For example, a null column reads 0 with Fk_ComunicacaoFaltaHasValue
		''' False, while a stored 0 reads 0 with HasValue True.
		''' </summary>
		<XmlAttribute("Fk_ComunicacaoFalta")> _
		Public Property Fk_ComunicacaoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ComunicacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this out of XML output, so a serialized record shows a null link as 0.
		''' Setting False writes null. Setting True writes 0 only when the column is currently null;
		''' an existing value such as 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ComunicacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, the same as a stored False. Falta1TempoHasValue tells the
		''' two apart.
		''' </summary>
		<XmlAttribute("Falta1Tempo")> _
		Public Property Falta1Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta1Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta1Tempo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True writes False only if the column
		''' was null, so a stored True survives. For example, null becomes False, and True stays
		''' True. Falta2Tempo to Falta7Tempo use the same pattern.
		''' </summary>
		<XmlIgnore()> _
		Public Property Falta1TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta1Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta1Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta1Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta1Tempo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Falta2Tempo")> _
		Public Property Falta2Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta2Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta2Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Falta2TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta2Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta2Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta2Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta2Tempo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Falta3Tempo")> _
		Public Property Falta3Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta3Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta3Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Falta3TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta3Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta3Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta3Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta3Tempo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Falta4Tempo")> _
		Public Property Falta4Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta4Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta4Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Falta4TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta4Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta4Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta4Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta4Tempo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Falta5Tempo")> _
		Public Property Falta5Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta5Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta5Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Falta5TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta5Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta5Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta5Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta5Tempo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Falta6Tempo")> _
		Public Property Falta6Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta6Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta6Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Falta6TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta6Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta6Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta6Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta6Tempo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The last of the seven Boolean columns. Like the others, it returns False for null, and
		''' its XmlAttribute name matches the column name.
		''' </summary>
		<XmlAttribute("Falta7Tempo")> _
		Public Property Falta7Tempo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta7Tempo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Falta7Tempo, value)
			End Set
		End Property

		''' <summary>
		''' Same HasValue rules as the other Falta columns. A stored False and a null column differ
		''' only through this property.
		''' </summary>
		<XmlIgnore()> _
		Public Property Falta7TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta7Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Falta7Tempo)
				If Not value Then
					SetColumnValue(Columns.Falta7Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Falta7Tempo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no null folding, since the schema marks the key as not
		''' nullable. The schema also marks it auto-increment.
		''' </summary>
		<XmlAttribute("Pk_ComunicacaoFaltasDocentesTempo")> _
		Public Property Pk_ComunicacaoFaltasDocentesTempo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ComunicacaoFaltasDocentesTempo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ComunicacaoFaltasDocentesTempo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup. Each index must match the order of schema.Columns.Add in
		''' GetTableSchema, starting with 0 for FK_ComunicacaoFalta.
		''' </summary>
		Public Shared ReadOnly Property Fk_ComunicacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Indexes 1 to 7 map to Falta1Tempo to Falta7Tempo in order; a mismatch would silently
		''' point at a neighbouring Boolean column.
		''' </summary>
		Public Shared ReadOnly Property Falta1TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Falta2TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Falta3TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Falta4TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Falta5TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Falta6TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Falta7TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last of the nine columns added, the key column.
		''' </summary>
		Public Shared ReadOnly Property Pk_ComunicacaoFaltasDocentesTempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds column names as strings for GetColumnValue, SetColumnValue and LoadByParam. Each
		''' value must equal the ColumnName set in GetTableSchema. Two fields differ in case from
		''' their values, e.g. Fk_ComunicacaoFalta holds "FK_ComunicacaoFalta".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field
			''' supplies it, because the shared name fields do not count.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_ComunicacaoFalta As String = "FK_ComunicacaoFalta"
			Public Shared Falta1Tempo As String = "Falta1Tempo"
			Public Shared Falta2Tempo As String = "Falta2Tempo"
			Public Shared Falta3Tempo As String = "Falta3Tempo"
			Public Shared Falta4Tempo As String = "Falta4Tempo"
			Public Shared Falta5Tempo As String = "Falta5Tempo"
			Public Shared Falta6Tempo As String = "Falta6Tempo"
			Public Shared Falta7Tempo As String = "Falta7Tempo"
			Public Shared Pk_ComunicacaoFaltasDocentesTempo As String = "PK_ComunicacaoFaltasDocentesTempo"
		End Structure
#End Region
	End Class
End Namespace
