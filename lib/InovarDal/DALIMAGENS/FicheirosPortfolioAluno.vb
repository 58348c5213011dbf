Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheirosPortfolioAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheirosPortfolioAluno
		Inherits ActiveRecord(Of FicheirosPortfolioAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies base-class defaults and flags the record as new; SetSQLProps
		''' must come first so the defaults have columns to act on.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False gives a record with no defaults applied, since InitSetDefaults is skipped; True
		''' calls ForceDefaults before MarkNew.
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
		''' Loads by primary key without calling MarkNew, so the record state after construction
		''' comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns constant such as Columns.Fk_PortfolioAluno so it matches
		''' one of the five defined columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Common first step for all constructors and for Schema, so the definition exists before
		''' any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Triggers the one-time build when BaseSchema is Nothing, which lets CreateQuery and the
		''' five typed column properties work without an instance.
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
		''' The body runs only while IsSchemaInitialized is False. Each Columns.Add appends, so the
		''' order here gives the key index 0, Descricao 1, Ficheiros 2, FK_PortfolioAluno 3 and
		''' NomeFicheiro 4; inserting a column anywhere but the end shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the SubSonicProviderImagens provider, the same one this schema is
				' registered with after all columns are added.
				Dim schema As New TableSchema.Table("FicheirosPortfolioAluno", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FicheirosPortfolioAluno As New TableSchema.TableColumn(schema)
				colvarPk_FicheirosPortfolioAluno.ColumnName = "PK_FicheirosPortfolioAluno"
				colvarPk_FicheirosPortfolioAluno.DataType = DbType.Int32
				colvarPk_FicheirosPortfolioAluno.MaxLength = 0
				colvarPk_FicheirosPortfolioAluno.AutoIncrement = True
				colvarPk_FicheirosPortfolioAluno.IsNullable = False
				colvarPk_FicheirosPortfolioAluno.IsPrimaryKey = True
				colvarPk_FicheirosPortfolioAluno.IsForeignKey = False
				colvarPk_FicheirosPortfolioAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheirosPortfolioAluno)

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

				Dim colvarFicheiros As New TableSchema.TableColumn(schema)
				colvarFicheiros.ColumnName = "Ficheiros"
				' Ficheiros holds raw bytes as DbType.Binary; MaxLength 0 sets no length limit in
				' this schema.
				colvarFicheiros.DataType = DbType.Binary
				colvarFicheiros.MaxLength = 0
				colvarFicheiros.AutoIncrement = False
				colvarFicheiros.IsNullable = True
				colvarFicheiros.IsPrimaryKey = False
				colvarFicheiros.IsForeignKey = False
				colvarFicheiros.IsReadOnly = False
				schema.Columns.Add(colvarFicheiros)

				Dim colvarFk_PortfolioAluno As New TableSchema.TableColumn(schema)
				colvarFk_PortfolioAluno.ColumnName = "FK_PortfolioAluno"
				colvarFk_PortfolioAluno.DataType = DbType.Int32
				colvarFk_PortfolioAluno.MaxLength = 0
				colvarFk_PortfolioAluno.AutoIncrement = False
				' Nullable foreign key to I_PortfolioAluno, hence the Nullable(Of Integer)
				' handling in its property.
				colvarFk_PortfolioAluno.IsNullable = True
				colvarFk_PortfolioAluno.IsPrimaryKey = False
				colvarFk_PortfolioAluno.IsForeignKey = True
				colvarFk_PortfolioAluno.IsReadOnly = False
				colvarFk_PortfolioAluno.ForeignKeyTableName = "I_PortfolioAluno"
				schema.Columns.Add(colvarFk_PortfolioAluno)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				' The file name is kept in its own nullable column, separate from the byte content
				' in Ficheiros, so either can be NULL without the other.
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' After BaseSchema is set the lazy rebuild in Schema stops; the schema is then
				' registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("FicheirosPortfolioAluno", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FicheirosPortfolioAluno")> _
		Public Property Pk_FicheirosPortfolioAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheirosPortfolioAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheirosPortfolioAluno, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Returned as String without conversion, so a NULL Descricao passes through as
				' whatever GetColumnValue yields.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' XmlSerializer writes a byte array attribute as base64 text, so a large file becomes a
		''' long attribute value when the record is serialized.
		''' </summary>
		<XmlAttribute("Ficheiros")> _
		Public Property Ficheiros() As Byte()
			Get
				' Returns the array from GetColumnValue directly, not a copy made here.
				Return GetColumnValue(Of Byte())(Columns.Ficheiros)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiros, value)
			End Set
		End Property

		<XmlAttribute("Fk_PortfolioAluno")> _
		Public Property Fk_PortfolioAluno() As Integer
			Get
				' A NULL link reads as 0, so 0 does not prove the row is attached to a portfolio;
				' Fk_PortfolioAlunoHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PortfolioAluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any integer written here, 0 included, replaces a NULL; clearing the link needs
				' Fk_PortfolioAlunoHasValue = False.
				SetColumnValue(Columns.Fk_PortfolioAluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PortfolioAlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PortfolioAluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL and leaves an
				' existing link alone: 42 stays 42, NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PortfolioAluno)
				If Not value Then
					SetColumnValue(Columns.Fk_PortfolioAluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PortfolioAluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				' Passed through as String with no conversion, like Descricao.
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FicheirosPortfolioAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FicheirosColumn() As TableSchema.TableColumn
			Get
				' Index 2 relies on Ficheiros being the third column added in GetTableSchema.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PortfolioAlunoColumn() As TableSchema.TableColumn
			Get
				' Index 3 relies on FK_PortfolioAluno being added fourth, after Ficheiros.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				' Index 4 is the last column added; it stays correct only while new columns are
				' appended after NomeFicheiro.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Needed because a Visual Basic Structure must have at least one instance member;
			''' callers use only the Shared names below.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each value must match its ColumnName in GetTableSchema exactly, because the
			''' properties pass it as the key to GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Pk_FicheirosPortfolioAluno As String = "PK_FicheirosPortfolioAluno"
			Public Shared Descricao As String = "Descricao"
			Public Shared Ficheiros As String = "Ficheiros"
			Public Shared Fk_PortfolioAluno As String = "FK_PortfolioAluno"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
