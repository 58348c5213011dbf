Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroADSE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroADSE
		Inherits ActiveRecord(Of FicheiroADSE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record in a fixed order. First the table schema is built or reused,
		''' so the column setters have columns to work against. Then SetDefaults fills the column
		''' defaults. Last, MarkNew flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This variant never calls SetDefaults, and ForceDefaults runs only when
		''' useDatabaseDefaults is True. Passing False therefore leaves the record with no defaults
		''' applied at all, but MarkNew still runs either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the parameterless, key and column constructors share one step.
		''' The useDatabaseDefaults constructor deliberately skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value, which here is PK_FicheiroADSE. Unlike
		''' the first two constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. columnName must be a database column
		''' name such as the ones held in Columns, e.g. "PK_FicheiroADSE" with its capitals, not the
		''' property spelling Pk_FicheiroADSE.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this before any column access. It forwards to GetTableSchema,
		''' which does real work only while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing. This lets shared members
		''' such as CreateQuery and the typed column accessors run before any record has been
		''' constructed.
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
		''' Builds the FicheiroADSE table description, guarded by IsSchemaInitialized, then stores
		''' it in BaseSchema and registers it with the provider. The order of the Columns.Add calls
		''' fixes the indexes the typed column accessors read: PK_FicheiroADSE is 0, Ano 1, Mes 2,
		''' FK_Escola 3, and so on up to NumeroFicheiro at 9.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here and in the AddSchema call at the end are the same string.
				' The schema is therefore registered on the same provider the table is bound to.
				Dim schema As New TableSchema.Table("FicheiroADSE", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column is the only one declared non-nullable, and it is marked
				' auto-increment and primary key.
				Dim colvarPk_FicheiroADSE As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroADSE.ColumnName = "PK_FicheiroADSE"
				colvarPk_FicheiroADSE.DataType = DbType.Int32
				colvarPk_FicheiroADSE.MaxLength = 0
				colvarPk_FicheiroADSE.AutoIncrement = True
				colvarPk_FicheiroADSE.IsNullable = False
				colvarPk_FicheiroADSE.IsPrimaryKey = True
				colvarPk_FicheiroADSE.IsForeignKey = False
				colvarPk_FicheiroADSE.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroADSE)

				' Every column after the key is declared nullable. The numeric properties below
				' therefore map a database null to 0 and offer a separate HasValue flag.
				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarCodigoServico As New TableSchema.TableColumn(schema)
				colvarCodigoServico.ColumnName = "CodigoServico"
				colvarCodigoServico.DataType = DbType.String
				colvarCodigoServico.MaxLength = 0
				colvarCodigoServico.AutoIncrement = False
				colvarCodigoServico.IsNullable = True
				colvarCodigoServico.IsPrimaryKey = False
				colvarCodigoServico.IsForeignKey = False
				colvarCodigoServico.IsReadOnly = False
				schema.Columns.Add(colvarCodigoServico)

				Dim colvarNipc As New TableSchema.TableColumn(schema)
				colvarNipc.ColumnName = "Nipc"
				colvarNipc.DataType = DbType.String
				colvarNipc.MaxLength = 0
				colvarNipc.AutoIncrement = False
				colvarNipc.IsNullable = True
				colvarNipc.IsPrimaryKey = False
				colvarNipc.IsForeignKey = False
				colvarNipc.IsReadOnly = False
				schema.Columns.Add(colvarNipc)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarReferenciaDUC As New TableSchema.TableColumn(schema)
				colvarReferenciaDUC.ColumnName = "ReferenciaDUC"
				colvarReferenciaDUC.DataType = DbType.String
				colvarReferenciaDUC.MaxLength = 0
				colvarReferenciaDUC.AutoIncrement = False
				colvarReferenciaDUC.IsNullable = True
				colvarReferenciaDUC.IsPrimaryKey = False
				colvarReferenciaDUC.IsForeignKey = False
				colvarReferenciaDUC.IsReadOnly = False
				schema.Columns.Add(colvarReferenciaDUC)

				' RetencaoOE is the only floating-point column, so its property uses Nullable(Of
				' Double) instead of Nullable(Of Integer).
				Dim colvarRetencaoOE As New TableSchema.TableColumn(schema)
				colvarRetencaoOE.ColumnName = "RetencaoOE"
				colvarRetencaoOE.DataType = DbType.Double
				colvarRetencaoOE.MaxLength = 0
				colvarRetencaoOE.AutoIncrement = False
				colvarRetencaoOE.IsNullable = True
				colvarRetencaoOE.IsPrimaryKey = False
				colvarRetencaoOE.IsForeignKey = False
				colvarRetencaoOE.IsReadOnly = False
				schema.Columns.Add(colvarRetencaoOE)

				Dim colvarNumeroFicheiro As New TableSchema.TableColumn(schema)
				colvarNumeroFicheiro.ColumnName = "NumeroFicheiro"
				colvarNumeroFicheiro.DataType = DbType.String
				colvarNumeroFicheiro.MaxLength = 0
				colvarNumeroFicheiro.AutoIncrement = False
				colvarNumeroFicheiro.IsNullable = True
				colvarNumeroFicheiro.IsPrimaryKey = False
				colvarNumeroFicheiro.IsForeignKey = False
				colvarNumeroFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNumeroFicheiro)

				' BaseSchema is assigned here, so from now on Schema returns this same table
				' instance instead of rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroADSE", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be created even if no record
		''' has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with no null-to-0 mapping and no HasValue companion,
		''' unlike the nullable numeric columns that follow.
		''' </summary>
		<XmlAttribute("Pk_FicheiroADSE")> _
		Public Property Pk_FicheiroADSE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroADSE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroADSE, value)
			End Set
		End Property

		''' <summary>
		''' A null Ano reads as 0, so this getter alone cannot tell a stored 0 from a missing value;
		''' AnoHasValue makes that distinction.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports whether Ano is non-null. In the setter, False writes null and True
		''' writes 0 only when the column is currently null. So setting True on Ano = 2020 keeps
		''' 2020, while setting True on a null Ano makes it 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping as Ano; pair it with MesHasValue to detect a null.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as AnoHasValue: False clears Mes to null, and True fills in 0
		''' only if Mes is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_Escola is null. Columns maps the property name Fk_Escola to the
		''' database spelling "FK_Escola".
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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
		''' False clears FK_Escola to null, and True sets it to 0 only when it is null, keeping any
		''' existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string columns have no HasValue companion and no default mapping; the getter returns
		''' whatever GetColumnValue(Of String) yields.
		''' </summary>
		<XmlAttribute("CodigoServico")> _
		Public Property CodigoServico() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoServico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoServico, value)
			End Set
		End Property

		<XmlAttribute("Nipc")> _
		Public Property Nipc() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nipc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nipc, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("ReferenciaDUC")> _
		Public Property ReferenciaDUC() As String
			Get
				Return GetColumnValue(Of String)(Columns.ReferenciaDUC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ReferenciaDUC, value)
			End Set
		End Property

		''' <summary>
		''' A null RetencaoOE reads as 0, with the same ambiguity as the integer columns.
		''' </summary>
		<XmlAttribute("RetencaoOE")> _
		Public Property RetencaoOE() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoOE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.RetencaoOE, value)
			End Set
		End Property

		''' <summary>
		''' False writes null, and True writes 0 only when the column is null, so an existing value
		''' such as 12.5 is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property RetencaoOEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoOE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.RetencaoOE)
				If Not value Then
					SetColumnValue(Columns.RetencaoOE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RetencaoOE, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroFicheiro")> _
		Public Property NumeroFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds only because PK_FicheiroADSE is added first in GetTableSchema. Inserting
		''' or reordering columns there shifts every index in this region.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroADSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_Escola here because it is added after Ano and Mes. FicheiroBanco
				' orders these three columns differently, so indexes cannot be copied between the
				' two classes.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoServicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NipcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ReferenciaDUCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property RetencaoOEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroFicheiroColumn() As TableSchema.TableColumn
			Get
				' NumeroFicheiro is at index 9, the last column. The ten indexes in this region
				' must stay in step with the ten Columns.Add calls.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the property getters and setters pass to
		''' GetColumnValue and SetColumnValue. The string values, not the field names, must equal
		''' the ColumnName strings in GetTableSchema; for example, field Fk_Escola holds
		''' "FK_Escola".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field or event, and this
			''' field meets that requirement. The shared fields carry the names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FicheiroADSE As String = "PK_FicheiroADSE"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared CodigoServico As String = "CodigoServico"
			Public Shared Nipc As String = "Nipc"
			Public Shared Nome As String = "Nome"
			Public Shared ReferenciaDUC As String = "ReferenciaDUC"
			Public Shared RetencaoOE As String = "RetencaoOE"
			Public Shared NumeroFicheiro As String = "NumeroFicheiro"
		End Structure
#End Region
	End Class
End Namespace
