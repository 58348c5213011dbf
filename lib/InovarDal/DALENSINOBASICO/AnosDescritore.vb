Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AnosDescritores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnosDescritore
		Inherits ActiveRecord(Of AnosDescritore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved row. The schema is built first, then SetDefaults runs, and
		''' MarkNew comes last so that saving inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This path never calls SetDefaults. True applies the database defaults; False leaves all
		''' four columns unset before the row is marked new.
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
		''' Loads by primary key. The row is not marked new, so it stays tied to the loaded record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching a column and value. Use a name from the Columns structure so it
		''' matches the schema.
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
		''' Builds and registers the schema the first time any shared member needs it.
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
		''' Runs only while IsSchemaInitialized is false. The four Add calls set the indexes the
		''' Typed Columns region depends on: 0 for the key, 1 for Estado, 2 for FK_AnoNome and 3 for
		''' FK_Descritivo.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name is plural while the key column is "PK_AnosDescritor", with no
				' final "es". Both strings must match the database, and the table name is repeated
				' in the AddSchema call.
				Dim schema As New TableSchema.Table("M_AnosDescritores", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AnosDescritor As New TableSchema.TableColumn(schema)
				colvarPk_AnosDescritor.ColumnName = "PK_AnosDescritor"
				colvarPk_AnosDescritor.DataType = DbType.Int32
				colvarPk_AnosDescritor.MaxLength = 0
				colvarPk_AnosDescritor.AutoIncrement = True
				colvarPk_AnosDescritor.IsNullable = False
				colvarPk_AnosDescritor.IsPrimaryKey = True
				colvarPk_AnosDescritor.IsForeignKey = False
				colvarPk_AnosDescritor.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnosDescritor)

				Dim colvarEstado As New TableSchema.TableColumn(schema)
				colvarEstado.ColumnName = "Estado"
				colvarEstado.DataType = DbType.Int32
				colvarEstado.MaxLength = 0
				colvarEstado.AutoIncrement = False
				colvarEstado.IsNullable = True
				colvarEstado.IsPrimaryKey = False
				colvarEstado.IsForeignKey = False
				colvarEstado.IsReadOnly = False
				schema.Columns.Add(colvarEstado)

				Dim colvarFk_AnoNome As New TableSchema.TableColumn(schema)
				colvarFk_AnoNome.ColumnName = "FK_AnoNome"
				colvarFk_AnoNome.DataType = DbType.Int32
				colvarFk_AnoNome.MaxLength = 0
				colvarFk_AnoNome.AutoIncrement = False
				colvarFk_AnoNome.IsNullable = True
				colvarFk_AnoNome.IsPrimaryKey = False
				colvarFk_AnoNome.IsForeignKey = False
				colvarFk_AnoNome.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoNome)

				Dim colvarFk_Descritivo As New TableSchema.TableColumn(schema)
				colvarFk_Descritivo.ColumnName = "FK_Descritivo"
				colvarFk_Descritivo.DataType = DbType.Int32
				colvarFk_Descritivo.MaxLength = 0
				colvarFk_Descritivo.AutoIncrement = False
				colvarFk_Descritivo.IsNullable = True
				colvarFk_Descritivo.IsPrimaryKey = False
				colvarFk_Descritivo.IsForeignKey = False
				colvarFk_Descritivo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Descritivo)

				' Keeps the description as the shared base schema and registers it with the
				' provider under M_AnosDescritores.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AnosDescritores", schema)
			End If
		End Sub

		''' <summary>
		''' Built from Schema, so a query can be created before any instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnosDescritor")> _
		Public Property Pk_AnosDescritor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnosDescritor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnosDescritor, value)
			End Set
		End Property

		<XmlAttribute("Estado")> _
		Public Property Estado() As Integer
			Get
				' A null Estado reads as 0, indistinguishable from a stored 0 unless
				' EstadoHasValue is checked. The XML attribute is written from this result.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Estado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EstadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Estado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets Estado to null. True on a null column stores 0, and an existing value
				' such as 2 is left as is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If Not value Then
					SetColumnValue(Columns.Estado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Estado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AnoNome")> _
		Public Property Fk_AnoNome() As Integer
			Get
				' Null becomes 0, so Fk_AnoNome = 0 also matches rows with no year linked.
				' Fk_AnoNomeHasValue separates the two cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNome)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoNome, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoNomeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNome) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Writes only in two cases: False writes null, and True on a null column writes 0.
				' Otherwise the value stays.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoNome)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoNome, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoNome, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Descritivo")> _
		Public Property Fk_Descritivo() As Integer
			Get
				' Same null-to-0 mapping. Code that filters on Fk_Descritivo = 0 will also pick up
				' rows where the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Descritivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescritivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True seeds a null column with 0 but does not overwrite an
				' existing link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritivo)
				If Not value Then
					SetColumnValue(Columns.Fk_Descritivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Descritivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column at a fixed index, which must track the Add order in GetTableSchema.
		''' Adding a column ahead of Estado would make every accessor below return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnosDescritorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EstadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoNomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The field x is present because a VB structure must declare an instance member. The
		''' shared strings are the database column names and must match the ColumnName values above
		''' character for character.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AnosDescritor As String = "PK_AnosDescritor"
			Public Shared Estado As String = "Estado"
			Public Shared Fk_AnoNome As String = "FK_AnoNome"
			Public Shared Fk_Descritivo As String = "FK_Descritivo"
		End Structure
#End Region
	End Class
End Namespace
