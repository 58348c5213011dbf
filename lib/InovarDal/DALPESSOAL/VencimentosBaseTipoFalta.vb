Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosBaseTipoFaltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosBaseTipoFalta
		Inherits ActiveRecord(Of VencimentosBaseTipoFalta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, because SetDefaults and every later column read or write
		''' depend on it. Defaults are applied next, and MarkNew flags the object as a new record,
		''' so a save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With False the
		''' record starts with no defaults applied. With True ForceDefaults is used instead, and
		''' MarkNew is called in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the new-record constructor and both loading constructors one shared place where
		''' defaults are applied, always after SetSQLProps.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set before LoadByKey, so the load runs on an already initialised record.
		''' The key is matched against PK_VencimentosBaseTipoFalta, the only column marked
		''' IsPrimaryKey in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass one of the Columns strings, such as Columns.Tipo, so
		''' the name matches a ColumnName declared in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this. The schema is still built only once, because
		''' GetTableSchema does its work only while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so the shared typed-column properties and CreateQuery work
		''' even before any instance has been constructed.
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
		''' Describes table dbo.VencimentosBaseTipoFaltas once per type and registers it with the
		''' SubSonicProviderPessoal provider. The order of the Columns.Add calls fixes the positions
		''' that the typed-column properties read by index. Inserting or reordering a column here
		''' shifts every later index and breaks those properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosBaseTipoFaltas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0. It is a nullable Int32, so its property falls back to 0 and gets a
				' HasValue companion.
				Dim colvarFk_VencimentoBase As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoBase.ColumnName = "FK_VencimentoBase"
				colvarFk_VencimentoBase.DataType = DbType.Int32
				colvarFk_VencimentoBase.MaxLength = 0
				colvarFk_VencimentoBase.AutoIncrement = False
				colvarFk_VencimentoBase.IsNullable = True
				colvarFk_VencimentoBase.IsPrimaryKey = False
				colvarFk_VencimentoBase.IsForeignKey = False
				colvarFk_VencimentoBase.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoBase)

				' Position 1, a nullable Double. DiasColumn reads it as Schema.Columns(1).
				Dim colvarDias As New TableSchema.TableColumn(schema)
				colvarDias.ColumnName = "Dias"
				colvarDias.DataType = DbType.Double
				colvarDias.MaxLength = 0
				colvarDias.AutoIncrement = False
				colvarDias.IsNullable = True
				colvarDias.IsPrimaryKey = False
				colvarDias.IsForeignKey = False
				colvarDias.IsReadOnly = False
				schema.Columns.Add(colvarDias)

				Dim colvarTempos As New TableSchema.TableColumn(schema)
				colvarTempos.ColumnName = "Tempos"
				colvarTempos.DataType = DbType.Int32
				colvarTempos.MaxLength = 0
				colvarTempos.AutoIncrement = False
				colvarTempos.IsNullable = True
				colvarTempos.IsPrimaryKey = False
				colvarTempos.IsForeignKey = False
				colvarTempos.IsReadOnly = False
				schema.Columns.Add(colvarTempos)

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				Dim colvarValorAlteracoes As New TableSchema.TableColumn(schema)
				colvarValorAlteracoes.ColumnName = "ValorAlteracoes"
				colvarValorAlteracoes.DataType = DbType.Double
				colvarValorAlteracoes.MaxLength = 0
				colvarValorAlteracoes.AutoIncrement = False
				colvarValorAlteracoes.IsNullable = True
				colvarValorAlteracoes.IsPrimaryKey = False
				colvarValorAlteracoes.IsForeignKey = False
				colvarValorAlteracoes.IsReadOnly = False
				schema.Columns.Add(colvarValorAlteracoes)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' Position 6, the last column added. It is the only key, auto-incremented and
				' non-nullable, which is why its property has no NULL fallback and no HasValue
				' companion.
				Dim colvarPk_VencimentosBaseTipoFalta As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosBaseTipoFalta.ColumnName = "PK_VencimentosBaseTipoFalta"
				colvarPk_VencimentosBaseTipoFalta.DataType = DbType.Int32
				colvarPk_VencimentosBaseTipoFalta.MaxLength = 0
				colvarPk_VencimentosBaseTipoFalta.AutoIncrement = True
				colvarPk_VencimentosBaseTipoFalta.IsNullable = False
				colvarPk_VencimentosBaseTipoFalta.IsPrimaryKey = True
				colvarPk_VencimentosBaseTipoFalta.IsForeignKey = False
				colvarPk_VencimentosBaseTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosBaseTipoFalta)

				' Only after this assignment does the Schema property stop rebuilding. The same
				' table object is then handed to the provider under the table's name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosBaseTipoFaltas", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query built on the shared schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL column reads as 0, so 0 and NULL cannot be told apart through this property; use
		''' Fk_VencimentoBaseHasValue for that. Any assignment, including 0, stores a non-null
		''' value. Because XML serialization goes through this getter, a NULL value is written as 0.
		''' </summary>
		<XmlAttribute("Fk_VencimentoBase")> _
		Public Property Fk_VencimentoBase() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_VencimentoBase, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Reading it tells whether the column is non-null. Writing False stores
		''' NULL. Writing True stores 0 only when the column is currently NULL, so an existing 12
		''' stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoBaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoBase)
				If Not value Then
					SetColumnValue(Columns.Fk_VencimentoBase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_VencimentoBase, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Assigning 2.5 stores 2.5, after which DiasHasValue reads True.
		''' </summary>
		<XmlAttribute("Dias")> _
		Public Property Dias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dias, value)
			End Set
		End Property

		''' <summary>
		''' On a NULL Dias, setting True gives 0.0; on 2.5 it keeps 2.5. Setting False always clears
		''' the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dias)
				If Not value Then
					SetColumnValue(Columns.Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dias, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Int32 column. NULL reads as 0 and any assignment makes the column non-null.
		''' </summary>
		<XmlAttribute("Tempos")> _
		Public Property Tempos() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempos, value)
			End Set
		End Property

		''' <summary>
		''' True only fills a NULL with 0 and never overwrites a value that is already there.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemposHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If Not value Then
					SetColumnValue(Columns.Tempos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempos, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Double column with the same fallback: NULL reads as 0.0.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears Valor to NULL. Setting True keeps any present amount or, if NULL,
		''' stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0.0. Use ValorAlteracoesHasValue to tell a stored 0 from a missing value.
		''' </summary>
		<XmlAttribute("ValorAlteracoes")> _
		Public Property ValorAlteracoes() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAlteracoes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAlteracoes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorAlteracoesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAlteracoes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAlteracoes)
				If Not value Then
					SetColumnValue(Columns.ValorAlteracoes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAlteracoes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Int32 column. NULL reads as 0, which is the same value as a stored 0.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Tipo stores 0; setting False stores NULL whatever was there.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key column is declared non-nullable, so it is read directly as Integer with no
		''' NULL-to-0 branch.
		''' </summary>
		<XmlAttribute("Pk_VencimentosBaseTipoFalta")> _
		Public Property Pk_VencimentosBaseTipoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosBaseTipoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosBaseTipoFalta, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes by position, so this only stays correct while FK_VencimentoBase is the first
		''' column added in GetTableSchema. Going through Schema builds the table on first use.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoBaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAlteracoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Tipo is the sixth column added, hence index 5.
		''' </summary>
		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosBaseTipoFaltaColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the primary key, the last column added.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that every property passes to GetColumnValue and
		''' SetColumnValue. Each string must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; every other
			''' member here is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string keeps the database spelling FK_ while the property uses Fk_. The string,
			''' not the property name, is what identifies the column.
			''' </summary>
			Public Shared Fk_VencimentoBase As String = "FK_VencimentoBase"
			Public Shared Dias As String = "Dias"
			Public Shared Tempos As String = "Tempos"
			Public Shared Valor As String = "Valor"
			Public Shared ValorAlteracoes As String = "ValorAlteracoes"
			Public Shared Tipo As String = "Tipo"
			Public Shared Pk_VencimentosBaseTipoFalta As String = "PK_VencimentosBaseTipoFalta"
		End Structure
#End Region
	End Class
End Namespace
