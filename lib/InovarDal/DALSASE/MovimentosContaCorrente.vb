Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_MovimentosContaCorrente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MovimentosContaCorrente
		Inherits ActiveRecord(Of MovimentosContaCorrente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved movement. The schema is set up before SetDefaults runs, and
		''' MarkNew then flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Database defaults are forced only when useDatabaseDefaults is True. Otherwise the record
		''' is just marked new with no defaults applied.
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
		''' Loads the row whose PK_MovimentosContaCorrente equals keyID, once the schema and
		''' defaults are ready.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. Use a Columns string, for example Columns.Fk_Candidatura, so the
		''' database spelling FK_Candidatura is passed.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by each constructor so the shared schema exists before any column is
		''' touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is Nothing, so CreateQuery and the typed column
		''' properties need no instance.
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
		''' Runs only while IsSchemaInitialized is False. It defines the five columns, stores the
		''' result in BaseSchema, and registers it with the SubSonicProviderSase provider under
		''' S_MovimentosContaCorrente. The Add order determines the indexes used by the typed column
		''' properties: 0 key, 1 Data, 2 FK_Bonificacao, 3 FK_Candidatura, 4 Valor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_MovimentosContaCorrente", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MovimentosContaCorrente As New TableSchema.TableColumn(schema)
				colvarPk_MovimentosContaCorrente.ColumnName = "PK_MovimentosContaCorrente"
				colvarPk_MovimentosContaCorrente.DataType = DbType.Int32
				colvarPk_MovimentosContaCorrente.MaxLength = 0
				' An auto-increment, non-nullable primary key whose value is assigned by the
				' database.
				colvarPk_MovimentosContaCorrente.AutoIncrement = True
				colvarPk_MovimentosContaCorrente.IsNullable = False
				colvarPk_MovimentosContaCorrente.IsPrimaryKey = True
				colvarPk_MovimentosContaCorrente.IsForeignKey = False
				colvarPk_MovimentosContaCorrente.IsReadOnly = False
				schema.Columns.Add(colvarPk_MovimentosContaCorrente)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarFk_Bonificacao As New TableSchema.TableColumn(schema)
				colvarFk_Bonificacao.ColumnName = "FK_Bonificacao"
				colvarFk_Bonificacao.DataType = DbType.Int32
				colvarFk_Bonificacao.MaxLength = 0
				colvarFk_Bonificacao.AutoIncrement = False
				colvarFk_Bonificacao.IsNullable = True
				colvarFk_Bonificacao.IsPrimaryKey = False
				' Nullable foreign key to S_Bonificacao, so a movement can exist without a linked
				' record there.
				colvarFk_Bonificacao.IsForeignKey = True
				colvarFk_Bonificacao.IsReadOnly = False
				colvarFk_Bonificacao.ForeignKeyTableName = "S_Bonificacao"
				schema.Columns.Add(colvarFk_Bonificacao)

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

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				' Declared as Decimal and nullable, so an amount may be absent altogether rather
				' than zero.
				colvarValor.DataType = DbType.Decimal
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_MovimentosContaCorrente", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query against this table, building the schema through Schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MovimentosContaCorrente")> _
		Public Property Pk_MovimentosContaCorrente() As Integer
			Get
				' Reads the key as a plain Integer, matching its non-nullable schema entry.
				Return GetColumnValue(Of Integer)(Columns.Pk_MovimentosContaCorrente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MovimentosContaCorrente, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data is returned as 1 January 1900 instead of Nothing, so callers
				' comparing dates see that value for missing entries. DataHasValue separates it
				' from a real stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False writes null. Setting True writes 1 January 1900 only
		''' when Data was null, and leaves an existing date untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Bonificacao")> _
		Public Property Fk_Bonificacao() As Integer
			Get
				' A null FK_Bonificacao reads as 0, the same value a stored zero would give.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Bonificacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the link to null. Setting True on a null column writes 0, while an
		''' existing key, for example 12, stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_BonificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bonificacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Bonificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Bonificacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				' Follows the same null-to-0 rule as Fk_Bonificacao.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		''' <summary>
		''' Works as the null switch for FK_Candidatura: False writes null, and True writes 0 only
		''' when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				' A null Valor reads as 0, so summing Valor over rows counts missing amounts as
				' zero. Check ValorHasValue where absent and zero must differ.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null to Valor. Setting True writes 0 only when it was null, so an
		''' amount of 150.25 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 4 follow the order of Columns.Add in GetTableSchema and shift if that order
		''' changes.
		''' </summary>
		Public Shared ReadOnly Property Pk_MovimentosContaCorrenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BonificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings shared by the accessors and LoadByParam. Each must equal a
		''' ColumnName in GetTableSchema, including the PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must contain at least one non-shared member, and the name
			''' fields below are all shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MovimentosContaCorrente As String = "PK_MovimentosContaCorrente"
			Public Shared Data As String = "Data"
			Public Shared Fk_Bonificacao As String = "FK_Bonificacao"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
