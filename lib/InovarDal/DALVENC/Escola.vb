Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Escola table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escola
		Inherits ActiveRecord(Of Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved Escola in three steps: schema first, then defaults, then MarkNew, so
		''' the first save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. True swaps in ForceDefaults, False leaves the columns
		''' untouched, and both paths mark the record new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private indirection shared by the constructors that apply default values.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing school by primary key, which for this table is PK_Escola rather than a
		''' column named Id. The record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against the table's column names, so pass an entry from Columns,
		''' for example Columns.Nc.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs before anything else in each constructor and also from Schema, so column metadata
		''' exists before defaults are set or rows are loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when no constructor has run yet, so shared members like
		''' CreateQuery and the typed column accessors are usable straight away.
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
		''' Column order here is a contract: the typed column accessors read Schema.Columns by
		''' position. Adding, removing or reordering an Add call shifts every later accessor. The
		''' whole build and provider registration happen only while IsSchemaInitialized reports
		''' false.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Declares table Escola under schema dbo on the provider named
				' SubSonicProviderVencimentos. The same provider name is used when registering the
				' schema at the end.
				Dim schema As New TableSchema.Table("Escola", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every text column in this table is declared as a nullable String with MaxLength
				' 0. This first one lands at index 0.
				Dim colvarAutonomiaPedagogica As New TableSchema.TableColumn(schema)
				colvarAutonomiaPedagogica.ColumnName = "AutonomiaPedagogica"
				colvarAutonomiaPedagogica.DataType = DbType.String
				colvarAutonomiaPedagogica.MaxLength = 0
				colvarAutonomiaPedagogica.AutoIncrement = False
				colvarAutonomiaPedagogica.IsNullable = True
				colvarAutonomiaPedagogica.IsPrimaryKey = False
				colvarAutonomiaPedagogica.IsForeignKey = False
				colvarAutonomiaPedagogica.IsReadOnly = False
				schema.Columns.Add(colvarAutonomiaPedagogica)

				' Index 1.
				Dim colvarEscolaX As New TableSchema.TableColumn(schema)
				colvarEscolaX.ColumnName = "EscolaX"
				colvarEscolaX.DataType = DbType.String
				colvarEscolaX.MaxLength = 0
				colvarEscolaX.AutoIncrement = False
				colvarEscolaX.IsNullable = True
				colvarEscolaX.IsPrimaryKey = False
				colvarEscolaX.IsForeignKey = False
				colvarEscolaX.IsReadOnly = False
				schema.Columns.Add(colvarEscolaX)

				' Index 2.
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

				' Index 3. Telefone and Fax, like the other text columns, are plain String with no
				' format rule in the schema.
				Dim colvarTelefone As New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.String
				colvarTelefone.MaxLength = 0
				colvarTelefone.AutoIncrement = False
				colvarTelefone.IsNullable = True
				colvarTelefone.IsPrimaryKey = False
				colvarTelefone.IsForeignKey = False
				colvarTelefone.IsReadOnly = False
				schema.Columns.Add(colvarTelefone)

				Dim colvarFax As New TableSchema.TableColumn(schema)
				colvarFax.ColumnName = "Fax"
				colvarFax.DataType = DbType.String
				colvarFax.MaxLength = 0
				colvarFax.AutoIncrement = False
				colvarFax.IsNullable = True
				colvarFax.IsPrimaryKey = False
				colvarFax.IsForeignKey = False
				colvarFax.IsReadOnly = False
				schema.Columns.Add(colvarFax)

				' Index 5.
				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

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

				' Index 7; the column name is spelled Codigonovo exactly as in Columns.
				Dim colvarCodigonovo As New TableSchema.TableColumn(schema)
				colvarCodigonovo.ColumnName = "Codigonovo"
				colvarCodigonovo.DataType = DbType.String
				colvarCodigonovo.MaxLength = 0
				colvarCodigonovo.AutoIncrement = False
				colvarCodigonovo.IsNullable = True
				colvarCodigonovo.IsPrimaryKey = False
				colvarCodigonovo.IsForeignKey = False
				colvarCodigonovo.IsReadOnly = False
				schema.Columns.Add(colvarCodigonovo)

				Dim colvarLocal As New TableSchema.TableColumn(schema)
				colvarLocal.ColumnName = "Local"
				colvarLocal.DataType = DbType.String
				colvarLocal.MaxLength = 0
				colvarLocal.AutoIncrement = False
				colvarLocal.IsNullable = True
				colvarLocal.IsPrimaryKey = False
				colvarLocal.IsForeignKey = False
				colvarLocal.IsReadOnly = False
				schema.Columns.Add(colvarLocal)

				' Indices 9 and 10 go to the two NIF columns, in this order.
				Dim colvarNIFDiretor As New TableSchema.TableColumn(schema)
				colvarNIFDiretor.ColumnName = "NIFDiretor"
				colvarNIFDiretor.DataType = DbType.String
				colvarNIFDiretor.MaxLength = 0
				colvarNIFDiretor.AutoIncrement = False
				colvarNIFDiretor.IsNullable = True
				colvarNIFDiretor.IsPrimaryKey = False
				colvarNIFDiretor.IsForeignKey = False
				colvarNIFDiretor.IsReadOnly = False
				schema.Columns.Add(colvarNIFDiretor)

				Dim colvarNIFDiretorPedagogico As New TableSchema.TableColumn(schema)
				colvarNIFDiretorPedagogico.ColumnName = "NIFDiretorPedagogico"
				colvarNIFDiretorPedagogico.DataType = DbType.String
				colvarNIFDiretorPedagogico.MaxLength = 0
				colvarNIFDiretorPedagogico.AutoIncrement = False
				colvarNIFDiretorPedagogico.IsNullable = True
				colvarNIFDiretorPedagogico.IsPrimaryKey = False
				colvarNIFDiretorPedagogico.IsForeignKey = False
				colvarNIFDiretorPedagogico.IsReadOnly = False
				schema.Columns.Add(colvarNIFDiretorPedagogico)

				Dim colvarNib As New TableSchema.TableColumn(schema)
				colvarNib.ColumnName = "Nib"
				colvarNib.DataType = DbType.String
				colvarNib.MaxLength = 0
				colvarNib.AutoIncrement = False
				colvarNib.IsNullable = True
				colvarNib.IsPrimaryKey = False
				colvarNib.IsForeignKey = False
				colvarNib.IsReadOnly = False
				schema.Columns.Add(colvarNib)

				' Indices 12 to 14 are the three SS columns, added in the order Codigo, Descricao,
				' Numero.
				Dim colvarCodigoSS As New TableSchema.TableColumn(schema)
				colvarCodigoSS.ColumnName = "CodigoSS"
				colvarCodigoSS.DataType = DbType.String
				colvarCodigoSS.MaxLength = 0
				colvarCodigoSS.AutoIncrement = False
				colvarCodigoSS.IsNullable = True
				colvarCodigoSS.IsPrimaryKey = False
				colvarCodigoSS.IsForeignKey = False
				colvarCodigoSS.IsReadOnly = False
				schema.Columns.Add(colvarCodigoSS)

				Dim colvarDescricaoSS As New TableSchema.TableColumn(schema)
				colvarDescricaoSS.ColumnName = "DescricaoSS"
				colvarDescricaoSS.DataType = DbType.String
				colvarDescricaoSS.MaxLength = 0
				colvarDescricaoSS.AutoIncrement = False
				colvarDescricaoSS.IsNullable = True
				colvarDescricaoSS.IsPrimaryKey = False
				colvarDescricaoSS.IsForeignKey = False
				colvarDescricaoSS.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSS)

				Dim colvarNumeroSS As New TableSchema.TableColumn(schema)
				colvarNumeroSS.ColumnName = "NumeroSS"
				colvarNumeroSS.DataType = DbType.String
				colvarNumeroSS.MaxLength = 0
				colvarNumeroSS.AutoIncrement = False
				colvarNumeroSS.IsNullable = True
				colvarNumeroSS.IsPrimaryKey = False
				colvarNumeroSS.IsForeignKey = False
				colvarNumeroSS.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSS)

				' The key is added last, at index 15, after the fifteen text columns. It is the
				' only non-nullable and auto-increment column in this table.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				' The database name is PK_Escola, while the property and XML attribute use
				' Pk_Escola. Lookups go through Columns.Pk_Escola, which holds the database
				' spelling.
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = True
				colvarPk_Escola.IsNullable = False
				colvarPk_Escola.IsPrimaryKey = True
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				' Assigning BaseSchema before registration makes Schema return this table from now
				' on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Escola", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over this table, obtained via Schema so the definition is built if
		''' missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("AutonomiaPedagogica")> _
		Public Property AutonomiaPedagogica() As String
			Get
				' String columns get no substitute value: whatever GetColumnValue yields for a
				' null column is returned as is. The nullable integer and date columns in the
				' sibling tables are mapped to 0 or 1900-01-01 instead.
				Return GetColumnValue(Of String)(Columns.AutonomiaPedagogica)
			End Get
			Set(ByVal value As String)
				' Stores the value under the column name from Columns. No length check is made
				' here, and the schema declares MaxLength 0 for every text column.
				SetColumnValue(Columns.AutonomiaPedagogica, value)
			End Set
		End Property

		<XmlAttribute("EscolaX")> _
		Public Property EscolaX() As String
			Get
				' Same pass-through read as the other text columns; there is no companion HasValue
				' flag for strings.
				Return GetColumnValue(Of String)(Columns.EscolaX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscolaX, value)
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

		<XmlAttribute("Telefone")> _
		Public Property Telefone() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone, value)
			End Set
		End Property

		<XmlAttribute("Fax")> _
		Public Property Fax() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fax)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fax, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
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

		<XmlAttribute("Codigonovo")> _
		Public Property Codigonovo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigonovo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigonovo, value)
			End Set
		End Property

		<XmlAttribute("Local")> _
		Public Property Local() As String
			Get
				' The property is named Local, and the column name string in Columns matches it
				' exactly.
				Return GetColumnValue(Of String)(Columns.Local)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Local, value)
			End Set
		End Property

		<XmlAttribute("NIFDiretor")> _
		Public Property NIFDiretor() As String
			Get
				' Reads and writes the NIFDiretor column; NIFDiretorPedagogico below is a separate
				' column at the next index.
				Return GetColumnValue(Of String)(Columns.NIFDiretor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFDiretor, value)
			End Set
		End Property

		<XmlAttribute("NIFDiretorPedagogico")> _
		Public Property NIFDiretorPedagogico() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFDiretorPedagogico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFDiretorPedagogico, value)
			End Set
		End Property

		<XmlAttribute("Nib")> _
		Public Property Nib() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nib)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nib, value)
			End Set
		End Property

		<XmlAttribute("CodigoSS")> _
		Public Property CodigoSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoSS, value)
			End Set
		End Property

		<XmlAttribute("DescricaoSS")> _
		Public Property DescricaoSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSS, value)
			End Set
		End Property

		<XmlAttribute("NumeroSS")> _
		Public Property NumeroSS() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroSS)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroSS, value)
			End Set
		End Property

		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				' Read as a plain Integer with no null handling, relying on the column being
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0: the first Add, AutonomiaPedagogica.
		''' </summary>
		Public Shared ReadOnly Property AutonomiaPedagogicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, the second column added.
		''' </summary>
		Public Shared ReadOnly Property EscolaXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, matching the third Add.
		''' </summary>
		Public Shared ReadOnly Property NcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, the fourth Add.
		''' </summary>
		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4.
		''' </summary>
		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5.
		''' </summary>
		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6.
		''' </summary>
		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7, the Codigonovo Add.
		''' </summary>
		Public Shared ReadOnly Property CodigonovoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8.
		''' </summary>
		Public Shared ReadOnly Property LocalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9, the first of the two NIF columns.
		''' </summary>
		Public Shared ReadOnly Property NIFDiretorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10, the second NIF column.
		''' </summary>
		Public Shared ReadOnly Property NIFDiretorPedagogicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11.
		''' </summary>
		Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12, the first of the three SS columns.
		''' </summary>
		Public Shared ReadOnly Property CodigoSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13.
		''' </summary>
		Public Shared ReadOnly Property DescricaoSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14, the last text column.
		''' </summary>
		Public Shared ReadOnly Property NumeroSSColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is the last of the sixteen columns added. If a column is ever inserted before
		''' the key, this index must move with it.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The field x exists only because a Visual Basic structure needs an instance member. The
		''' shared strings are the names passed to GetColumnValue and SetColumnValue, and they must
		''' equal the ColumnName values in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared AutonomiaPedagogica As String = "AutonomiaPedagogica"
			Public Shared EscolaX As String = "EscolaX"
			Public Shared Nc As String = "Nc"
			Public Shared Telefone As String = "Telefone"
			Public Shared Fax As String = "Fax"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Email As String = "Email"
			Public Shared Codigonovo As String = "Codigonovo"
			Public Shared Local As String = "Local"
			Public Shared NIFDiretor As String = "NIFDiretor"
			Public Shared NIFDiretorPedagogico As String = "NIFDiretorPedagogico"
			Public Shared Nib As String = "Nib"
			Public Shared CodigoSS As String = "CodigoSS"
			Public Shared DescricaoSS As String = "DescricaoSS"
			Public Shared NumeroSS As String = "NumeroSS"
			''' <summary>
			''' Holds PK_Escola in the database's casing, while the member itself is spelled
			''' Pk_Escola.
			''' </summary>
			Public Shared Pk_Escola As String = "PK_Escola"
		End Structure
#End Region
	End Class
End Namespace
