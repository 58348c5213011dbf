Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_FactoresNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FactoresNEE
		Inherits ActiveRecord(Of FactoresNEE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same start-up order as the other constructors: schema first, then SetDefaults, then
		''' MarkNew, so a save of this object inserts a new M_FactoresNEE row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The useDatabaseDefaults flag chooses between ForceDefaults and no default pass at all.
		''' SetDefaults is never called on this path.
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
		''' keyID is matched against PK_FactoresNee. The object is not marked new, so saving it
		''' updates the loaded row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name such as Columns.Codigo ("Codigo"). The first
		''' matching row is what LoadByParam loads.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy accessor: static members like the Typed Columns and CreateQuery go through
				' here, so they work before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Builds the definition once and caches it in BaseSchema. Eight columns are added, and
			' their order here fixes the indexes 0 to 7 used by the Typed Columns region.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_FactoresNEE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment primary key: the database supplies its value on insert, so a new
				' record reads 0 from Pk_FactoresNee until it has been saved and reloaded.
				Dim colvarPk_FactoresNee As New TableSchema.TableColumn(schema)
				colvarPk_FactoresNee.ColumnName = "PK_FactoresNee"
				colvarPk_FactoresNee.DataType = DbType.Int32
				colvarPk_FactoresNee.MaxLength = 0
				colvarPk_FactoresNee.AutoIncrement = True
				colvarPk_FactoresNee.IsNullable = False
				colvarPk_FactoresNee.IsPrimaryKey = True
				colvarPk_FactoresNee.IsForeignKey = False
				colvarPk_FactoresNee.IsReadOnly = False
				schema.Columns.Add(colvarPk_FactoresNee)

				' The only non-string data column besides the key. It is nullable, which is why
				' the Ativo property pairs with AtivoHasValue.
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

				Dim colvarCapitulo As New TableSchema.TableColumn(schema)
				colvarCapitulo.ColumnName = "Capitulo"
				colvarCapitulo.DataType = DbType.String
				colvarCapitulo.MaxLength = 0
				colvarCapitulo.AutoIncrement = False
				colvarCapitulo.IsNullable = True
				colvarCapitulo.IsPrimaryKey = False
				colvarCapitulo.IsForeignKey = False
				colvarCapitulo.IsReadOnly = False
				schema.Columns.Add(colvarCapitulo)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDescricaoCapitulo As New TableSchema.TableColumn(schema)
				colvarDescricaoCapitulo.ColumnName = "DescricaoCapitulo"
				colvarDescricaoCapitulo.DataType = DbType.String
				colvarDescricaoCapitulo.MaxLength = 0
				colvarDescricaoCapitulo.AutoIncrement = False
				colvarDescricaoCapitulo.IsNullable = True
				colvarDescricaoCapitulo.IsPrimaryKey = False
				colvarDescricaoCapitulo.IsForeignKey = False
				colvarDescricaoCapitulo.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoCapitulo)

				Dim colvarDescricaoFuncao As New TableSchema.TableColumn(schema)
				colvarDescricaoFuncao.ColumnName = "DescricaoFuncao"
				colvarDescricaoFuncao.DataType = DbType.String
				colvarDescricaoFuncao.MaxLength = 0
				colvarDescricaoFuncao.AutoIncrement = False
				colvarDescricaoFuncao.IsNullable = True
				colvarDescricaoFuncao.IsPrimaryKey = False
				colvarDescricaoFuncao.IsForeignKey = False
				colvarDescricaoFuncao.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoFuncao)

				Dim colvarSubCapitulo As New TableSchema.TableColumn(schema)
				colvarSubCapitulo.ColumnName = "SubCapitulo"
				colvarSubCapitulo.DataType = DbType.String
				colvarSubCapitulo.MaxLength = 0
				colvarSubCapitulo.AutoIncrement = False
				colvarSubCapitulo.IsNullable = True
				colvarSubCapitulo.IsPrimaryKey = False
				colvarSubCapitulo.IsForeignKey = False
				colvarSubCapitulo.IsReadOnly = False
				schema.Columns.Add(colvarSubCapitulo)

				Dim colvarTipoFactor As New TableSchema.TableColumn(schema)
				colvarTipoFactor.ColumnName = "TipoFactor"
				colvarTipoFactor.DataType = DbType.String
				colvarTipoFactor.MaxLength = 0
				colvarTipoFactor.AutoIncrement = False
				colvarTipoFactor.IsNullable = True
				colvarTipoFactor.IsPrimaryKey = False
				colvarTipoFactor.IsForeignKey = False
				colvarTipoFactor.IsReadOnly = False
				schema.Columns.Add(colvarTipoFactor)

				BaseSchema = schema
				' Registers under the table name "M_FactoresNEE" with the
				' "SubSonicProviderEnsinoBasico" provider, the same one passed to GetInstance
				' above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_FactoresNEE", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over the cached schema. Calling it also forces schema
		''' creation through the Schema property if that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute writes each property as an attribute of the element when the record goes
		''' through XML serialization.
		''' </summary>
		<XmlAttribute("Pk_FactoresNee")> _
		Public Property Pk_FactoresNee() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FactoresNee)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FactoresNee, value)
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' A null Ativo reads as False, the same as a stored False. AtivoHasValue is the
				' only way to tell the two apart.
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

		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				' True only when the column holds a value; XmlIgnore keeps this helper out of
				' serialized output.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes False only if the column is
				' currently null, so an existing True is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Capitulo")> _
		Public Property Capitulo() As String
			Get
				' String columns need no placeholder: the getter passes through whatever
				' GetColumnValue returns for the column.
				Return GetColumnValue(Of String)(Columns.Capitulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Capitulo, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("DescricaoCapitulo")> _
		Public Property DescricaoCapitulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoCapitulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoCapitulo, value)
			End Set
		End Property

		<XmlAttribute("DescricaoFuncao")> _
		Public Property DescricaoFuncao() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoFuncao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoFuncao, value)
			End Set
		End Property

		<XmlAttribute("SubCapitulo")> _
		Public Property SubCapitulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubCapitulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubCapitulo, value)
			End Set
		End Property

		<XmlAttribute("TipoFactor")> _
		Public Property TipoFactor() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoFactor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoFactor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FactoresNeeColumn() As TableSchema.TableColumn
			Get
				' Columns(0) is PK_FactoresNee only because it is the first Columns.Add in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CapituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoCapituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoFuncaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SubCapituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TipoFactorColumn() As TableSchema.TableColumn
			Get
				' Columns(7) is the last of the eight columns added; adding a column before
				' TipoFactor would shift this index.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Placeholder instance field that satisfies the Visual Basic rule that a structure
			''' needs one; the Shared strings are the real content.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FactoresNee As String = "PK_FactoresNee"
			Public Shared Ativo As String = "Ativo"
			Public Shared Capitulo As String = "Capitulo"
			Public Shared Codigo As String = "Codigo"
			Public Shared DescricaoCapitulo As String = "DescricaoCapitulo"
			Public Shared DescricaoFuncao As String = "DescricaoFuncao"
			Public Shared SubCapitulo As String = "SubCapitulo"
			Public Shared TipoFactor As String = "TipoFactor"
		End Structure
#End Region
	End Class
End Namespace
