Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the Pessoal_AtualizacaoDadosFormacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Pessoal_AtualizacaoDadosFormacao
		Inherits ActiveRecord(Of Pessoal_AtualizacaoDadosFormacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Unsaved record. The schema is built before SetDefaults, and MarkNew makes the next save
		''' an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Runs ForceDefaults only when useDatabaseDefaults is True. The record is marked new
		''' either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Default step for the parameterless, keyed and column constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by PK_Pessoal_AtualizacaoDadosFormacao after defaults are applied. It is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column named in Columns. For example, Columns.Fk_AcaoFormacao with 21 finds
		''' a row whose FK_AcaoFormacao is 21.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so that the column list is in place.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first static access when BaseSchema is still Nothing.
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
		''' Runs once while IsSchemaInitialized is false. The row holds two independent optional
		''' links, to I_AcaoFormacao and to I_AtualizacaoDados. The six Add calls fix indexes 0 to
		''' 5, so adding a column in the middle shifts every later accessor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Pessoal_AtualizacaoDadosFormacao", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable primary key.
				Dim colvarPk_Pessoal_AtualizacaoDadosFormacao As New TableSchema.TableColumn(schema)
				colvarPk_Pessoal_AtualizacaoDadosFormacao.ColumnName = "PK_Pessoal_AtualizacaoDadosFormacao"
				colvarPk_Pessoal_AtualizacaoDadosFormacao.DataType = DbType.Int32
				colvarPk_Pessoal_AtualizacaoDadosFormacao.MaxLength = 0
				colvarPk_Pessoal_AtualizacaoDadosFormacao.AutoIncrement = True
				colvarPk_Pessoal_AtualizacaoDadosFormacao.IsNullable = False
				colvarPk_Pessoal_AtualizacaoDadosFormacao.IsPrimaryKey = True
				colvarPk_Pessoal_AtualizacaoDadosFormacao.IsForeignKey = False
				colvarPk_Pessoal_AtualizacaoDadosFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Pessoal_AtualizacaoDadosFormacao)

				' Optional text, read as a plain String.
				Dim colvarDescricaoFicheiro As New TableSchema.TableColumn(schema)
				colvarDescricaoFicheiro.ColumnName = "DescricaoFicheiro"
				colvarDescricaoFicheiro.DataType = DbType.String
				colvarDescricaoFicheiro.MaxLength = 0
				colvarDescricaoFicheiro.AutoIncrement = False
				colvarDescricaoFicheiro.IsNullable = True
				colvarDescricaoFicheiro.IsPrimaryKey = False
				colvarDescricaoFicheiro.IsForeignKey = False
				colvarDescricaoFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoFicheiro)

				' Binary payload, exposed as a Byte array by Documento.
				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				' First nullable foreign key, to I_AcaoFormacao, at index 3.
				Dim colvarFk_AcaoFormacao As New TableSchema.TableColumn(schema)
				colvarFk_AcaoFormacao.ColumnName = "FK_AcaoFormacao"
				colvarFk_AcaoFormacao.DataType = DbType.Int32
				colvarFk_AcaoFormacao.MaxLength = 0
				colvarFk_AcaoFormacao.AutoIncrement = False
				colvarFk_AcaoFormacao.IsNullable = True
				colvarFk_AcaoFormacao.IsPrimaryKey = False
				colvarFk_AcaoFormacao.IsForeignKey = True
				colvarFk_AcaoFormacao.IsReadOnly = False
				colvarFk_AcaoFormacao.ForeignKeyTableName = "I_AcaoFormacao"
				schema.Columns.Add(colvarFk_AcaoFormacao)

				' Second nullable foreign key, to I_AtualizacaoDados, at index 4. It shares the
				' name FK_AtualizacaoDados with Pessoal_AtualizacaoDados.
				Dim colvarFk_AtualizacaoDados As New TableSchema.TableColumn(schema)
				colvarFk_AtualizacaoDados.ColumnName = "FK_AtualizacaoDados"
				colvarFk_AtualizacaoDados.DataType = DbType.Int32
				colvarFk_AtualizacaoDados.MaxLength = 0
				colvarFk_AtualizacaoDados.AutoIncrement = False
				colvarFk_AtualizacaoDados.IsNullable = True
				colvarFk_AtualizacaoDados.IsPrimaryKey = False
				colvarFk_AtualizacaoDados.IsForeignKey = True
				colvarFk_AtualizacaoDados.IsReadOnly = False
				colvarFk_AtualizacaoDados.ForeignKeyTableName = "I_AtualizacaoDados"
				schema.Columns.Add(colvarFk_AtualizacaoDados)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' Assigned after the whole column list is built, then registered on
				' SubSonicProviderImagens.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("Pessoal_AtualizacaoDadosFormacao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Goes through Schema so that a query can be built before any instance exists.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Pessoal_AtualizacaoDadosFormacao")> _
		Public Property Pk_Pessoal_AtualizacaoDadosFormacao() As Integer
			Get
				' A plain Integer read, because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal_AtualizacaoDadosFormacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Pessoal_AtualizacaoDadosFormacao, value)
			End Set
		End Property

		<XmlAttribute("DescricaoFicheiro")> _
		Public Property DescricaoFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoFicheiro, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		<XmlAttribute("Fk_AcaoFormacao")> _
		Public Property Fk_AcaoFormacao() As Integer
			Get
				' NULL reads as 0. A record with no training action and one linked to action 0
				' look the same here, so use Fk_AcaoFormacaoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AcaoFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AcaoFormacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AcaoFormacaoHasValue() As Boolean
			Get
				' True whenever FK_AcaoFormacao holds a number, 0 included.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AcaoFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets NULL. True writes 0 only if the column was NULL. Example: with NULL,
				' True stores 0; with 6, True keeps 6.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AcaoFormacao)
				If Not value Then
					SetColumnValue(Columns.Fk_AcaoFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AcaoFormacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AtualizacaoDados")> _
		Public Property Fk_AtualizacaoDados() As Integer
			Get
				' Same folding as Fk_AcaoFormacao: NULL reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AtualizacaoDados, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AtualizacaoDadosHasValue() As Boolean
			Get
				' Reports whether FK_AtualizacaoDados is non-NULL, independent of FK_AcaoFormacao.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to NULL. True fills a NULL with 0 and leaves an existing link
				' unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AtualizacaoDados)
				If Not value Then
					SetColumnValue(Columns.Fk_AtualizacaoDados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AtualizacaoDados, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				' Read and written as a String, with no NULL substitution.
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the Add order: 0 is the key, 1 DescricaoFicheiro, 2 Documento, 3
		''' FK_AcaoFormacao, 4 FK_AtualizacaoDados and 5 NomeFicheiro.
		''' </summary>
		Public Shared ReadOnly Property Pk_Pessoal_AtualizacaoDadosFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AcaoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AtualizacaoDadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by every property. Each must match the ColumnName registered in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Exists because a Visual Basic Structure must contain an instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Pessoal_AtualizacaoDadosFormacao As String = "PK_Pessoal_AtualizacaoDadosFormacao"
			Public Shared DescricaoFicheiro As String = "DescricaoFicheiro"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_AcaoFormacao As String = "FK_AcaoFormacao"
			Public Shared Fk_AtualizacaoDados As String = "FK_AtualizacaoDados"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
