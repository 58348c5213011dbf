Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaOrcamentos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaOrcamento
		Inherits ActiveRecord(Of TabelaOrcamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is built first because the default-setting and MarkNew
		''' steps that follow work against the columns it registers. MarkNew flags the instance as
		''' not yet stored, so a later Save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so no
		''' defaults are applied to any column. With True, ForceDefaults applies the database-side
		''' defaults in place of the in-code SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so the parameterless, key and column/value constructors share one
		''' defaults step; the Boolean constructor goes around it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, Id. Defaults are set before the load, and
		''' MarkNew is not called here, unlike in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass one of the Columns strings, for example
		''' Columns.Ordem, because those match the ColumnName values registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this. Repeat calls only cost the IsSchemaInitialized check,
		''' because GetTableSchema builds nothing once that flag is set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared members such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Builds the table description only while IsSchemaInitialized is false. It binds the table
		''' to the SubSonicProviderVencimentos provider and the dbo schema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaOrcamentos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes each column's index. PorDefeitoNoVencimento is
				' added first, so it is Schema.Columns(0), which PorDefeitoNoVencimentoColumn
				' reads. Inserting or reordering a column here shifts every index used in the
				' Typed Columns region.
				Dim colvarPorDefeitoNoVencimento As New TableSchema.TableColumn(schema)
				colvarPorDefeitoNoVencimento.ColumnName = "PorDefeitoNoVencimento"
				colvarPorDefeitoNoVencimento.DataType = DbType.Boolean
				colvarPorDefeitoNoVencimento.MaxLength = 0
				colvarPorDefeitoNoVencimento.AutoIncrement = False
				colvarPorDefeitoNoVencimento.IsNullable = True
				colvarPorDefeitoNoVencimento.IsPrimaryKey = False
				colvarPorDefeitoNoVencimento.IsForeignKey = False
				colvarPorDefeitoNoVencimento.IsReadOnly = False
				schema.Columns.Add(colvarPorDefeitoNoVencimento)

				' Id is the only primary key; it is auto-incremented and non-nullable, so
				' LoadByKey resolves keyID against it. As the second column added, it sits at
				' index 1.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarTipoClassificacao As New TableSchema.TableColumn(schema)
				colvarTipoClassificacao.ColumnName = "TipoClassificacao"
				colvarTipoClassificacao.DataType = DbType.Int32
				colvarTipoClassificacao.MaxLength = 0
				colvarTipoClassificacao.AutoIncrement = False
				colvarTipoClassificacao.IsNullable = True
				colvarTipoClassificacao.IsPrimaryKey = False
				colvarTipoClassificacao.IsForeignKey = False
				colvarTipoClassificacao.IsReadOnly = False
				schema.Columns.Add(colvarTipoClassificacao)

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' Designacao, Abreviatura and ClassificacaoEcon are nullable strings. Their
				' properties below pass the stored value through with no substitute default and
				' have no HasValue companion.
				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarClassificacaoEcon As New TableSchema.TableColumn(schema)
				colvarClassificacaoEcon.ColumnName = "ClassificacaoEcon"
				colvarClassificacaoEcon.DataType = DbType.String
				colvarClassificacaoEcon.MaxLength = 0
				colvarClassificacaoEcon.AutoIncrement = False
				colvarClassificacaoEcon.IsNullable = True
				colvarClassificacaoEcon.IsPrimaryKey = False
				colvarClassificacaoEcon.IsForeignKey = False
				colvarClassificacaoEcon.IsReadOnly = False
				schema.Columns.Add(colvarClassificacaoEcon)

				Dim colvarPrivado As New TableSchema.TableColumn(schema)
				colvarPrivado.ColumnName = "Privado"
				colvarPrivado.DataType = DbType.Boolean
				colvarPrivado.MaxLength = 0
				colvarPrivado.AutoIncrement = False
				colvarPrivado.IsNullable = True
				colvarPrivado.IsPrimaryKey = False
				colvarPrivado.IsForeignKey = False
				colvarPrivado.IsReadOnly = False
				schema.Columns.Add(colvarPrivado)

				Dim colvarRetroactivo As New TableSchema.TableColumn(schema)
				colvarRetroactivo.ColumnName = "Retroactivo"
				colvarRetroactivo.DataType = DbType.Boolean
				colvarRetroactivo.MaxLength = 0
				colvarRetroactivo.AutoIncrement = False
				colvarRetroactivo.IsNullable = True
				colvarRetroactivo.IsPrimaryKey = False
				colvarRetroactivo.IsForeignKey = False
				colvarRetroactivo.IsReadOnly = False
				schema.Columns.Add(colvarRetroactivo)

				' Once BaseSchema is assigned, the Schema property stops calling SetSQLProps and
				' returns this table. AddSchema then records the table with the provider under the
				' same name it was created with.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("TabelaOrcamentos", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema means the table description is built first
		''' if it does not yet exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null column reads as False, so this getter cannot tell a stored False from no value;
		''' PorDefeitoNoVencimentoHasValue does that. Only this property carries an XmlAttribute, so
		''' a null is serialized as False.
		''' </summary>
		<XmlAttribute("PorDefeitoNoVencimento")> _
		Public Property PorDefeitoNoVencimento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PorDefeitoNoVencimento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PorDefeitoNoVencimento, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True fills a null with False and leaves
		''' an existing value alone. Example: stored True, set True keeps True; set False makes it
		''' null; set True again gives False.
		''' </summary>
		<XmlIgnore()> _
		Public Property PorDefeitoNoVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PorDefeitoNoVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PorDefeitoNoVencimento)
				If Not value Then
					SetColumnValue(Columns.PorDefeitoNoVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PorDefeitoNoVencimento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer, not Nullable, matching the non-nullable primary key declared in
		''' the schema.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, so a TipoClassificacao of 0 and a missing one look the same
		''' here; TipoClassificacaoHasValue separates the two.
		''' </summary>
		<XmlAttribute("TipoClassificacao")> _
		Public Property TipoClassificacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoClassificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoClassificacao, value)
			End Set
		End Property

		''' <summary>
		''' Example: stored 3. Setting True leaves 3, setting False stores null, and a later True
		''' stores 0 rather than restoring 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoClassificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoClassificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoClassificacao)
				If Not value Then
					SetColumnValue(Columns.TipoClassificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoClassificacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, the same value produced when OrdemHasValue is switched on over a null.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		''' <summary>
		''' Example: with Ordem null, Ordem reads 0 and this flag reads False. Setting the flag to
		''' True stores 0, after which the getter still reads 0 but the flag now reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' No null-to-default mapping is done for this string column, unlike the Integer and
		''' Boolean properties.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("ClassificacaoEcon")> _
		Public Property ClassificacaoEcon() As String
			Get
				Return GetColumnValue(Of String)(Columns.ClassificacaoEcon)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ClassificacaoEcon, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False; PrivadoHasValue is the only way to see that the column is empty.
		''' </summary>
		<XmlAttribute("Privado")> _
		Public Property Privado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Privado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Privado, value)
			End Set
		End Property

		''' <summary>
		''' False clears Privado to null. True stores False only if the column was null, so an
		''' existing True survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property PrivadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Privado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Privado)
				If Not value Then
					SetColumnValue(Columns.Privado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Privado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Serialization writes False for a null too, because
		''' RetroactivoHasValue is XmlIgnore.
		''' </summary>
		<XmlAttribute("Retroactivo")> _
		Public Property Retroactivo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Retroactivo, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue setters: clearing sets null, and enabling
		''' fills only a null, with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property RetroactivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Retroactivo)
				If Not value Then
					SetColumnValue(Columns.Retroactivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Retroactivo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns by position, not by name, so it depends on the Add
		''' order in GetTableSchema: index 0 is PorDefeitoNoVencimento through index 8, Retroactivo.
		''' </summary>
		Public Shared ReadOnly Property PorDefeitoNoVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoClassificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoEconColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PrivadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property RetroactivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the shared name strings that every property accessor uses as keys. Each value must
		''' equal the ColumnName given in GetTableSchema, or GetColumnValue and SetColumnValue will
		''' not match a schema column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and every
			''' other member here is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared PorDefeitoNoVencimento As String = "PorDefeitoNoVencimento"
			Public Shared Id As String = "Id"
			Public Shared TipoClassificacao As String = "TipoClassificacao"
			Public Shared Ordem As String = "Ordem"
			Public Shared Designacao As String = "Designacao"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared ClassificacaoEcon As String = "ClassificacaoEcon"
			Public Shared Privado As String = "Privado"
			Public Shared Retroactivo As String = "Retroactivo"
		End Structure
#End Region
	End Class
End Namespace
