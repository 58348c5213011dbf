Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Alinea table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Alinea
		Inherits ActiveRecord(Of Alinea)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first so SetDefaults can fill the columns. MarkNew then makes a later
		''' save insert the record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called. With True, ForceDefaults applies the database defaults; with
		''' False, the record has no defaults.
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
		''' Loads the S_Alinea row whose PK_Alinea equals keyID. The record is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Use a Columns name, for example Columns.Fk_Escola, so the column exists in the schema.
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
				' Lets shared members build the schema on first use, without a constructor having
				' run.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The schema is created and registered only once. Later calls skip straight past this
			' block.
			If Not IsSchemaInitialized Then
				' Unlike the DALPESSOAL classes, this class uses the SubSonicProviderSase provider
				' and the S_Alinea table.
				Dim schema As New TableSchema.Table("S_Alinea", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in the order PK_Alinea 0, DescricaoAlinea 1, FK_Escola 2,
				' PodeApagar 3. The typed column accessors return by these indices.
				Dim colvarPk_Alinea As New TableSchema.TableColumn(schema)
				colvarPk_Alinea.ColumnName = "PK_Alinea"
				colvarPk_Alinea.DataType = DbType.Int32
				colvarPk_Alinea.MaxLength = 0
				colvarPk_Alinea.AutoIncrement = True
				colvarPk_Alinea.IsNullable = False
				colvarPk_Alinea.IsPrimaryKey = True
				colvarPk_Alinea.IsForeignKey = False
				colvarPk_Alinea.IsReadOnly = False
				schema.Columns.Add(colvarPk_Alinea)

				Dim colvarDescricaoAlinea As New TableSchema.TableColumn(schema)
				colvarDescricaoAlinea.ColumnName = "DescricaoAlinea"
				colvarDescricaoAlinea.DataType = DbType.String
				' MaxLength 0 is stored as given. This schema sets no length limit for
				' DescricaoAlinea.
				colvarDescricaoAlinea.MaxLength = 0
				colvarDescricaoAlinea.AutoIncrement = False
				colvarDescricaoAlinea.IsNullable = True
				colvarDescricaoAlinea.IsPrimaryKey = False
				colvarDescricaoAlinea.IsForeignKey = False
				colvarDescricaoAlinea.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoAlinea)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				' FK_Escola is the only column in these classes flagged as a foreign key.
				' ForeignKeyTableName ties it to S_Escola.
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarPodeApagar As New TableSchema.TableColumn(schema)
				colvarPodeApagar.ColumnName = "PodeApagar"
				colvarPodeApagar.DataType = DbType.Boolean
				colvarPodeApagar.MaxLength = 0
				colvarPodeApagar.AutoIncrement = False
				' PodeApagar is a nullable Boolean, so its getter needs a default for null and a
				' HasValue companion.
				colvarPodeApagar.IsNullable = True
				colvarPodeApagar.IsPrimaryKey = False
				colvarPodeApagar.IsForeignKey = False
				colvarPodeApagar.IsReadOnly = False
				schema.Columns.Add(colvarPodeApagar)

				BaseSchema = schema
				' Registered with the Sase provider under S_Alinea, the same name used to build
				' the Table.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Alinea", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Alinea")> _
		Public Property Pk_Alinea() As Integer
			Get
				' Read as Integer without a null check, because PK_Alinea is declared not nullable
				' and auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_Alinea)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Alinea, value)
			End Set
		End Property

		<XmlAttribute("DescricaoAlinea")> _
		Public Property DescricaoAlinea() As String
			Get
				' No null mapping here: a null DescricaoAlinea is returned as Nothing, unlike the
				' numeric and Boolean properties.
				Return GetColumnValue(Of String)(Columns.DescricaoAlinea)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoAlinea, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0, so Fk_EscolaHasValue is the way to tell an unlinked
				' row from one holding 0.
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

		''' <summary>
		''' Not serialized, so XML output shows a null FK_Escola as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				' False nulls FK_Escola. True sets 0 only when it was null, so a stored 3 is left
				' alone.
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("PodeApagar")> _
		Public Property PodeApagar() As Boolean
			Get
				' A null PodeApagar reads as False, the same as a stored False. PodeApagarHasValue
				' separates the two cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeApagar, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML, so a null PodeApagar serializes as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeApagarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagar)
				' False writes null. True on a null column stores False, and on a column that
				' already holds a value it leaves that value unchanged.
				If Not value Then
					SetColumnValue(Columns.PodeApagar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeApagar, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AlineaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is PK_Alinea, following the Add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoAlineaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PodeApagarColumn() As TableSchema.TableColumn
			Get
				' Index 3 is PodeApagar. Inserting a column earlier in GetTableSchema would shift
				' this index.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' The sole purpose of x is to meet the VB rule that a structure has an instance
			''' member.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings must equal the ColumnName values set in GetTableSchema, since every
			''' Get and Set call looks columns up by them.
			''' </summary>
			Public Shared Pk_Alinea As String = "PK_Alinea"
			Public Shared DescricaoAlinea As String = "DescricaoAlinea"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared PodeApagar As String = "PodeApagar"
		End Structure
#End Region
	End Class
End Namespace
