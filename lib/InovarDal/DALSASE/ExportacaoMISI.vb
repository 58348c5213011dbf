Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ExportacaoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExportacaoMISI
		Inherits ActiveRecord(Of ExportacaoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first, then applies defaults, then calls MarkNew, so the new record
		''' has column definitions to default and is saved by insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True swaps in ForceDefaults and False leaves every column
		''' unset; the record is marked new in both cases.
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
		''' Fetches the row whose PK_ExportacaoMISI equals keyID, instead of marking the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. Taking the names from the Columns
		''' structure below avoids mismatches with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the entry point every constructor uses to make sure the table description exists
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily while BaseSchema is still Nothing, so shared callers such as
		''' CreateQuery need no instance.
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
		''' Describes dbo.S_ExportacaoMISI as seven columns, one auto-increment key and six nullable
		''' strings, and registers it with the SubSonicProviderSase provider once per
		''' initialization. The add order is the index order used by the typed column properties,
		''' from 0 for the key to 6 for TelefoneResponsavel.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ExportacaoMISI", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is a database-generated Int32 and is the only column here that is not
				' nullable.
				Dim colvarPk_ExportacaoMISI As New TableSchema.TableColumn(schema)
				colvarPk_ExportacaoMISI.ColumnName = "PK_ExportacaoMISI"
				colvarPk_ExportacaoMISI.DataType = DbType.Int32
				colvarPk_ExportacaoMISI.MaxLength = 0
				colvarPk_ExportacaoMISI.AutoIncrement = True
				colvarPk_ExportacaoMISI.IsNullable = False
				colvarPk_ExportacaoMISI.IsPrimaryKey = True
				colvarPk_ExportacaoMISI.IsForeignKey = False
				colvarPk_ExportacaoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_ExportacaoMISI)

				' All six text columns share this shape: DbType.String, MaxLength 0 and nullable,
				' so no length is declared for any of them.
				Dim colvarCodigoEscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaAgrupamento.ColumnName = "CodigoEscolaAgrupamento"
				colvarCodigoEscolaAgrupamento.DataType = DbType.String
				colvarCodigoEscolaAgrupamento.MaxLength = 0
				colvarCodigoEscolaAgrupamento.AutoIncrement = False
				colvarCodigoEscolaAgrupamento.IsNullable = True
				colvarCodigoEscolaAgrupamento.IsPrimaryKey = False
				colvarCodigoEscolaAgrupamento.IsForeignKey = False
				colvarCodigoEscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaAgrupamento)

				Dim colvarEmailResponsavel As New TableSchema.TableColumn(schema)
				colvarEmailResponsavel.ColumnName = "EmailResponsavel"
				colvarEmailResponsavel.DataType = DbType.String
				colvarEmailResponsavel.MaxLength = 0
				colvarEmailResponsavel.AutoIncrement = False
				colvarEmailResponsavel.IsNullable = True
				colvarEmailResponsavel.IsPrimaryKey = False
				colvarEmailResponsavel.IsForeignKey = False
				colvarEmailResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarEmailResponsavel)

				Dim colvarFaxResponsavel As New TableSchema.TableColumn(schema)
				colvarFaxResponsavel.ColumnName = "FaxResponsavel"
				colvarFaxResponsavel.DataType = DbType.String
				colvarFaxResponsavel.MaxLength = 0
				colvarFaxResponsavel.AutoIncrement = False
				colvarFaxResponsavel.IsNullable = True
				colvarFaxResponsavel.IsPrimaryKey = False
				colvarFaxResponsavel.IsForeignKey = False
				colvarFaxResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarFaxResponsavel)

				Dim colvarNomeResponsavel As New TableSchema.TableColumn(schema)
				colvarNomeResponsavel.ColumnName = "NomeResponsavel"
				colvarNomeResponsavel.DataType = DbType.String
				colvarNomeResponsavel.MaxLength = 0
				colvarNomeResponsavel.AutoIncrement = False
				colvarNomeResponsavel.IsNullable = True
				colvarNomeResponsavel.IsPrimaryKey = False
				colvarNomeResponsavel.IsForeignKey = False
				colvarNomeResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarNomeResponsavel)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarTelefoneResponsavel As New TableSchema.TableColumn(schema)
				colvarTelefoneResponsavel.ColumnName = "TelefoneResponsavel"
				colvarTelefoneResponsavel.DataType = DbType.String
				colvarTelefoneResponsavel.MaxLength = 0
				colvarTelefoneResponsavel.AutoIncrement = False
				colvarTelefoneResponsavel.IsNullable = True
				colvarTelefoneResponsavel.IsPrimaryKey = False
				colvarTelefoneResponsavel.IsForeignKey = False
				colvarTelefoneResponsavel.IsReadOnly = False
				schema.Columns.Add(colvarTelefoneResponsavel)

				' Assigning BaseSchema is what stops the Schema property from calling SetSQLProps
				' again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ExportacaoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over this table. Reading Schema here builds the table description first
		''' if it does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ExportacaoMISI")> _
		Public Property Pk_ExportacaoMISI() As Integer
			Get
				' The key is read as a plain Integer because its column is not nullable, and
				' unlike the nullable columns elsewhere it has no HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_ExportacaoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExportacaoMISI, value)
			End Set
		End Property

		''' <summary>
		''' The text properties have no null mapping and no HasValue companion. Whatever
		''' GetColumnValue returns for the column is handed back unchanged.
		''' </summary>
		<XmlAttribute("CodigoEscolaAgrupamento")> _
		Public Property CodigoEscolaAgrupamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaAgrupamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaAgrupamento, value)
			End Set
		End Property

		<XmlAttribute("EmailResponsavel")> _
		Public Property EmailResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailResponsavel, value)
			End Set
		End Property

		<XmlAttribute("FaxResponsavel")> _
		Public Property FaxResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.FaxResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FaxResponsavel, value)
			End Set
		End Property

		<XmlAttribute("NomeResponsavel")> _
		Public Property NomeResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeResponsavel, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' This is the last of the text columns, sitting at index 6 in the schema.
		''' </summary>
		<XmlAttribute("TelefoneResponsavel")> _
		Public Property TelefoneResponsavel() As String
			Get
				Return GetColumnValue(Of String)(Columns.TelefoneResponsavel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TelefoneResponsavel, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key because it was added first in GetTableSchema, and each typed column
		''' property below depends on that same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ExportacaoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FaxResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the last column added, so a new column appended in GetTableSchema would take
		''' index 7.
		''' </summary>
		Public Shared ReadOnly Property TelefoneResponsavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the shared column-name strings used by every accessor above. The field x is the
		''' single instance member a Visual Basic Structure needs in order to compile.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The property is spelled Pk_ but the database column is PK_, and the string value is
			''' what gets sent to the database.
			''' </summary>
			Public Shared Pk_ExportacaoMISI As String = "PK_ExportacaoMISI"
			Public Shared CodigoEscolaAgrupamento As String = "CodigoEscolaAgrupamento"
			Public Shared EmailResponsavel As String = "EmailResponsavel"
			Public Shared FaxResponsavel As String = "FaxResponsavel"
			Public Shared NomeResponsavel As String = "NomeResponsavel"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared TelefoneResponsavel As String = "TelefoneResponsavel"
		End Structure
#End Region
	End Class
End Namespace
