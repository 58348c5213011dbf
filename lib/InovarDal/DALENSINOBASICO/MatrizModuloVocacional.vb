Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_MatrizModuloVocacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatrizModuloVocacional
		Inherits ActiveRecord(Of MatrizModuloVocacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built or reused first, then defaults are applied, and finally the instance
		''' is flagged as new. The defaults and the new flag both operate on columns resolved
		''' through that schema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Defaults are applied only through ForceDefaults when useDatabaseDefaults is True.
		''' InitSetDefaults is never called here.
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
		''' LoadByKey runs after the defaults, so any column the row supplies overrides its default.
		''' No MarkNew on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns names, for example Columns.Cod, and it is
		''' matched against columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The common entry point that guarantees GetTableSchema has run before the record or the
		''' Schema property is used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still Nothing and then returns the cached instance
		''' that all records of this type share.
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
			' The guard makes the ten column descriptions and the provider registration happen
			' only once.
			If Not IsSchemaInitialized Then
				' Describes table C_MatrizModuloVocacional in schema dbo on the
				' SubSonicProviderEnsinoBasico provider.
				Dim schema As New TableSchema.Table("C_MatrizModuloVocacional", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of these Add calls sets the typed column indexes: 0
				' PK_MatrizModuloVocacional, 1 DeletedOn, 2 Descricao, 3 FK_MatrizCurricular, 4
				' Numero, 5 Cod, 6 OrdemModulo, 7 DeletedBy, 8 DoTipoUC, 9 PontosUC.
				Dim colvarPk_MatrizModuloVocacional As New TableSchema.TableColumn(schema)
				colvarPk_MatrizModuloVocacional.ColumnName = "PK_MatrizModuloVocacional"
				colvarPk_MatrizModuloVocacional.DataType = DbType.Int32
				colvarPk_MatrizModuloVocacional.MaxLength = 0
				' The key is auto-incremented and non-nullable. Every other column is nullable.
				colvarPk_MatrizModuloVocacional.AutoIncrement = True
				colvarPk_MatrizModuloVocacional.IsNullable = False
				colvarPk_MatrizModuloVocacional.IsPrimaryKey = True
				colvarPk_MatrizModuloVocacional.IsForeignKey = False
				colvarPk_MatrizModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatrizModuloVocacional)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				' DeletedOn is the only DateTime column. It is nullable and gets a fixed
				' placeholder date in its property.
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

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

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarCod As New TableSchema.TableColumn(schema)
				colvarCod.ColumnName = "Cod"
				colvarCod.DataType = DbType.String
				colvarCod.MaxLength = 0
				colvarCod.AutoIncrement = False
				colvarCod.IsNullable = True
				colvarCod.IsPrimaryKey = False
				colvarCod.IsForeignKey = False
				colvarCod.IsReadOnly = False
				schema.Columns.Add(colvarCod)

				Dim colvarOrdemModulo As New TableSchema.TableColumn(schema)
				colvarOrdemModulo.ColumnName = "OrdemModulo"
				colvarOrdemModulo.DataType = DbType.Int32
				colvarOrdemModulo.MaxLength = 0
				colvarOrdemModulo.AutoIncrement = False
				colvarOrdemModulo.IsNullable = True
				colvarOrdemModulo.IsPrimaryKey = False
				colvarOrdemModulo.IsForeignKey = False
				colvarOrdemModulo.IsReadOnly = False
				schema.Columns.Add(colvarOrdemModulo)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				Dim colvarDoTipoUC As New TableSchema.TableColumn(schema)
				colvarDoTipoUC.ColumnName = "DoTipoUC"
				colvarDoTipoUC.DataType = DbType.String
				colvarDoTipoUC.MaxLength = 0
				colvarDoTipoUC.AutoIncrement = False
				colvarDoTipoUC.IsNullable = True
				colvarDoTipoUC.IsPrimaryKey = False
				colvarDoTipoUC.IsForeignKey = False
				colvarDoTipoUC.IsReadOnly = False
				schema.Columns.Add(colvarDoTipoUC)

				Dim colvarPontosUC As New TableSchema.TableColumn(schema)
				colvarPontosUC.ColumnName = "PontosUC"
				colvarPontosUC.DataType = DbType.String
				colvarPontosUC.MaxLength = 0
				colvarPontosUC.AutoIncrement = False
				colvarPontosUC.IsNullable = True
				colvarPontosUC.IsPrimaryKey = False
				colvarPontosUC.IsForeignKey = False
				colvarPontosUC.IsReadOnly = False
				schema.Columns.Add(colvarPontosUC)

				' Publishes the description for the Schema getter and registers it with the
				' provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_MatrizModuloVocacional", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query against Schema, which also triggers the schema build if no record has
		''' been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatrizModuloVocacional")> _
		Public Property Pk_MatrizModuloVocacional() As Integer
			Get
				' Read as a plain Integer with no null check, consistent with the key being
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatrizModuloVocacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatrizModuloVocacional, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as 1900-01-01 rather than DateTime.MinValue. A genuinely
				' stored 1900-01-01 reads the same, so DeletedOnHasValue is the way to tell
				' whether a date is present.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears DeletedOn to null. True on a null column stores 1900-01-01. True on
				' an existing date keeps it. Example: null, set True, then the getter returns
				' 1900-01-01 and HasValue is True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' A string column with no HasValue companion. The getter applies no placeholder.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' A null FK_MatrizCurricular reads as 0. Check Fk_MatrizCurricularHasValue before
				' using it as a reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is null, so an existing
				' reference survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' Null reads as 0, which is indistinguishable from a stored 0 without
				' NumeroHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True on null stores 0. True on a value changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Cod")> _
		Public Property Cod() As String
			Get
				' Cod is typed as a string column, so no numeric conversion or placeholder
				' applies.
				Return GetColumnValue(Of String)(Columns.Cod)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cod, value)
			End Set
		End Property

		<XmlAttribute("OrdemModulo")> _
		Public Property OrdemModulo() As Integer
			Get
				' A null OrdemModulo reads as 0, so ordering by this getter groups null rows with
				' rows that store 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same three cases as the other integer flags, with 0 as the filled-in
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemModulo)
				If Not value Then
					SetColumnValue(Columns.OrdemModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				' DeletedBy is a plain string with no HasValue flag. Only DeletedOn has a presence
				' check.
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		<XmlAttribute("DoTipoUC")> _
		Public Property DoTipoUC() As String
			Get
				' DoTipoUC is stored as a string and passed through unchanged.
				Return GetColumnValue(Of String)(Columns.DoTipoUC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DoTipoUC, value)
			End Set
		End Property

		<XmlAttribute("PontosUC")> _
		Public Property PontosUC() As String
			Get
				' PontosUC is declared as a string column, so any numeric meaning must be parsed
				' by the caller.
				Return GetColumnValue(Of String)(Columns.PontosUC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PontosUC, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				' Position 0 assumes the key stays the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DoTipoUCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PontosUCColumn() As TableSchema.TableColumn
			Get
				' Position 9 is the last column added. Any new column appended later would take
				' index 10.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x satisfies the Visual Basic requirement that a structure have at least one instance
			''' member. The shared strings are the column names used by every accessor and by the
			''' by-column constructor.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatrizModuloVocacional As String = "PK_MatrizModuloVocacional"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Descricao As String = "Descricao"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Numero As String = "Numero"
			Public Shared Cod As String = "Cod"
			Public Shared OrdemModulo As String = "OrdemModulo"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DoTipoUC As String = "DoTipoUC"
			Public Shared PontosUC As String = "PontosUC"
		End Structure
#End Region
	End Class
End Namespace
