Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Escola table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escola
		Inherits ActiveRecord(Of Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved Escola with defaults from SetDefaults. MarkNew makes the next
		''' save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and MarkNew
		''' runs in both cases.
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
		''' Loads the row whose PK_Escola equals keyID, after the schema has been ensured.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the named column. Columns.Nif or Columns.Email give the exact database names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Ensures the table definition exists. Every constructor calls this first, before defaults
		''' or loading.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built lazily on first use while BaseSchema is Nothing, so the shared accessors work
		''' without an instance.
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
			' Runs the build only until IsSchemaInitialized reports True, after which the stored
			' definition is reused.
			If Not IsSchemaInitialized Then
				' Describes table Escola in dbo, accessed through the SubSonicProviderPessoal data
				' source.
				Dim schema As New TableSchema.Table("Escola", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The positions here are what the typed column properties index. The order is
				' CodigoEscolaMISI 0, NomeEscolaImpressao 1, NIFRepresentanteLegal 2, Email 3, Nc
				' 4, NomeEscola 5, Nif 6 and PK_Escola 7. Adding a column anywhere but the end
				' shifts the later indices.
				Dim colvarCodigoEscolaMISI As New TableSchema.TableColumn(schema)
				colvarCodigoEscolaMISI.ColumnName = "CodigoEscolaMISI"
				colvarCodigoEscolaMISI.DataType = DbType.String
				colvarCodigoEscolaMISI.MaxLength = 0
				colvarCodigoEscolaMISI.AutoIncrement = False
				colvarCodigoEscolaMISI.IsNullable = True
				colvarCodigoEscolaMISI.IsPrimaryKey = False
				colvarCodigoEscolaMISI.IsForeignKey = False
				colvarCodigoEscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscolaMISI)

				Dim colvarNomeEscolaImpressao As New TableSchema.TableColumn(schema)
				colvarNomeEscolaImpressao.ColumnName = "NomeEscolaImpressao"
				colvarNomeEscolaImpressao.DataType = DbType.String
				colvarNomeEscolaImpressao.MaxLength = 0
				colvarNomeEscolaImpressao.AutoIncrement = False
				colvarNomeEscolaImpressao.IsNullable = True
				colvarNomeEscolaImpressao.IsPrimaryKey = False
				colvarNomeEscolaImpressao.IsForeignKey = False
				colvarNomeEscolaImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscolaImpressao)

				Dim colvarNIFRepresentanteLegal As New TableSchema.TableColumn(schema)
				colvarNIFRepresentanteLegal.ColumnName = "NIFRepresentanteLegal"
				colvarNIFRepresentanteLegal.DataType = DbType.String
				colvarNIFRepresentanteLegal.MaxLength = 0
				colvarNIFRepresentanteLegal.AutoIncrement = False
				colvarNIFRepresentanteLegal.IsNullable = True
				colvarNIFRepresentanteLegal.IsPrimaryKey = False
				colvarNIFRepresentanteLegal.IsForeignKey = False
				colvarNIFRepresentanteLegal.IsReadOnly = False
				schema.Columns.Add(colvarNIFRepresentanteLegal)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarNc As New TableSchema.TableColumn(schema)
				colvarNc.ColumnName = "Nc"
				colvarNc.DataType = DbType.String
				colvarNc.MaxLength = 0
				colvarNc.AutoIncrement = False
				colvarNc.IsNullable = True
				colvarNc.IsPrimaryKey = False
				colvarNc.IsForeignKey = False
				colvarNc.IsReadOnly = False
				schema.Columns.Add(colvarNc)

				Dim colvarNomeEscola As New TableSchema.TableColumn(schema)
				colvarNomeEscola.ColumnName = "NomeEscola"
				colvarNomeEscola.DataType = DbType.String
				colvarNomeEscola.MaxLength = 0
				colvarNomeEscola.AutoIncrement = False
				colvarNomeEscola.IsNullable = True
				colvarNomeEscola.IsPrimaryKey = False
				colvarNomeEscola.IsForeignKey = False
				colvarNomeEscola.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscola)

				Dim colvarNif As New TableSchema.TableColumn(schema)
				colvarNif.ColumnName = "Nif"
				colvarNif.DataType = DbType.String
				colvarNif.MaxLength = 0
				colvarNif.AutoIncrement = False
				colvarNif.IsNullable = True
				colvarNif.IsPrimaryKey = False
				colvarNif.IsForeignKey = False
				colvarNif.IsReadOnly = False
				schema.Columns.Add(colvarNif)

				' The key is added last. It is non-nullable and AutoIncrement, so the database
				' assigns it on insert.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = True
				colvarPk_Escola.IsNullable = False
				colvarPk_Escola.IsPrimaryKey = True
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				' Publishing to BaseSchema ends the lazy-build checks. AddSchema makes the
				' provider aware of the table by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Escola", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over Escola through Schema, so the definition is in place first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Every column except the key is a nullable string. None of these properties substitutes a
		''' placeholder or offers a HasValue flag; each getter returns GetColumnValue's result
		''' unchanged.
		''' </summary>
		<XmlAttribute("CodigoEscolaMISI")> _
		Public Property CodigoEscolaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaMISI, value)
			End Set
		End Property

		<XmlAttribute("NomeEscolaImpressao")> _
		Public Property NomeEscolaImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscolaImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscolaImpressao, value)
			End Set
		End Property

		<XmlAttribute("NIFRepresentanteLegal")> _
		Public Property NIFRepresentanteLegal() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFRepresentanteLegal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFRepresentanteLegal, value)
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("Nc")> _
		Public Property Nc() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nc, value)
			End Set
		End Property

		<XmlAttribute("NomeEscola")> _
		Public Property NomeEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscola, value)
			End Set
		End Property

		<XmlAttribute("Nif")> _
		Public Property Nif() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nif)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nif, value)
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because PK_Escola is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns index 0 of the schema's column list, which is CodigoEscolaMISI.
		''' </summary>
		Public Shared ReadOnly Property CodigoEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NIFRepresentanteLegalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Returns index 7, the key, which is the last of the eight columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the names passed to GetColumnValue and SetColumnValue. The x field satisfies the
		''' Visual Basic rule that a structure must have an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodigoEscolaMISI As String = "CodigoEscolaMISI"
			Public Shared NomeEscolaImpressao As String = "NomeEscolaImpressao"
			Public Shared NIFRepresentanteLegal As String = "NIFRepresentanteLegal"
			Public Shared Email As String = "Email"
			Public Shared Nc As String = "Nc"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared Nif As String = "Nif"
			''' <summary>
			''' The database name uses an uppercase PK, while the property is named Pk_Escola.
			''' </summary>
			Public Shared Pk_Escola As String = "PK_Escola"
		End Structure
#End Region
	End Class
End Namespace
