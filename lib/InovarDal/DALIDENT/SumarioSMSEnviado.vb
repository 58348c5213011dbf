Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_SumarioSMSEnviado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioSMSEnviado
		Inherits ActiveRecord(Of SumarioSMSEnviado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Default constructor: ensures the shared E_SumarioSMSEnviado schema exists, applies the
		''' class defaults, then marks the record new so that saving inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With useDatabaseDefaults True it calls ForceDefaults; otherwise the
		''' new record starts with no defaults applied.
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
		''' Loads an existing row by its PK_SumarioSMSEnviado value. Defaults are applied first and
		''' then overwritten by the loaded values, and the record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is the database column name as held in Columns, such as "FK_Sumario", not the
		''' property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor, so the schema is in place before defaults or loading
		''' read any column definition.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is Nothing, which lets shared callers such
		''' as CreateQuery and the typed column accessors run before any instance exists.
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
			' Runs the build only once; later calls see IsSchemaInitialized and reuse the
			' registered table. The six columns are added in an order that the typed column
			' accessors depend on by position.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("E_SumarioSMSEnviado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumarioSMSEnviado As New TableSchema.TableColumn(schema)
				colvarPk_SumarioSMSEnviado.ColumnName = "PK_SumarioSMSEnviado"
				colvarPk_SumarioSMSEnviado.DataType = DbType.Int32
				colvarPk_SumarioSMSEnviado.MaxLength = 0
				' Identity key: the database assigns it on insert.
				colvarPk_SumarioSMSEnviado.AutoIncrement = True
				colvarPk_SumarioSMSEnviado.IsNullable = False
				colvarPk_SumarioSMSEnviado.IsPrimaryKey = True
				colvarPk_SumarioSMSEnviado.IsForeignKey = False
				colvarPk_SumarioSMSEnviado.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioSMSEnviado)

				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarFk_SmsEnviado As New TableSchema.TableColumn(schema)
				colvarFk_SmsEnviado.ColumnName = "FK_SmsEnviado"
				colvarFk_SmsEnviado.DataType = DbType.Int32
				colvarFk_SmsEnviado.MaxLength = 0
				colvarFk_SmsEnviado.AutoIncrement = False
				colvarFk_SmsEnviado.IsNullable = True
				colvarFk_SmsEnviado.IsPrimaryKey = False
				' Marked as a foreign key into D_SmsEnviado. Because the column is nullable, a row
				' may exist with no linked D_SmsEnviado row.
				colvarFk_SmsEnviado.IsForeignKey = True
				colvarFk_SmsEnviado.IsReadOnly = False
				colvarFk_SmsEnviado.ForeignKeyTableName = "D_SmsEnviado"
				schema.Columns.Add(colvarFk_SmsEnviado)

				Dim colvarFk_Sumario As New TableSchema.TableColumn(schema)
				colvarFk_Sumario.ColumnName = "FK_Sumario"
				colvarFk_Sumario.DataType = DbType.Int32
				colvarFk_Sumario.MaxLength = 0
				colvarFk_Sumario.AutoIncrement = False
				colvarFk_Sumario.IsNullable = True
				colvarFk_Sumario.IsPrimaryKey = False
				' Foreign key into D_Sumario, and nullable in the same way as FK_SmsEnviado.
				colvarFk_Sumario.IsForeignKey = True
				colvarFk_Sumario.IsReadOnly = False
				colvarFk_Sumario.ForeignKeyTableName = "D_Sumario"
				schema.Columns.Add(colvarFk_Sumario)

				Dim colvarResultEnvio As New TableSchema.TableColumn(schema)
				colvarResultEnvio.ColumnName = "ResultEnvio"
				colvarResultEnvio.DataType = DbType.String
				colvarResultEnvio.MaxLength = 0
				colvarResultEnvio.AutoIncrement = False
				colvarResultEnvio.IsNullable = True
				colvarResultEnvio.IsPrimaryKey = False
				colvarResultEnvio.IsForeignKey = False
				colvarResultEnvio.IsReadOnly = False
				schema.Columns.Add(colvarResultEnvio)

				' Stores the table as the shared BaseSchema and registers it with the same
				' provider under "E_SumarioSMSEnviado".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_SumarioSMSEnviado", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumarioSMSEnviado")> _
		Public Property Pk_SumarioSMSEnviado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioSMSEnviado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioSMSEnviado, value)
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' A null AplicacaoOrigem reads as 0, which here cannot be told apart from a stored
				' 0; AplicacaoOrigemHasValue reports which case applies.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is currently null;
				' otherwise it keeps the existing value, so a stored 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null CreatedOn reads as 1 January 1900. Check CreatedOnHasValue to tell that
				' case from a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True on a null column stores 1900-01-01,
				' matching the getter's result for null. True on a date that is already present
				' changes nothing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SmsEnviado")> _
		Public Property Fk_SmsEnviado() As Integer
			Get
				' A null FK_SmsEnviado reads as 0, so 0 here can mean there is no link;
				' Fk_SmsEnviadoHasValue separates that case from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SmsEnviado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Setting any integer, including 0, stores a non-null key. To clear the link, set
				' Fk_SmsEnviadoHasValue = False.
				SetColumnValue(Columns.Fk_SmsEnviado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SmsEnviadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SmsEnviado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False nulls the foreign key. True fills in 0 only when the key is null, so an
				' existing key such as 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SmsEnviado)
				If Not value Then
					SetColumnValue(Columns.Fk_SmsEnviado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SmsEnviado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sumario")> _
		Public Property Fk_Sumario() As Integer
			Get
				' A null FK_Sumario reads as 0, just as Fk_SmsEnviado does; use Fk_SumarioHasValue
				' to see whether a link is actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False removes the D_Sumario link by writing null. True writes 0 only when no
				' value is present and otherwise leaves the key untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sumario)
				If Not value Then
					SetColumnValue(Columns.Fk_Sumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sumario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ResultEnvio")> _
		Public Property ResultEnvio() As String
			Get
				' Unlike the numeric and date properties, this getter applies no substitute for
				' null; it passes through whatever GetColumnValue returns.
				Return GetColumnValue(Of String)(Columns.ResultEnvio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ResultEnvio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 5 match the Add order in GetTableSchema. Inserting a column there would
		''' shift every later index, and these accessors would then return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioSMSEnviadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SmsEnviadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ResultEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keys for GetColumnValue and SetColumnValue. Each must match a ColumnName in
		''' GetTableSchema, including the upper-case "PK_" and "FK_" spellings that differ from the
		''' property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure needs at least one instance member, and this field supplies it; only
			''' the shared fields are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumarioSMSEnviado As String = "PK_SumarioSMSEnviado"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Fk_SmsEnviado As String = "FK_SmsEnviado"
			Public Shared Fk_Sumario As String = "FK_Sumario"
			Public Shared ResultEnvio As String = "ResultEnvio"
		End Structure
#End Region
	End Class
End Namespace
