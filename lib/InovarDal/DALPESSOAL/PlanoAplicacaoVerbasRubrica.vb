Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PlanoAplicacaoVerbasRubricas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PlanoAplicacaoVerbasRubrica
		Inherits ActiveRecord(Of PlanoAplicacaoVerbasRubrica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first, then applies inherited defaults, then calls MarkNew so a later
		''' save inserts a new PlanoAplicacaoVerbasRubricas row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips defaults entirely, and passing True calls ForceDefaults.
		''' SetDefaults, which the parameterless constructor uses, is not called on either path.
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
		''' Fetches the row whose PK_PlanoAplicacaoVerbasRubrica equals keyID. Because that key is
		''' the last column added, its position in Schema.Columns is 6, not 0.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against the ColumnName strings registered in GetTableSchema. Pass
		''' a Columns constant such as Columns.Fk_PlanoAplicacaoVerbas, whose value is
		''' "FK_PlanoAplicacaoVerbas", rather than the property name.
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
		''' Triggers the one-time build when BaseSchema is Nothing. Callers that never construct an
		''' instance, such as CreateQuery, still get a populated schema.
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
		''' Guarded by IsSchemaInitialized, so the columns are built once and shared by every
		''' instance. The seven Add calls run in a fixed order that the typed accessors rely on by
		''' index: FK_Rubrica is 0, Descricao is 1, the three Double columns are 2 to 4,
		''' FK_PlanoAplicacaoVerbas is 5 and the primary key is 6. Adding a column anywhere except
		''' at the end shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must resolve to a configured SubSonic provider, and it must
				' match the name passed to AddSchema at the end of this method.
				Dim schema As New TableSchema.Table("PlanoAplicacaoVerbasRubricas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Rubrica As New TableSchema.TableColumn(schema)
				colvarFk_Rubrica.ColumnName = "FK_Rubrica"
				colvarFk_Rubrica.DataType = DbType.Int32
				colvarFk_Rubrica.MaxLength = 0
				colvarFk_Rubrica.AutoIncrement = False
				colvarFk_Rubrica.IsNullable = True
				colvarFk_Rubrica.IsPrimaryKey = False
				colvarFk_Rubrica.IsForeignKey = False
				colvarFk_Rubrica.IsReadOnly = False
				schema.Columns.Add(colvarFk_Rubrica)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' RequisitadoAcumulado, DispendidoAcumulado and EncargosMes are all declared
				' Double and nullable, which is why their properties below map a null to 0.
				Dim colvarRequisitadoAcumulado As New TableSchema.TableColumn(schema)
				colvarRequisitadoAcumulado.ColumnName = "RequisitadoAcumulado"
				colvarRequisitadoAcumulado.DataType = DbType.Double
				colvarRequisitadoAcumulado.MaxLength = 0
				colvarRequisitadoAcumulado.AutoIncrement = False
				colvarRequisitadoAcumulado.IsNullable = True
				colvarRequisitadoAcumulado.IsPrimaryKey = False
				colvarRequisitadoAcumulado.IsForeignKey = False
				colvarRequisitadoAcumulado.IsReadOnly = False
				schema.Columns.Add(colvarRequisitadoAcumulado)

				Dim colvarDispendidoAcumulado As New TableSchema.TableColumn(schema)
				colvarDispendidoAcumulado.ColumnName = "DispendidoAcumulado"
				colvarDispendidoAcumulado.DataType = DbType.Double
				colvarDispendidoAcumulado.MaxLength = 0
				colvarDispendidoAcumulado.AutoIncrement = False
				colvarDispendidoAcumulado.IsNullable = True
				colvarDispendidoAcumulado.IsPrimaryKey = False
				colvarDispendidoAcumulado.IsForeignKey = False
				colvarDispendidoAcumulado.IsReadOnly = False
				schema.Columns.Add(colvarDispendidoAcumulado)

				Dim colvarEncargosMes As New TableSchema.TableColumn(schema)
				colvarEncargosMes.ColumnName = "EncargosMes"
				colvarEncargosMes.DataType = DbType.Double
				colvarEncargosMes.MaxLength = 0
				colvarEncargosMes.AutoIncrement = False
				colvarEncargosMes.IsNullable = True
				colvarEncargosMes.IsPrimaryKey = False
				colvarEncargosMes.IsForeignKey = False
				colvarEncargosMes.IsReadOnly = False
				schema.Columns.Add(colvarEncargosMes)

				Dim colvarFk_PlanoAplicacaoVerbas As New TableSchema.TableColumn(schema)
				colvarFk_PlanoAplicacaoVerbas.ColumnName = "FK_PlanoAplicacaoVerbas"
				colvarFk_PlanoAplicacaoVerbas.DataType = DbType.Int32
				colvarFk_PlanoAplicacaoVerbas.MaxLength = 0
				colvarFk_PlanoAplicacaoVerbas.AutoIncrement = False
				colvarFk_PlanoAplicacaoVerbas.IsNullable = True
				colvarFk_PlanoAplicacaoVerbas.IsPrimaryKey = False
				colvarFk_PlanoAplicacaoVerbas.IsForeignKey = False
				colvarFk_PlanoAplicacaoVerbas.IsReadOnly = False
				schema.Columns.Add(colvarFk_PlanoAplicacaoVerbas)

				' The primary key is added last. It is auto-increment and non-nullable, so the
				' database assigns its value on insert.
				Dim colvarPk_PlanoAplicacaoVerbasRubrica As New TableSchema.TableColumn(schema)
				colvarPk_PlanoAplicacaoVerbasRubrica.ColumnName = "PK_PlanoAplicacaoVerbasRubrica"
				colvarPk_PlanoAplicacaoVerbasRubrica.DataType = DbType.Int32
				colvarPk_PlanoAplicacaoVerbasRubrica.MaxLength = 0
				colvarPk_PlanoAplicacaoVerbasRubrica.AutoIncrement = True
				colvarPk_PlanoAplicacaoVerbasRubrica.IsNullable = False
				colvarPk_PlanoAplicacaoVerbasRubrica.IsPrimaryKey = True
				colvarPk_PlanoAplicacaoVerbasRubrica.IsForeignKey = False
				colvarPk_PlanoAplicacaoVerbasRubrica.IsReadOnly = False
				schema.Columns.Add(colvarPk_PlanoAplicacaoVerbasRubrica)

				' From here the Schema property returns this definition, and the provider holds it
				' under the table name passed to AddSchema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PlanoAplicacaoVerbasRubricas", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema rather than BaseSchema guarantees the schema is built before the Query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Rubrica")> _
		Public Property Fk_Rubrica() As Integer
			Get
				' Null reads as 0. A caller who needs to know whether an FK_Rubrica value was
				' stored must check Fk_RubricaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Rubrica, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting False clears the column to Nothing. Setting True on a
		''' null column writes 0, and on a non-null column changes nothing, so a stored 12 stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_RubricaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Rubrica)
				If Not value Then
					SetColumnValue(Columns.Fk_Rubrica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Rubrica, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Returned exactly as GetColumnValue gives it, with no substitute for null, unlike
				' the numeric properties.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("RequisitadoAcumulado")> _
		Public Property RequisitadoAcumulado() As Double
			Get
				' A null amount reads as 0.0, so any sum of RequisitadoAcumulado over several rows
				' counts a null row as zero.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RequisitadoAcumulado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RequisitadoAcumulado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RequisitadoAcumuladoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RequisitadoAcumulado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As with the Integer columns, setting True on a null amount writes 0. The value
				' read back is then 0.0, and RequisitadoAcumuladoHasValue reports True.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RequisitadoAcumulado)
				If Not value Then
					SetColumnValue(Columns.RequisitadoAcumulado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RequisitadoAcumulado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DispendidoAcumulado")> _
		Public Property DispendidoAcumulado() As Double
			Get
				' Same null-to-0.0 mapping; DispendidoAcumuladoHasValue distinguishes a stored 0.0
				' from a null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DispendidoAcumulado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DispendidoAcumulado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DispendidoAcumuladoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DispendidoAcumulado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DispendidoAcumulado)
				If Not value Then
					SetColumnValue(Columns.DispendidoAcumulado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DispendidoAcumulado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("EncargosMes")> _
		Public Property EncargosMes() As Double
			Get
				' Same null-to-0.0 mapping as the other two Double columns; EncargosMesHasValue
				' separates the two cases.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EncargosMes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.EncargosMes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EncargosMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.EncargosMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.EncargosMes)
				If Not value Then
					SetColumnValue(Columns.EncargosMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncargosMes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PlanoAplicacaoVerbas")> _
		Public Property Fk_PlanoAplicacaoVerbas() As Integer
			Get
				' Null reads as 0. Setting Fk_PlanoAplicacaoVerbasHasValue to True on a null
				' column also writes 0, after which both properties report a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanoAplicacaoVerbas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PlanoAplicacaoVerbas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PlanoAplicacaoVerbasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanoAplicacaoVerbas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PlanoAplicacaoVerbas)
				If Not value Then
					SetColumnValue(Columns.Fk_PlanoAplicacaoVerbas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PlanoAplicacaoVerbas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_PlanoAplicacaoVerbasRubrica")> _
		Public Property Pk_PlanoAplicacaoVerbasRubrica() As Integer
			Get
				' Plain Integer read with no null check, matching the non-nullable declaration of
				' the primary key.
				Return GetColumnValue(Of Integer)(Columns.Pk_PlanoAplicacaoVerbasRubrica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PlanoAplicacaoVerbasRubrica, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes here mirror the Add order in GetTableSchema, starting with FK_Rubrica at 0.
		''' </summary>
		Public Shared ReadOnly Property Fk_RubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property RequisitadoAcumuladoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DispendidoAcumuladoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EncargosMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PlanoAplicacaoVerbasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, because the primary key is the seventh and last column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_PlanoAplicacaoVerbasRubricaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name strings shared by every GetColumnValue and SetColumnValue call
		''' above. They must equal the ColumnName values in GetTableSchema, for example "FK_Rubrica"
		''' with upper-case FK. Removing x would not compile, because a VB Structure must have at
		''' least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Rubrica As String = "FK_Rubrica"
			Public Shared Descricao As String = "Descricao"
			Public Shared RequisitadoAcumulado As String = "RequisitadoAcumulado"
			Public Shared DispendidoAcumulado As String = "DispendidoAcumulado"
			Public Shared EncargosMes As String = "EncargosMes"
			Public Shared Fk_PlanoAplicacaoVerbas As String = "FK_PlanoAplicacaoVerbas"
			Public Shared Pk_PlanoAplicacaoVerbasRubrica As String = "PK_PlanoAplicacaoVerbasRubrica"
		End Structure
#End Region
	End Class
End Namespace
