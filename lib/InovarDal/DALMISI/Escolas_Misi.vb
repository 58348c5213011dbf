Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Escolas_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escolas_Misi
		Inherits ActiveRecord(Of Escolas_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Orders the setup so that the schema exists before SetDefaults touches the eight columns;
		''' MarkNew then flags the instance as a fresh record rather than a loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults run at all, so every nullable column reads through its fallback
		''' (0, False or Nothing) until it is set; with True, ForceDefaults is used instead of
		''' SetDefaults.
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
		''' Loads the row whose PK_Escolas_Misi equals keyID; MarkNew is not called, since the
		''' record represents an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column, such as Columns.Cod_Escola with a school code; columnName
		''' must be one of the Columns strings for the match to resolve.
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
		''' <summary>
		''' Returns the cached schema, building it on demand, so CreateQuery and the column
		''' accessors can be used without constructing a record.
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
		''' Describes the Escolas_MISI table once per type; on the first call the completed table is
		''' stored in BaseSchema and registered with the SubSonicProviderMISI provider, and the
		''' IsSchemaInitialized guard turns later calls into no-ops.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Escolas_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only this column is the primary key: it is auto-incremented and non-nullable, so
				' inserts take its value from the database.
				Dim colvarPk_Escolas_Misi As New TableSchema.TableColumn(schema)
				colvarPk_Escolas_Misi.ColumnName = "PK_Escolas_Misi"
				colvarPk_Escolas_Misi.DataType = DbType.Int32
				colvarPk_Escolas_Misi.MaxLength = 0
				colvarPk_Escolas_Misi.AutoIncrement = True
				colvarPk_Escolas_Misi.IsNullable = False
				colvarPk_Escolas_Misi.IsPrimaryKey = True
				colvarPk_Escolas_Misi.IsForeignKey = False
				colvarPk_Escolas_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escolas_Misi)

				' Agrup_Id, Cod_Escola and PK_EscolaMISI are nullable Int32 columns; this is why
				' their properties below map a database null to 0 and offer a matching HasValue
				' flag.
				Dim colvarAgrup_Id As New TableSchema.TableColumn(schema)
				colvarAgrup_Id.ColumnName = "Agrup_Id"
				colvarAgrup_Id.DataType = DbType.Int32
				colvarAgrup_Id.MaxLength = 0
				colvarAgrup_Id.AutoIncrement = False
				colvarAgrup_Id.IsNullable = True
				colvarAgrup_Id.IsPrimaryKey = False
				colvarAgrup_Id.IsForeignKey = False
				colvarAgrup_Id.IsReadOnly = False
				schema.Columns.Add(colvarAgrup_Id)

				Dim colvarCod_Escola As New TableSchema.TableColumn(schema)
				colvarCod_Escola.ColumnName = "Cod_Escola"
				colvarCod_Escola.DataType = DbType.Int32
				colvarCod_Escola.MaxLength = 0
				colvarCod_Escola.AutoIncrement = False
				colvarCod_Escola.IsNullable = True
				colvarCod_Escola.IsPrimaryKey = False
				colvarCod_Escola.IsForeignKey = False
				colvarCod_Escola.IsReadOnly = False
				schema.Columns.Add(colvarCod_Escola)

				' Encerrado is a nullable Boolean, so a row can hold true, false or null; the
				' property reads null as False, and EncerradoHasValue tells the null case apart.
				Dim colvarEncerrado As New TableSchema.TableColumn(schema)
				colvarEncerrado.ColumnName = "Encerrado"
				colvarEncerrado.DataType = DbType.Boolean
				colvarEncerrado.MaxLength = 0
				colvarEncerrado.AutoIncrement = False
				colvarEncerrado.IsNullable = True
				colvarEncerrado.IsPrimaryKey = False
				colvarEncerrado.IsForeignKey = False
				colvarEncerrado.IsReadOnly = False
				schema.Columns.Add(colvarEncerrado)

				Dim colvarFreguesia As New TableSchema.TableColumn(schema)
				colvarFreguesia.ColumnName = "Freguesia"
				colvarFreguesia.DataType = DbType.String
				colvarFreguesia.MaxLength = 0
				colvarFreguesia.AutoIncrement = False
				colvarFreguesia.IsNullable = True
				colvarFreguesia.IsPrimaryKey = False
				colvarFreguesia.IsForeignKey = False
				colvarFreguesia.IsReadOnly = False
				schema.Columns.Add(colvarFreguesia)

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

				' Despite its name, PK_EscolaMISI is a plain nullable Int32 with IsPrimaryKey and
				' AutoIncrement both False, so the caller must set it and it may be left null.
				Dim colvarPk_EscolaMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolaMISI.ColumnName = "PK_EscolaMISI"
				colvarPk_EscolaMISI.DataType = DbType.Int32
				colvarPk_EscolaMISI.MaxLength = 0
				colvarPk_EscolaMISI.AutoIncrement = False
				colvarPk_EscolaMISI.IsNullable = True
				colvarPk_EscolaMISI.IsPrimaryKey = False
				colvarPk_EscolaMISI.IsForeignKey = False
				colvarPk_EscolaMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaMISI)

				Dim colvarSede As New TableSchema.TableColumn(schema)
				colvarSede.ColumnName = "Sede"
				colvarSede.DataType = DbType.String
				colvarSede.MaxLength = 0
				colvarSede.AutoIncrement = False
				colvarSede.IsNullable = True
				colvarSede.IsPrimaryKey = False
				colvarSede.IsForeignKey = False
				colvarSede.IsReadOnly = False
				schema.Columns.Add(colvarSede)

				' The schema is published only after all eight columns are added, in the order
				' that the typed column properties index by position.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Escolas_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Escolas_Misi")> _
		Public Property Pk_Escolas_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escolas_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escolas_Misi, value)
			End Set
		End Property

		<XmlAttribute("Agrup_Id")> _
		Public Property Agrup_Id() As Integer
			Get
				' The column is read as a nullable Integer and then collapsed to a plain one: a
				' null Agrup_Id returns 0, so a stored 0 and a null both read as 0 here, and only
				' Agrup_IdHasValue can tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, including 0, stores that number; it never writes a null,
				' which is done through Agrup_IdHasValue.
				SetColumnValue(Columns.Agrup_Id, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so only the Agrup_Id attribute is written, and a
		''' null serializes as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Agrup_IdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing and makes the column null; setting True writes 0
				' only when the column is currently null and keeps an existing value, so if
				' Agrup_Id holds 7, setting True leaves it at 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Agrup_Id)
				If Not value Then
					SetColumnValue(Columns.Agrup_Id, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Agrup_Id, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Cod_Escola")> _
		Public Property Cod_Escola() As Integer
			Get
				' Same null-to-zero collapse as Agrup_Id: a null Cod_Escola reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Cod_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears Cod_Escola to null; True seeds 0 only if it is null, and otherwise
				' leaves the stored code untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				If Not value Then
					SetColumnValue(Columns.Cod_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Encerrado")> _
		Public Property Encerrado() As Boolean
			Get
				' A null Encerrado reads as False, so an unknown state and an explicit false look
				' identical through this property.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Encerrado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EncerradoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null; True stores False only when the column is null, so an
				' existing True is kept and an unknown state becomes an explicit False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Encerrado)
				If Not value Then
					SetColumnValue(Columns.Encerrado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Encerrado, False)
				End If
			End Set
		End Property

		<XmlAttribute("Freguesia")> _
		Public Property Freguesia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Freguesia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Freguesia, value)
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

		<XmlAttribute("Pk_EscolaMISI")> _
		Public Property Pk_EscolaMISI() As Integer
			Get
				' PK_EscolaMISI follows the same pattern as the other nullable integers: null
				' reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_EscolaMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_EscolaMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_EscolaMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False nulls the column; True turns a null into 0 and keeps any existing number,
				' so a caller can mark the value as present before assigning it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_EscolaMISI)
				If Not value Then
					SetColumnValue(Columns.Pk_EscolaMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_EscolaMISI, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Sede")> _
		Public Property Sede() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sede)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sede, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 7 follow the additions in GetTableSchema, from PK_Escolas_Misi through
		''' Sede; adding or reordering columns there requires updating every index here.
		''' </summary>
		Public Shared ReadOnly Property Pk_Escolas_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Agrup_IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EncerradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_EscolaMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property SedeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The instance field x only satisfies the Visual Basic rule that a Structure declares an
		''' instance member; the shared strings are the exact database column names, including the
		''' uppercase PK prefixes that differ from the property and XML spellings.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Escolas_Misi As String = "PK_Escolas_Misi"
			Public Shared Agrup_Id As String = "Agrup_Id"
			Public Shared Cod_Escola As String = "Cod_Escola"
			Public Shared Encerrado As String = "Encerrado"
			Public Shared Freguesia As String = "Freguesia"
			Public Shared Nome As String = "Nome"
			Public Shared Pk_EscolaMISI As String = "PK_EscolaMISI"
			Public Shared Sede As String = "Sede"
		End Structure
#End Region
	End Class
End Namespace
