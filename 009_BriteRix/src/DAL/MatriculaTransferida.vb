Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaTransferida table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaTransferida
		Inherits ActiveRecord(Of MatriculaTransferida)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Every construction path calls SetSQLProps first, so the shared schema exists before
		''' defaults are set or a row is loaded. MarkNew flags the record as not yet stored, so a
		''' save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False this constructor applies no defaults at all, because
		''' InitSetDefaults is never called here. When it is True, ForceDefaults is used instead of
		''' SetDefaults.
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
		''' Defaults are applied before LoadByKey, so values read from the row replace them. The
		''' record is not marked new on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Same order as the key constructor, but the row is looked up by one named column and
		''' value. Pass one of the Columns names as columnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it reaches the single schema every instance uses. Calling it again does
		''' nothing once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
		''' typed columns work before any instance exists.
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
			' The IsSchemaInitialized guard makes the build and its registration with the provider
			' run only once per class.
			If Not IsSchemaInitialized Then
				' The table name is registered with the "SubSonicProvider" provider and the "dbo"
				' schema. Queries made from this class use that provider.
				Dim schema As New TableSchema.Table("M_MatriculaTransferida", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order they are declared here. That order sets the
				' indexes 0 to 4 that the typed column properties read, so reordering these blocks
				' changes what those properties return.
				Dim colvarPk_MatriculaTransferida As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaTransferida.ColumnName = "PK_MatriculaTransferida"
				colvarPk_MatriculaTransferida.DataType = DbType.Int32
				colvarPk_MatriculaTransferida.MaxLength = 0
				' The key is auto-incremented and not nullable, so the database assigns its value
				' on insert.
				colvarPk_MatriculaTransferida.AutoIncrement = True
				colvarPk_MatriculaTransferida.IsNullable = False
				colvarPk_MatriculaTransferida.IsPrimaryKey = True
				colvarPk_MatriculaTransferida.IsForeignKey = False
				colvarPk_MatriculaTransferida.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaTransferida)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				' Marked as a foreign key to M_Matricula. It is nullable, and the wrapper
				' properties map null to 0.
				colvarFk_Matricula.ForeignKeyTableName = "M_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarNomeEscola As New TableSchema.TableColumn(schema)
				colvarNomeEscola.ColumnName = "NomeEscola"
				colvarNomeEscola.DataType = DbType.String
				colvarNomeEscola.MaxLength = 255
				colvarNomeEscola.AutoIncrement = False
				colvarNomeEscola.IsNullable = True
				colvarNomeEscola.IsPrimaryKey = False
				colvarNomeEscola.IsForeignKey = False
				colvarNomeEscola.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscola)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 255
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				Dim colvarFk_TipologiaEscolaMISI As New TableSchema.TableColumn(schema)
				colvarFk_TipologiaEscolaMISI.ColumnName = "FK_TipologiaEscolaMISI"
				colvarFk_TipologiaEscolaMISI.DataType = DbType.Int32
				colvarFk_TipologiaEscolaMISI.MaxLength = 0
				colvarFk_TipologiaEscolaMISI.AutoIncrement = False
				colvarFk_TipologiaEscolaMISI.IsNullable = True
				colvarFk_TipologiaEscolaMISI.IsPrimaryKey = False
				colvarFk_TipologiaEscolaMISI.IsForeignKey = True
				colvarFk_TipologiaEscolaMISI.IsReadOnly = False
				colvarFk_TipologiaEscolaMISI.ForeignKeyTableName = "D_TipologiaEscolaMISI"
				schema.Columns.Add(colvarFk_TipologiaEscolaMISI)

				BaseSchema = schema
				' The same schema object is stored in BaseSchema and added to the provider. Both
				' hold the one shared instance.
				DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaTransferida", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Going through Schema instead of BaseSchema makes sure the schema is built before the
			' query is created.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaTransferida")> _
		Public Property Pk_MatriculaTransferida() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaTransferida)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaTransferida, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A null column reads as 0, so this getter alone cannot tell null from a stored 0.
				' Use Fk_MatriculaHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only if the column is null now,
				' so a stored 7 stays 7 and a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeEscola")> _
		Public Property NomeEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscola, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("Fk_TipologiaEscolaMISI")> _
		Public Property Fk_TipologiaEscolaMISI() As Integer
			Get
				' Same null-to-0 mapping as Fk_Matricula. Check Fk_TipologiaEscolaMISIHasValue to
				' see whether a value was actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipologiaEscolaMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipologiaEscolaMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipologiaEscolaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipologiaEscolaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as Fk_MatriculaHasValue: False clears the column to null, and True
				' only fills a null with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipologiaEscolaMISI)
				If Not value Then
					SetColumnValue(Columns.Fk_TipologiaEscolaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipologiaEscolaMISI, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index Schema.Columns by position, so each index must match the order in
		''' which GetTableSchema adds the columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaTransferidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipologiaEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must match the ColumnName values in GetTableSchema exactly. The key
		''' columns use an upper-case PK_ or FK_ prefix even though the property names are written
		''' Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field meets
			''' that rule, while the shared strings hold the column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaTransferida As String = "PK_MatriculaTransferida"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared Fk_TipologiaEscolaMISI As String = "FK_TipologiaEscolaMISI"
		End Structure
#End Region
	End Class
End Namespace
