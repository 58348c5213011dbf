Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LinhaConfiguracoesSumarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaConfiguracoesSumario
		Inherits ActiveRecord(Of LinhaConfiguracoesSumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the shared schema exists before SetDefaults runs, then marks the record new so
		''' saving it inserts into D_LinhaConfiguracoesSumarios.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. With False no defaults are applied; with True ForceDefaults
		''' runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the constructors that apply the base defaults before marking the record new or
		''' loading it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_LinhaConfiguracoesSumarios equals keyID. It is not marked new by
		''' this constructor.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, for example Columns.Fk_NivelDeEnsino with a level id. The name must
		''' be the database column string from the Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so the static Schema property can use it. GetTableSchema checks
		''' IsSchemaInitialized, so repeated calls do not rebuild anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is Nothing, which makes CreateQuery and the
		''' typed column accessors usable without an instance.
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
		''' Describes this table as a key, two nullable foreign keys and two nullable integer
		''' limits, then publishes the schema. The guard means the build and registration happen
		''' only while the schema is not initialized.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must match the one used in the AddSchema call at the end of
				' this method.
				Dim schema As New TableSchema.Table("D_LinhaConfiguracoesSumarios", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets the typed indexes: key 0, FK_Configuracao 1, FK_NivelDeEnsino 2,
				' NumeroMaximoDiasParaFazerSumario 3 and NumeroMaximoMinutosParaFazerSumario 4.
				Dim colvarPk_LinhaConfiguracoesSumarios As New TableSchema.TableColumn(schema)
				colvarPk_LinhaConfiguracoesSumarios.ColumnName = "PK_LinhaConfiguracoesSumarios"
				colvarPk_LinhaConfiguracoesSumarios.DataType = DbType.Int32
				colvarPk_LinhaConfiguracoesSumarios.MaxLength = 0
				' The database generates this key on insert, because it is marked auto-increment
				' and non-nullable.
				colvarPk_LinhaConfiguracoesSumarios.AutoIncrement = True
				colvarPk_LinhaConfiguracoesSumarios.IsNullable = False
				colvarPk_LinhaConfiguracoesSumarios.IsPrimaryKey = True
				colvarPk_LinhaConfiguracoesSumarios.IsForeignKey = False
				colvarPk_LinhaConfiguracoesSumarios.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaConfiguracoesSumarios)

				' A nullable foreign key to D_Configuracao, so the schema allows a row with no
				' configuration.
				Dim colvarFk_Configuracao As New TableSchema.TableColumn(schema)
				colvarFk_Configuracao.ColumnName = "FK_Configuracao"
				colvarFk_Configuracao.DataType = DbType.Int32
				colvarFk_Configuracao.MaxLength = 0
				colvarFk_Configuracao.AutoIncrement = False
				colvarFk_Configuracao.IsNullable = True
				colvarFk_Configuracao.IsPrimaryKey = False
				colvarFk_Configuracao.IsForeignKey = True
				colvarFk_Configuracao.IsReadOnly = False
				colvarFk_Configuracao.ForeignKeyTableName = "D_Configuracao"
				schema.Columns.Add(colvarFk_Configuracao)

				' A nullable foreign key to D_NivelDeEnsino.
				Dim colvarFk_NivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelDeEnsino.ColumnName = "FK_NivelDeEnsino"
				colvarFk_NivelDeEnsino.DataType = DbType.Int32
				colvarFk_NivelDeEnsino.MaxLength = 0
				colvarFk_NivelDeEnsino.AutoIncrement = False
				colvarFk_NivelDeEnsino.IsNullable = True
				colvarFk_NivelDeEnsino.IsPrimaryKey = False
				colvarFk_NivelDeEnsino.IsForeignKey = True
				colvarFk_NivelDeEnsino.IsReadOnly = False
				colvarFk_NivelDeEnsino.ForeignKeyTableName = "D_NivelDeEnsino"
				schema.Columns.Add(colvarFk_NivelDeEnsino)

				' A nullable Int32, so a row may hold no day limit at all. The property below maps
				' that null to 0.
				Dim colvarNumeroMaximoDiasParaFazerSumario As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoDiasParaFazerSumario.ColumnName = "NumeroMaximoDiasParaFazerSumario"
				colvarNumeroMaximoDiasParaFazerSumario.DataType = DbType.Int32
				colvarNumeroMaximoDiasParaFazerSumario.MaxLength = 0
				colvarNumeroMaximoDiasParaFazerSumario.AutoIncrement = False
				colvarNumeroMaximoDiasParaFazerSumario.IsNullable = True
				colvarNumeroMaximoDiasParaFazerSumario.IsPrimaryKey = False
				colvarNumeroMaximoDiasParaFazerSumario.IsForeignKey = False
				colvarNumeroMaximoDiasParaFazerSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoDiasParaFazerSumario)

				' A nullable Int32 like the day limit, and read with the same null-to-0 rule.
				Dim colvarNumeroMaximoMinutosParaFazerSumario As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoMinutosParaFazerSumario.ColumnName = "NumeroMaximoMinutosParaFazerSumario"
				colvarNumeroMaximoMinutosParaFazerSumario.DataType = DbType.Int32
				colvarNumeroMaximoMinutosParaFazerSumario.MaxLength = 0
				colvarNumeroMaximoMinutosParaFazerSumario.AutoIncrement = False
				colvarNumeroMaximoMinutosParaFazerSumario.IsNullable = True
				colvarNumeroMaximoMinutosParaFazerSumario.IsPrimaryKey = False
				colvarNumeroMaximoMinutosParaFazerSumario.IsForeignKey = False
				colvarNumeroMaximoMinutosParaFazerSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoMinutosParaFazerSumario)

				' Published before registration, so later Schema reads return this instance
				' instead of rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_LinhaConfiguracoesSumarios", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the table description exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, because the key column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_LinhaConfiguracoesSumarios")> _
		Public Property Pk_LinhaConfiguracoesSumarios() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaConfiguracoesSumarios)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaConfiguracoesSumarios, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Configuracao reads as 0, the same as a stored 0. Use Fk_ConfiguracaoHasValue
		''' to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_Configuracao")> _
		Public Property Fk_Configuracao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Configuracao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Configuracao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False stores Nothing, and True stores 0 only when the column is null,
		''' so an existing id is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ConfiguracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Configuracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Configuracao)
				If Not value Then
					SetColumnValue(Columns.Fk_Configuracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Configuracao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The same null-to-0 mapping applies, with Fk_NivelDeEnsinoHasValue as the way to check
		''' for a real value.
		''' </summary>
		<XmlAttribute("Fk_NivelDeEnsino")> _
		Public Property Fk_NivelDeEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelDeEnsino, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills in 0 only if the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing limit and a stored limit of 0 both read as 0 here. For example, a null column
		''' returns 0 and NumeroMaximoDiasParaFazerSumarioHasValue returns False, while a stored 0
		''' also returns 0 but HasValue returns True.
		''' </summary>
		<XmlAttribute("NumeroMaximoDiasParaFazerSumario")> _
		Public Property NumeroMaximoDiasParaFazerSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML, so a null limit appears in XML only as the 0 returned by the
		''' getter above.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMaximoDiasParaFazerSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first, so setting True keeps a stored limit such as 5
				' and writes 0 only when the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same mapping as the day limit: a null column reads as 0, so check
		''' NumeroMaximoMinutosParaFazerSumarioHasValue before treating 0 as a real limit.
		''' </summary>
		<XmlAttribute("NumeroMaximoMinutosParaFazerSumario")> _
		Public Property NumeroMaximoMinutosParaFazerSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, value)
			End Set
		End Property

		''' <summary>
		''' False writes Nothing; True writes 0 only when no value is stored yet.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMaximoMinutosParaFazerSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoMinutosParaFazerSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Columns are looked up by position, so these indexes must follow the Add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaConfiguracoesSumariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the fifth and last column added, the minutes limit.
		''' </summary>
		Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The database column names for this table, kept in one place for the properties and for
		''' LoadByParam callers.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Meets the language rule that a structure must declare at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaConfiguracoesSumarios As String = "PK_LinhaConfiguracoesSumarios"
			Public Shared Fk_Configuracao As String = "FK_Configuracao"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared NumeroMaximoDiasParaFazerSumario As String = "NumeroMaximoDiasParaFazerSumario"
			Public Shared NumeroMaximoMinutosParaFazerSumario As String = "NumeroMaximoMinutosParaFazerSumario"
		End Structure
#End Region
	End Class
End Namespace
