Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasAgrupamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasAgrupamento
		Inherits ActiveRecord(Of EscolasAgrupamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a fresh row. The schema is built first because SetDefaults
		''' and every column accessor read it. Schema defaults come next. MarkNew runs last, so a
		''' later save is treated as an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This new-row constructor never calls InitSetDefaults. With useDatabaseDefaults False the
		''' record starts with no defaults applied at all; with True, ForceDefaults supplies them.
		''' MarkNew runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that lets the loading constructors share the same defaults step as the
		''' parameterless one.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_EscolaAgrupamento. Defaults are set before
		''' the load, so any column the load fills overwrites them. Unlike the parameterless
		''' constructor there is no MarkNew here; the record's state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column name and value. Pass one of the Columns strings, such as
		''' Columns.CodigoEscola, so the name matches the schema's ColumnName exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It only delegates to GetTableSchema, which does
		''' nothing once the schema is initialized, so repeated calls do no rebuilding.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Entry point for shared callers such as CreateQuery and the typed column accessors, which
		''' can run before any instance exists. When BaseSchema is still Nothing, it builds the
		''' schema on first use.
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
		''' Builds the table description once, guarded by IsSchemaInitialized. It fills the column
		''' list, stores it in BaseSchema and registers it with the provider under the table name.
		''' Column order matters: the typed column accessors read Schema.Columns by position, so
		''' inserting, removing or reordering an Add call shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name here must match the ones passed to AddSchema at
				' the end of this block.
				Dim schema As New TableSchema.Table("D_EscolasAgrupamento", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0, the auto-increment, non-nullable primary key. Because it cannot be
				' NULL, its property reads a plain Integer and has no HasValue companion.
				Dim colvarPk_EscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarPk_EscolaAgrupamento.ColumnName = "PK_EscolaAgrupamento"
				colvarPk_EscolaAgrupamento.DataType = DbType.Int32
				colvarPk_EscolaAgrupamento.MaxLength = 0
				colvarPk_EscolaAgrupamento.AutoIncrement = True
				colvarPk_EscolaAgrupamento.IsNullable = False
				colvarPk_EscolaAgrupamento.IsPrimaryKey = True
				colvarPk_EscolaAgrupamento.IsForeignKey = False
				colvarPk_EscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaAgrupamento)

				' Index 1, a nullable boolean; the Activa property maps NULL to False.
				Dim colvarActiva As New TableSchema.TableColumn(schema)
				colvarActiva.ColumnName = "Activa"
				colvarActiva.DataType = DbType.Boolean
				colvarActiva.MaxLength = 0
				colvarActiva.AutoIncrement = False
				colvarActiva.IsNullable = True
				colvarActiva.IsPrimaryKey = False
				colvarActiva.IsForeignKey = False
				colvarActiva.IsReadOnly = False
				schema.Columns.Add(colvarActiva)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.String
				colvarCodigoEscola.MaxLength = 0
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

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

				' Index 4, declared as a foreign key to D_Escola. It is nullable, so its property
				' maps NULL to 0.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Index 5, declared as a foreign key to D_EscolaSede, with the same NULL-to-0
				' mapping in its property.
				Dim colvarFk_EscolaSede As New TableSchema.TableColumn(schema)
				colvarFk_EscolaSede.ColumnName = "FK_EscolaSede"
				colvarFk_EscolaSede.DataType = DbType.Int32
				colvarFk_EscolaSede.MaxLength = 0
				colvarFk_EscolaSede.AutoIncrement = False
				colvarFk_EscolaSede.IsNullable = True
				colvarFk_EscolaSede.IsPrimaryKey = False
				colvarFk_EscolaSede.IsForeignKey = True
				colvarFk_EscolaSede.IsReadOnly = False
				colvarFk_EscolaSede.ForeignKeyTableName = "D_EscolaSede"
				schema.Columns.Add(colvarFk_EscolaSede)

				' Index 6. This is a plain string column with IsForeignKey False.
				Dim colvarFkEstabelecimento As New TableSchema.TableColumn(schema)
				colvarFkEstabelecimento.ColumnName = "FkEstabelecimento"
				colvarFkEstabelecimento.DataType = DbType.String
				colvarFkEstabelecimento.MaxLength = 0
				colvarFkEstabelecimento.AutoIncrement = False
				colvarFkEstabelecimento.IsNullable = True
				colvarFkEstabelecimento.IsPrimaryKey = False
				colvarFkEstabelecimento.IsForeignKey = False
				colvarFkEstabelecimento.IsReadOnly = False
				schema.Columns.Add(colvarFkEstabelecimento)

				' Index 7, a nullable integer kept separate from the primary key at index 0.
				Dim colvarIDEscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarIDEscolaAgrupamento.ColumnName = "IDEscolaAgrupamento"
				colvarIDEscolaAgrupamento.DataType = DbType.Int32
				colvarIDEscolaAgrupamento.MaxLength = 0
				colvarIDEscolaAgrupamento.AutoIncrement = False
				colvarIDEscolaAgrupamento.IsNullable = True
				colvarIDEscolaAgrupamento.IsPrimaryKey = False
				colvarIDEscolaAgrupamento.IsForeignKey = False
				colvarIDEscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarIDEscolaAgrupamento)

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

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				' Index 10, a nullable integer marked neither as primary key nor as foreign key.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = False
				colvarPk_Escola.IsNullable = True
				colvarPk_Escola.IsPrimaryKey = False
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				Dim colvarSIGESAgrupamentoID As New TableSchema.TableColumn(schema)
				colvarSIGESAgrupamentoID.ColumnName = "SIGESAgrupamentoID"
				colvarSIGESAgrupamentoID.DataType = DbType.String
				colvarSIGESAgrupamentoID.MaxLength = 0
				colvarSIGESAgrupamentoID.AutoIncrement = False
				colvarSIGESAgrupamentoID.IsNullable = True
				colvarSIGESAgrupamentoID.IsPrimaryKey = False
				colvarSIGESAgrupamentoID.IsForeignKey = False
				colvarSIGESAgrupamentoID.IsReadOnly = False
				schema.Columns.Add(colvarSIGESAgrupamentoID)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				' BaseSchema is assigned only after all thirteen columns have been added, so it
				' does not point at a partly built table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_EscolasAgrupamento", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. It goes through Schema, so it works before any instance
		''' has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, with no NULL mapping, because the column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EscolaAgrupamento")> _
		Public Property Pk_EscolaAgrupamento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaAgrupamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaAgrupamento, value)
			End Set
		End Property

		''' <summary>
		''' The getter collapses NULL to False, so a False result may mean either a stored False or
		''' no value; ActivaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("Activa")> _
		Public Property Activa() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activa, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output. Setting False writes NULL. Setting True
		''' fills a NULL column with False and leaves any existing value untouched. Example: with
		''' Activa stored as True, setting ActivaHasValue True keeps True; setting it False makes
		''' Activa read False and ActivaHasValue read False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivaHasValue() As Boolean
			Get
				' Reads the raw nullable value, so this is the only property that reveals whether
				' the column is NULL.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If Not value Then
					SetColumnValue(Columns.Activa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activa, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String properties return whatever GetColumnValue gives, with no NULL-to-default mapping,
		''' unlike the integer and boolean properties.
		''' </summary>
		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscolaMISI")> _
		Public Property CodigoEscolaMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoEscolaMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoEscolaMISI, value)
			End Set
		End Property

		''' <summary>
		''' The Columns constant holds the exact schema name "FK_Escola", so reads and writes reach
		''' the right column even though the property name's casing differs.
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
		''' Same pattern as ActivaHasValue, with 0 as the filler value. Example: if FK_Escola is
		''' NULL, Fk_Escola reads 0. After setting Fk_EscolaHasValue True, 0 is stored, Fk_Escola
		''' still reads 0, and the flag now reads True.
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

		<XmlAttribute("Fk_EscolaSede")> _
		Public Property Fk_EscolaSede() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscolaSede, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaSedeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscolaSede)
				If Not value Then
					SetColumnValue(Columns.Fk_EscolaSede, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscolaSede, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FkEstabelecimento")> _
		Public Property FkEstabelecimento() As String
			Get
				Return GetColumnValue(Of String)(Columns.FkEstabelecimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FkEstabelecimento, value)
			End Set
		End Property

		''' <summary>
		''' A nullable integer separate from Pk_EscolaAgrupamento; NULL reads as 0.
		''' </summary>
		<XmlAttribute("IDEscolaAgrupamento")> _
		Public Property IDEscolaAgrupamento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaAgrupamento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscolaAgrupamento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDEscolaAgrupamentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaAgrupamento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaAgrupamento)
				If Not value Then
					SetColumnValue(Columns.IDEscolaAgrupamento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscolaAgrupamento, 0)
				End If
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

		''' <summary>
		''' NULL reads as 0, so a stored 0 and NULL look the same through this getter; check
		''' NumeroHasValue to distinguish them.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Setting this True on a row whose PK_Escola is 12 leaves 12 in place; only a NULL is
		''' replaced with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Escola)
				If Not value Then
					SetColumnValue(Columns.Pk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SIGESAgrupamentoID")> _
		Public Property SIGESAgrupamentoID() As String
			Get
				Return GetColumnValue(Of String)(Columns.SIGESAgrupamentoID)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SIGESAgrupamentoID, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional accessors. Each index must match the order of Add calls in GetTableSchema;
		''' for example, Fk_EscolaColumn reads index 4 because FK_Escola is the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaSedeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FkEstabelecimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property SIGESAgrupamentoIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the last of the thirteen columns. A column appended to the schema would need
		''' a new accessor at index 13.
		''' </summary>
		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property and by LoadByParam callers. Each string must
		''' equal the ColumnName set in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and every
			''' other member here is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields rather than Const values, so they can be reassigned at run
			''' time; reassigning one would redirect every property that reads it.
			''' </summary>
			Public Shared Pk_EscolaAgrupamento As String = "PK_EscolaAgrupamento"
			Public Shared Activa As String = "Activa"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared CodigoEscolaMISI As String = "CodigoEscolaMISI"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_EscolaSede As String = "FK_EscolaSede"
			Public Shared FkEstabelecimento As String = "FkEstabelecimento"
			Public Shared IDEscolaAgrupamento As String = "IDEscolaAgrupamento"
			Public Shared NomeEscola As String = "NomeEscola"
			Public Shared Numero As String = "Numero"
			Public Shared Pk_Escola As String = "PK_Escola"
			Public Shared SIGESAgrupamentoID As String = "SIGESAgrupamentoID"
			Public Shared Sigla As String = "Sigla"
		End Structure
#End Region
	End Class
End Namespace
