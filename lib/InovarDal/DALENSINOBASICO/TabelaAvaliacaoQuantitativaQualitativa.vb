Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TabelaAvaliacaoQuantitativaQualitativa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaAvaliacaoQuantitativaQualitativa
		Inherits ActiveRecord(Of TabelaAvaliacaoQuantitativaQualitativa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built or reused first, so the base-class
		''' calls that follow see this table's columns. Defaults are then applied through
		''' InitSetDefaults, and MarkNew flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults. Defaults come only
		''' from ForceDefaults, and only when useDatabaseDefaults is True; with False the record is
		''' marked new with no defaults applied here.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors one shared place to apply defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Unlike the two constructors above, it
		''' does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the strings in the Columns structure,
		''' for example Columns.Ordem, so that it matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this method, so schema construction
		''' has a single entry point.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first read, so shared members such as CreateQuery and the
		''' typed column accessors work before any instance exists.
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
			' The IsSchemaInitialized guard stops the column list from being rebuilt and
			' registered again each time an instance is constructed.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used below, where the finished schema
				' is registered under the same table name.
				Dim schema As New TableSchema.Table("D_TabelaAvaliacaoQuantitativaQualitativa", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors depend on it.
				' They read Schema.Columns by position: the key is at index 0, Activo at 1 and so
				' on up to Valor at 8. Inserting or reordering an Add call shifts every later
				' accessor.
				Dim colvarPk_TabelaAvaliacaoQuantitativaQualitativa As New TableSchema.TableColumn(schema)
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.ColumnName = "PK_TabelaAvaliacaoQuantitativaQualitativa"
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.DataType = DbType.Int32
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.MaxLength = 0
				' This is the only auto-increment, non-nullable column. Every other column in this
				' table is nullable, which is why each non-string property below has a HasValue
				' companion.
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.AutoIncrement = True
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.IsNullable = False
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.IsPrimaryKey = True
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.IsForeignKey = False
				colvarPk_TabelaAvaliacaoQuantitativaQualitativa.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaAvaliacaoQuantitativaQualitativa)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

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

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = False
				colvarFk_TipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				Dim colvarOficial As New TableSchema.TableColumn(schema)
				colvarOficial.ColumnName = "Oficial"
				colvarOficial.DataType = DbType.Boolean
				colvarOficial.MaxLength = 0
				colvarOficial.AutoIncrement = False
				colvarOficial.IsNullable = True
				colvarOficial.IsPrimaryKey = False
				colvarOficial.IsForeignKey = False
				colvarOficial.IsReadOnly = False
				schema.Columns.Add(colvarOficial)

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

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.String
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' BaseSchema is set before the provider registration, so from here on the Schema
				' property returns this table without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_TabelaAvaliacaoQuantitativaQualitativa", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if nothing has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XML attribute names use the property casing (Pk_, Fk_), while the database columns use
		''' PK_ and FK_, so serialized XML does not carry the exact database names.
		''' </summary>
		<XmlAttribute("Pk_TabelaAvaliacaoQuantitativaQualitativa")> _
		Public Property Pk_TabelaAvaliacaoQuantitativaQualitativa() As Integer
			Get
				' Read as a plain Integer rather than a Nullable, which matches the non-nullable
				' key column.
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa, value)
			End Set
		End Property

		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				' A database NULL is reported as False, so a False here can mean a stored False or
				' no value at all. ActivoHasValue tells the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only Activo is serialized. Because Activo turns NULL into False, a
		''' NULL column is written to XML as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True fills a NULL column with False but keeps
				' any existing value; a stored True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Strings pass through unchanged, and the string columns have no HasValue
				' companion.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL maps to 0. When this reads 0, check Fk_EscolaHasValue to see whether the
				' column is really empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True writes 0 only when the column is NULL, so
				' a stored 12 stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				' Uses the same NULL-to-0 mapping as Fk_Escola, so pair it with
				' Fk_TipoAvaliacaoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rules as Fk_EscolaHasValue: False stores NULL, and True fills
				' only a NULL column, with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				' NULL maps to False; NotaPositivaHasValue shows whether the column is really
				' NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True stores False only when the column is empty, and keeps an
				' existing True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		<XmlAttribute("Oficial")> _
		Public Property Oficial() As Boolean
			Get
				' NULL maps to False, as with Activo and NotaPositiva.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Oficial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OficialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True fills an empty column with False and leaves any stored
				' value unchanged.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial)
				If Not value Then
					SetColumnValue(Columns.Oficial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Oficial, False)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Example: with the column NULL, Ordem reads 0 and OrdemHasValue reads False.
				' Setting OrdemHasValue to True then stores 0. If Ordem is 5 first, setting
				' OrdemHasValue to True keeps 5. Setting OrdemHasValue to False stores NULL, and
				' Ordem reads 0 again.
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

		<XmlAttribute("Valor")> _
		Public Property Valor() As String
			Get
				' Valor is declared as a string column, so no numeric conversion happens here,
				' even next to the Boolean and integer columns.
				Return GetColumnValue(Of String)(Columns.Valor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema; each accessor below depends on that
		''' order.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabelaAvaliacaoQuantitativaQualitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property OficialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last of the nine columns added, so valid indices run from 0 to 8.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Every property getter and setter looks up values by these names. Each string must equal
		''' a ColumnName set in GetTableSchema, including the PK_ and FK_ casing.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' These are assignable shared fields rather than constants, so every instance sees the
			''' same values.
			''' </summary>
			Public Shared Pk_TabelaAvaliacaoQuantitativaQualitativa As String = "PK_TabelaAvaliacaoQuantitativaQualitativa"
			Public Shared Activo As String = "Activo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared Oficial As String = "Oficial"
			Public Shared Ordem As String = "Ordem"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
