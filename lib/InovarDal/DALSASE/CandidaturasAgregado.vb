Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_CandidaturasAgregados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CandidaturasAgregado
		Inherits ActiveRecord(Of CandidaturasAgregado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved row. The schema is set up first so that SetDefaults has column
		''' metadata to fill. MarkNew then flags the record so that a later save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all and every column
		''' starts unset. When it is True, ForceDefaults runs instead of the InitSetDefaults path
		''' that the other constructors take.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A single wrapper around SetDefaults, shared by the parameterless, key and column
		''' constructors. It always runs after SetSQLProps, so the schema is already in place when
		''' defaults are filled.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_CandidaturasAgregado. Defaults are set
		''' before the load, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any one column. columnName should be one of the strings in the Columns
		''' structure, for example Columns.Fk_Candidatura, because those equal the ColumnName values
		''' registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only forwards to GetTableSchema, which does
		''' nothing once IsSchemaInitialized is true, so repeated calls do no rebuilding.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema has not been set yet, it triggers the build in
		''' GetTableSchema. This lets shared members such as CreateQuery and the typed column
		''' properties work before any instance has been constructed.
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
		''' Builds the metadata for dbo.S_CandidaturasAgregados once, guarded by
		''' IsSchemaInitialized. It then stores the result in BaseSchema and registers it with the
		''' SubSonicProviderSase provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_CandidaturasAgregados", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is AutoIncrement and not nullable, so its value is produced by
				' the database when the row is inserted.
				Dim colvarPk_CandidaturasAgregado As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturasAgregado.ColumnName = "PK_CandidaturasAgregado"
				colvarPk_CandidaturasAgregado.DataType = DbType.Int32
				colvarPk_CandidaturasAgregado.MaxLength = 0
				colvarPk_CandidaturasAgregado.AutoIncrement = True
				colvarPk_CandidaturasAgregado.IsNullable = False
				colvarPk_CandidaturasAgregado.IsPrimaryKey = True
				colvarPk_CandidaturasAgregado.IsForeignKey = False
				colvarPk_CandidaturasAgregado.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturasAgregado)

				' Columns are added in a fixed order, and the typed column properties further down
				' read them back by position. Inserting or reordering an Add call shifts every
				' Columns(n) index; for example, ColectaLiquida is index 1 because it is the
				' second column added.
				Dim colvarColectaLiquida As New TableSchema.TableColumn(schema)
				colvarColectaLiquida.ColumnName = "ColectaLiquida"
				colvarColectaLiquida.DataType = DbType.Decimal
				colvarColectaLiquida.MaxLength = 0
				colvarColectaLiquida.AutoIncrement = False
				colvarColectaLiquida.IsNullable = True
				colvarColectaLiquida.IsPrimaryKey = False
				colvarColectaLiquida.IsForeignKey = False
				colvarColectaLiquida.IsReadOnly = False
				schema.Columns.Add(colvarColectaLiquida)

				Dim colvarDeducoesColecta As New TableSchema.TableColumn(schema)
				colvarDeducoesColecta.ColumnName = "DeducoesColecta"
				colvarDeducoesColecta.DataType = DbType.Decimal
				colvarDeducoesColecta.MaxLength = 0
				colvarDeducoesColecta.AutoIncrement = False
				colvarDeducoesColecta.IsNullable = True
				colvarDeducoesColecta.IsPrimaryKey = False
				colvarDeducoesColecta.IsForeignKey = False
				colvarDeducoesColecta.IsReadOnly = False
				schema.Columns.Add(colvarDeducoesColecta)

				' A nullable foreign key to S_Candidaturas, so a row here can be stored without
				' any candidature reference.
				Dim colvarFk_Candidatura As New TableSchema.TableColumn(schema)
				colvarFk_Candidatura.ColumnName = "FK_Candidatura"
				colvarFk_Candidatura.DataType = DbType.Int32
				colvarFk_Candidatura.MaxLength = 0
				colvarFk_Candidatura.AutoIncrement = False
				colvarFk_Candidatura.IsNullable = True
				colvarFk_Candidatura.IsPrimaryKey = False
				colvarFk_Candidatura.IsForeignKey = True
				colvarFk_Candidatura.IsReadOnly = False
				colvarFk_Candidatura.ForeignKeyTableName = "S_Candidaturas"
				schema.Columns.Add(colvarFk_Candidatura)

				' A nullable foreign key to S_Parentescoes, declared the same way as
				' FK_Candidatura.
				Dim colvarFk_Parentesco As New TableSchema.TableColumn(schema)
				colvarFk_Parentesco.ColumnName = "FK_Parentesco"
				colvarFk_Parentesco.DataType = DbType.Int32
				colvarFk_Parentesco.MaxLength = 0
				colvarFk_Parentesco.AutoIncrement = False
				colvarFk_Parentesco.IsNullable = True
				colvarFk_Parentesco.IsPrimaryKey = False
				colvarFk_Parentesco.IsForeignKey = True
				colvarFk_Parentesco.IsReadOnly = False
				colvarFk_Parentesco.ForeignKeyTableName = "S_Parentescoes"
				schema.Columns.Add(colvarFk_Parentesco)

				' MaxLength is 0 here just as on the numeric columns, so this schema declares no
				' length limit for Nome.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarNumProcessoIrmao As New TableSchema.TableColumn(schema)
				colvarNumProcessoIrmao.ColumnName = "NumProcessoIrmao"
				colvarNumProcessoIrmao.DataType = DbType.Int32
				colvarNumProcessoIrmao.MaxLength = 0
				colvarNumProcessoIrmao.AutoIncrement = False
				colvarNumProcessoIrmao.IsNullable = True
				colvarNumProcessoIrmao.IsPrimaryKey = False
				colvarNumProcessoIrmao.IsForeignKey = False
				colvarNumProcessoIrmao.IsReadOnly = False
				schema.Columns.Add(colvarNumProcessoIrmao)

				Dim colvarRAnualNaoSujeitoIRS As New TableSchema.TableColumn(schema)
				colvarRAnualNaoSujeitoIRS.ColumnName = "RAnualNaoSujeitoIRS"
				colvarRAnualNaoSujeitoIRS.DataType = DbType.Decimal
				colvarRAnualNaoSujeitoIRS.MaxLength = 0
				colvarRAnualNaoSujeitoIRS.AutoIncrement = False
				colvarRAnualNaoSujeitoIRS.IsNullable = True
				colvarRAnualNaoSujeitoIRS.IsPrimaryKey = False
				colvarRAnualNaoSujeitoIRS.IsForeignKey = False
				colvarRAnualNaoSujeitoIRS.IsReadOnly = False
				schema.Columns.Add(colvarRAnualNaoSujeitoIRS)

				Dim colvarRAnualSujeitoIRS As New TableSchema.TableColumn(schema)
				colvarRAnualSujeitoIRS.ColumnName = "RAnualSujeitoIRS"
				colvarRAnualSujeitoIRS.DataType = DbType.Decimal
				colvarRAnualSujeitoIRS.MaxLength = 0
				colvarRAnualSujeitoIRS.AutoIncrement = False
				colvarRAnualSujeitoIRS.IsNullable = True
				colvarRAnualSujeitoIRS.IsPrimaryKey = False
				colvarRAnualSujeitoIRS.IsForeignKey = False
				colvarRAnualSujeitoIRS.IsReadOnly = False
				schema.Columns.Add(colvarRAnualSujeitoIRS)

				' BaseSchema is assigned only after all nine columns have been added, so it is
				' either Nothing or holds the complete column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_CandidaturasAgregados", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table metadata is built first if
		''' needed before the Query is bound to it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CandidaturasAgregado")> _
		Public Property Pk_CandidaturasAgregado() As Integer
			Get
				' The primary key is read as a plain Integer, unlike the other numeric columns,
				' which are read through Nullable wrappers.
				Return GetColumnValue(Of Integer)(Columns.Pk_CandidaturasAgregado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturasAgregado, value)
			End Set
		End Property

		<XmlAttribute("ColectaLiquida")> _
		Public Property ColectaLiquida() As Decimal
			Get
				' A database NULL is returned as 0, so this property cannot tell NULL from a
				' stored zero; ColectaLiquidaHasValue makes that distinction.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ColectaLiquida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				' Assigning any Decimal, including 0, stores a non-null value. The only way to
				' store NULL is to set ColectaLiquidaHasValue to False.
				SetColumnValue(Columns.ColectaLiquida, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a NULL column is serialized as the value
		''' attribute 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ColectaLiquidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ColectaLiquida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, so an existing value is kept. Example: stored 12.5, set True,
				' the value stays 12.5; stored NULL, set True, it becomes 0; then set False, the
				' column is NULL and ColectaLiquida still reads 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ColectaLiquida)
				If Not value Then
					SetColumnValue(Columns.ColectaLiquida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColectaLiquida, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeducoesColecta")> _
		Public Property DeducoesColecta() As Decimal
			Get
				' Same NULL-to-0 rule as ColectaLiquida; DeducoesColectaHasValue tells the two
				' cases apart.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DeducoesColecta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.DeducoesColecta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeducoesColectaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.DeducoesColecta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same clear-or-fill rule as the other HasValue setters: False clears the column
				' to NULL, and True fills it with 0 only when it is NULL.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.DeducoesColecta)
				If Not value Then
					SetColumnValue(Columns.DeducoesColecta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeducoesColecta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				' A NULL foreign key reads as 0. Use Fk_CandidaturaHasValue to learn whether a
				' reference is actually stored, rather than comparing this value with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Setting 0 stores the number 0, not NULL.
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores 0 as the key value, and True on a column that
				' already has a value leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Parentesco")> _
		Public Property Fk_Parentesco() As Integer
			Get
				' NULL reads as 0, the same pattern as Fk_Candidatura; Fk_ParentescoHasValue tells
				' a missing reference from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Parentesco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ParentescoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Parentesco)
				If Not value Then
					SetColumnValue(Columns.Fk_Parentesco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Parentesco, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				' Returned exactly as GetColumnValue gives it. Unlike the numeric columns, Nome
				' gets no substitute value and has no matching HasValue flag.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("NumProcessoIrmao")> _
		Public Property NumProcessoIrmao() As Integer
			Get
				' NULL reads as 0; NumProcessoIrmaoHasValue distinguishes NULL from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumProcessoIrmao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumProcessoIrmao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumProcessoIrmaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumProcessoIrmao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumProcessoIrmao)
				If Not value Then
					SetColumnValue(Columns.NumProcessoIrmao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumProcessoIrmao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RAnualNaoSujeitoIRS")> _
		Public Property RAnualNaoSujeitoIRS() As Decimal
			Get
				' Follows the same Decimal pattern as ColectaLiquida: a NULL column reads as 0,
				' and RAnualNaoSujeitoIRSHasValue reports whether a value is stored.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualNaoSujeitoIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.RAnualNaoSujeitoIRS, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RAnualNaoSujeitoIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualNaoSujeitoIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualNaoSujeitoIRS)
				If Not value Then
					SetColumnValue(Columns.RAnualNaoSujeitoIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RAnualNaoSujeitoIRS, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RAnualSujeitoIRS")> _
		Public Property RAnualSujeitoIRS() As Decimal
			Get
				' Same pattern again: a NULL column reads as 0, and RAnualSujeitoIRSHasValue
				' reports whether a value is stored.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualSujeitoIRS)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.RAnualSujeitoIRS, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RAnualSujeitoIRSHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualSujeitoIRS) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.RAnualSujeitoIRS)
				If Not value Then
					SetColumnValue(Columns.RAnualSujeitoIRS, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RAnualSujeitoIRS, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index into Schema.Columns by position, 0 through 8. Each
		''' index must match the Add order in GetTableSchema; the name is never checked.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturasAgregadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ColectaLiquidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeducoesColectaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_Candidatura because it is the fourth column added. If another
				' column were added before it, this property would return that other column
				' instead.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ParentescoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumProcessoIrmaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property RAnualNaoSujeitoIRSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property RAnualSujeitoIRSColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last of the nine columns. Reading Schema builds the metadata if
				' needed, so these accessors work before any instance exists.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as strings, passed to GetColumnValue, SetColumnValue and LoadByParam. Each
		''' value must equal the ColumnName given in GetTableSchema, including the upper-case PK_
		''' and FK_ prefixes, which differ from the member names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' provides it. The shared names are used without creating an instance.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CandidaturasAgregado As String = "PK_CandidaturasAgregado"
			Public Shared ColectaLiquida As String = "ColectaLiquida"
			Public Shared DeducoesColecta As String = "DeducoesColecta"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
			Public Shared Fk_Parentesco As String = "FK_Parentesco"
			Public Shared Nome As String = "Nome"
			Public Shared NumProcessoIrmao As String = "NumProcessoIrmao"
			Public Shared RAnualNaoSujeitoIRS As String = "RAnualNaoSujeitoIRS"
			Public Shared RAnualSujeitoIRS As String = "RAnualSujeitoIRS"
		End Structure
#End Region
	End Class
End Namespace
