Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ManualEscolarAnoLetivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ManualEscolarAnoLetivo
		Inherits ActiveRecord(Of ManualEscolarAnoLetivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of dbo.D_ManualEscolarAnoLetivo, through the SubSonicProviderIdentificacao
		''' provider, onto a SubSonic ActiveRecord that ties a D_ManualEscolar row to D_AnoEscolar
		''' and D_EscolaAgrupamento rows, with an AnoLectivo number, a Double Preco, Profissional,
		''' Recorrente and Ativo flags and a UnidadesIniciais count. Every constructor runs
		''' SetSQLProps first so the shared metadata exists before defaults, MarkNew or a load.
		''' Apart from the key every column is nullable, and each is exposed as a value property
		''' that turns NULL into 0 or False plus a HasValue property that reads and sets the NULL
		''' state. Properties use the names in Columns and the static accessors use positions, both
		''' fixed by GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only constructor that can skip SetDefaults: ForceDefaults runs when useDatabaseDefaults
		''' is True, nothing runs when False, and MarkNew follows in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the other three constructors so each applies SetDefaults after SetSQLProps and
		''' before MarkNew or a load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ManualEscolarAnoLetivo equals keyID; no MarkNew here, unlike the
		''' constructors that create records.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column; a name from Columns, for example Columns.Fk_ManualEscolar
		''' holding "FK_ManualEscolar", matches the spelling the schema registers.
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
		''' Returns BaseSchema, first building it through SetSQLProps when it is still Nothing, so
		''' CreateQuery and the column accessors do not depend on an instance having been created.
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
			' After IsSchemaInitialized is set, repeat calls from constructors and Schema skip the
			' build and keep the existing BaseSchema.
			If Not IsSchemaInitialized Then
				' The provider named here is the same one AddSchema registers the table with
				' below; renaming one without the other would build and register the table on
				' different providers.
				Dim schema As New TableSchema.Table("D_ManualEscolarAnoLetivo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Ten columns are added in the order the Typed Columns accessors assume, index 0
				' for this key through index 9 for Ativo.
				Dim colvarPk_ManualEscolarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarPk_ManualEscolarAnoLetivo.ColumnName = "PK_ManualEscolarAnoLetivo"
				colvarPk_ManualEscolarAnoLetivo.DataType = DbType.Int32
				colvarPk_ManualEscolarAnoLetivo.MaxLength = 0
				colvarPk_ManualEscolarAnoLetivo.AutoIncrement = True
				colvarPk_ManualEscolarAnoLetivo.IsNullable = False
				colvarPk_ManualEscolarAnoLetivo.IsPrimaryKey = True
				colvarPk_ManualEscolarAnoLetivo.IsForeignKey = False
				colvarPk_ManualEscolarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_ManualEscolarAnoLetivo)

				' AnoLectivo is a plain nullable Int32, not a foreign key, unlike the three FK_
				' columns that follow it.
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

				' Nullable reference to D_AnoEscolar; the metadata records only the target table
				' name, not the referenced column.
				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = True
				colvarFk_AnoEscolar.IsReadOnly = False
				colvarFk_AnoEscolar.ForeignKeyTableName = "D_AnoEscolar"
				schema.Columns.Add(colvarFk_AnoEscolar)

				' Nullable reference to D_EscolaAgrupamento, added fourth so it sits at index 3.
				Dim colvarFk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarFk_EscolaAgrupamento.ColumnName = "FK_EscolaAgrupamento"
				colvarFk_EscolaAgrupamento.DataType = DbType.Int32
				colvarFk_EscolaAgrupamento.MaxLength = 0
				colvarFk_EscolaAgrupamento.AutoIncrement = False
				colvarFk_EscolaAgrupamento.IsNullable = True
				colvarFk_EscolaAgrupamento.IsPrimaryKey = False
				colvarFk_EscolaAgrupamento.IsForeignKey = True
				colvarFk_EscolaAgrupamento.IsReadOnly = False
				colvarFk_EscolaAgrupamento.ForeignKeyTableName = "D_EscolaAgrupamento"
				schema.Columns.Add(colvarFk_EscolaAgrupamento)

				' Points at D_ManualEscolar, the same table the ManualEscolar record class wraps
				' and registers with this provider.
				Dim colvarFk_ManualEscolar As New TableSchema.TableColumn(schema)
				colvarFk_ManualEscolar.ColumnName = "FK_ManualEscolar"
				colvarFk_ManualEscolar.DataType = DbType.Int32
				colvarFk_ManualEscolar.MaxLength = 0
				colvarFk_ManualEscolar.AutoIncrement = False
				colvarFk_ManualEscolar.IsNullable = True
				colvarFk_ManualEscolar.IsPrimaryKey = False
				colvarFk_ManualEscolar.IsForeignKey = True
				colvarFk_ManualEscolar.IsReadOnly = False
				colvarFk_ManualEscolar.ForeignKeyTableName = "D_ManualEscolar"
				schema.Columns.Add(colvarFk_ManualEscolar)

				' Preco is a Double like ManualEscolar.PrecoReferencia, so both price properties
				' share the NULL-as-0 reading.
				Dim colvarPreco As New TableSchema.TableColumn(schema)
				colvarPreco.ColumnName = "Preco"
				colvarPreco.DataType = DbType.Double
				colvarPreco.MaxLength = 0
				colvarPreco.AutoIncrement = False
				colvarPreco.IsNullable = True
				colvarPreco.IsPrimaryKey = False
				colvarPreco.IsForeignKey = False
				colvarPreco.IsReadOnly = False
				schema.Columns.Add(colvarPreco)

				' Profissional, Recorrente and Ativo are all nullable Booleans, each read as False
				' when NULL.
				Dim colvarProfissional As New TableSchema.TableColumn(schema)
				colvarProfissional.ColumnName = "Profissional"
				colvarProfissional.DataType = DbType.Boolean
				colvarProfissional.MaxLength = 0
				colvarProfissional.AutoIncrement = False
				colvarProfissional.IsNullable = True
				colvarProfissional.IsPrimaryKey = False
				colvarProfissional.IsForeignKey = False
				colvarProfissional.IsReadOnly = False
				schema.Columns.Add(colvarProfissional)

				Dim colvarRecorrente As New TableSchema.TableColumn(schema)
				colvarRecorrente.ColumnName = "Recorrente"
				colvarRecorrente.DataType = DbType.Boolean
				colvarRecorrente.MaxLength = 0
				colvarRecorrente.AutoIncrement = False
				colvarRecorrente.IsNullable = True
				colvarRecorrente.IsPrimaryKey = False
				colvarRecorrente.IsForeignKey = False
				colvarRecorrente.IsReadOnly = False
				schema.Columns.Add(colvarRecorrente)

				' Nullable Int32 count, read as 0 when NULL.
				Dim colvarUnidadesIniciais As New TableSchema.TableColumn(schema)
				colvarUnidadesIniciais.ColumnName = "UnidadesIniciais"
				colvarUnidadesIniciais.DataType = DbType.Int32
				colvarUnidadesIniciais.MaxLength = 0
				colvarUnidadesIniciais.AutoIncrement = False
				colvarUnidadesIniciais.IsNullable = True
				colvarUnidadesIniciais.IsPrimaryKey = False
				colvarUnidadesIniciais.IsForeignKey = False
				colvarUnidadesIniciais.IsReadOnly = False
				schema.Columns.Add(colvarUnidadesIniciais)

				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				' Stored in the shared BaseSchema of ActiveRecord(Of ManualEscolarAnoLetivo) and
				' then registered under D_ManualEscolarAnoLetivo; the Schema property returns this
				' same object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_ManualEscolarAnoLetivo", schema)
			End If
		End Sub

		''' <summary>
		''' New SubSonic Query bound to this table; Schema builds the metadata first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ManualEscolarAnoLetivo")> _
		Public Property Pk_ManualEscolarAnoLetivo() As Integer
			Get
				' Read as plain Integer because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ManualEscolarAnoLetivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ManualEscolarAnoLetivo, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' NULL is returned as 0; AnoLectivoHasValue is the way to tell NULL from a stored
				' 0.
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
		''' False writes NULL; True writes 0 only when the column is NULL. Example: AnoLectivo
		''' holding 5, set True, stays 5; holding NULL, set True, becomes 0.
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

		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				' NULL becomes 0 here; because 0 is returned for a missing link, check
				' Fk_AnoEscolarHasValue before treating the result as a D_AnoEscolar key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL handling as the other HasValue properties: False clears FK_AnoEscolar, True
		''' fills only a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EscolaAgrupamento")> _
		Public Property Fk_EscolaAgrupamento() As Integer
			Get
				' A missing FK_EscolaAgrupamento reads as 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
			End Set
		End Property

		''' <summary>
		''' True keeps a stored link such as 3 and turns NULL into 0; False sets NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaAgrupamento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ManualEscolar")> _
		Public Property Fk_ManualEscolar() As Integer
			Get
				' A NULL manual link reads as 0; Fk_ManualEscolarHasValue reports whether the
				' column holds a value at all.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ManualEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ManualEscolar, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_ManualEscolar to NULL; True stores 0 only if it was NULL, leaving an
		''' existing link untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ManualEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ManualEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ManualEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_ManualEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ManualEscolar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Preco")> _
		Public Property Preco() As Double
			Get
				' A NULL price is returned as 0, the same value PrecoHasValue stores when set True
				' on a NULL column.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Preco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Preco, value)
			End Set
		End Property

		''' <summary>
		''' Example: Preco NULL, set True, the column is given 0; Preco 9.5, set True, stays 9.5;
		''' set False in either case, NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property PrecoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Preco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Preco)
				If Not value Then
					SetColumnValue(Columns.Preco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Preco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Profissional")> _
		Public Property Profissional() As Boolean
			Get
				' NULL reads as False, so an unset flag and a stored False look the same here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Profissional, value)
			End Set
		End Property

		''' <summary>
		''' Turning HasValue on for a NULL flag stores False, never True; False clears it to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Profissional)
				If Not value Then
					SetColumnValue(Columns.Profissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Profissional, False)
				End If
			End Set
		End Property

		<XmlAttribute("Recorrente")> _
		Public Property Recorrente() As Boolean
			Get
				' Same three-state mapping as Profissional: True, False, or NULL shown as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recorrente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Recorrente, value)
			End Set
		End Property

		''' <summary>
		''' True fills NULL with False and leaves a stored True or False alone; False clears to
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property RecorrenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Recorrente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Recorrente)
				If Not value Then
					SetColumnValue(Columns.Recorrente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Recorrente, False)
				End If
			End Set
		End Property

		<XmlAttribute("UnidadesIniciais")> _
		Public Property UnidadesIniciais() As Integer
			Get
				' A NULL count reads as 0, the same as a stored count of 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.UnidadesIniciais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.UnidadesIniciais, value)
			End Set
		End Property

		''' <summary>
		''' Set True on NULL to store 0 units; an existing count such as 20 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property UnidadesIniciaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.UnidadesIniciais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.UnidadesIniciais)
				If Not value Then
					SetColumnValue(Columns.UnidadesIniciais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UnidadesIniciais, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' NULL reads as False, so a row with no Ativo value looks inactive to callers of
				' this property.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL for Ativo; True stores False only when it was NULL, so enabling
		''' HasValue does not activate the row.
		''' </summary>
		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional accessors: each index matches the Add order in GetTableSchema, from 0 for the
		''' key to 9 for Ativo.
		''' </summary>
		Public Shared ReadOnly Property Pk_ManualEscolarAnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is FK_ManualEscolar, the fifth column added, after the key, AnoLectivo,
		''' FK_AnoEscolar and FK_EscolaAgrupamento.
		''' </summary>
		Public Shared ReadOnly Property Fk_ManualEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property RecorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property UnidadesIniciaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is Ativo, the tenth and last column added.
		''' </summary>
		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by every property accessor; the PK_ and FK_ spellings must
		''' match GetTableSchema, while property and XML attribute names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ManualEscolarAnoLetivo As String = "PK_ManualEscolarAnoLetivo"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared Fk_EscolaAgrupamento As String = "FK_EscolaAgrupamento"
			Public Shared Fk_ManualEscolar As String = "FK_ManualEscolar"
			Public Shared Preco As String = "Preco"
			Public Shared Profissional As String = "Profissional"
			Public Shared Recorrente As String = "Recorrente"
			Public Shared UnidadesIniciais As String = "UnidadesIniciais"
			Public Shared Ativo As String = "Ativo"
		End Structure
#End Region
	End Class
End Namespace
