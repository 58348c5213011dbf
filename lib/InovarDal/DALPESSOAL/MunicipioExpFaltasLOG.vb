Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the MunicipioExpFaltasLOG table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MunicipioExpFaltasLOG
		Inherits ActiveRecord(Of MunicipioExpFaltasLOG)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a fresh row. SetSQLProps runs first so the shared schema exists before
		''' any column is touched. Column defaults are applied next, and MarkNew last flags the
		''' object as a row not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With
		''' useDatabaseDefaults True, ForceDefaults runs instead; with False, no default step runs
		''' at all. The record is flagged new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper that the parameterless, key and column-value constructors share to apply
		''' column defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_MunicipioExpFaltaLog equals keyID. MarkNew is not called here,
		''' unlike the constructors for fresh rows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the strings in the Columns
		''' structure, such as Columns.Ano, so that it names a column the schema knows.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property come through here. GetTableSchema decides on
		''' its own whether any work is needed.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. Shared callers such as
		''' CreateQuery or the typed column properties therefore work before any instance has been
		''' created.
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
		''' Does nothing once IsSchemaInitialized is true; otherwise it describes the nine columns
		''' and registers them with the SubSonicProviderPessoal provider. The order of the Add calls
		''' fixes each column's index, and the Typed Columns region reads columns by index, so
		''' inserting or reordering a column here shifts those lookups.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("MunicipioExpFaltasLOG", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. The column is nullable, so the CreatedOn property maps a database null
				' to 1 January 1900.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' Index 1 and the only key column. It is auto-increment and not nullable. Its
				' database name uses the upper-case PK_ spelling, which
				' Columns.Pk_MunicipioExpFaltaLog repeats.
				Dim colvarPk_MunicipioExpFaltaLog As New TableSchema.TableColumn(schema)
				colvarPk_MunicipioExpFaltaLog.ColumnName = "PK_MunicipioExpFaltaLog"
				colvarPk_MunicipioExpFaltaLog.DataType = DbType.Int32
				colvarPk_MunicipioExpFaltaLog.MaxLength = 0
				colvarPk_MunicipioExpFaltaLog.AutoIncrement = True
				colvarPk_MunicipioExpFaltaLog.IsNullable = False
				colvarPk_MunicipioExpFaltaLog.IsPrimaryKey = True
				colvarPk_MunicipioExpFaltaLog.IsForeignKey = False
				colvarPk_MunicipioExpFaltaLog.IsReadOnly = False
				schema.Columns.Add(colvarPk_MunicipioExpFaltaLog)

				' Indexes 2 to 8 follow. Each of them is nullable and none is a key. MaxLength
				' stays 0 on every column of this table, including the string and binary ones.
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

				Dim colvarDataEnvio As New TableSchema.TableColumn(schema)
				colvarDataEnvio.ColumnName = "DataEnvio"
				colvarDataEnvio.DataType = DbType.DateTime
				colvarDataEnvio.MaxLength = 0
				colvarDataEnvio.AutoIncrement = False
				colvarDataEnvio.IsNullable = True
				colvarDataEnvio.IsPrimaryKey = False
				colvarDataEnvio.IsForeignKey = False
				colvarDataEnvio.IsReadOnly = False
				schema.Columns.Add(colvarDataEnvio)

				Dim colvarEnvioSucesso As New TableSchema.TableColumn(schema)
				colvarEnvioSucesso.ColumnName = "EnvioSucesso"
				colvarEnvioSucesso.DataType = DbType.Boolean
				colvarEnvioSucesso.MaxLength = 0
				colvarEnvioSucesso.AutoIncrement = False
				colvarEnvioSucesso.IsNullable = True
				colvarEnvioSucesso.IsPrimaryKey = False
				colvarEnvioSucesso.IsForeignKey = False
				colvarEnvioSucesso.IsReadOnly = False
				schema.Columns.Add(colvarEnvioSucesso)

				' ErroEnvio, NomeFicheiro and BaseURL are string columns without a HasValue
				' companion. Their properties apply no substitute for null, unlike the value-type
				' columns.
				Dim colvarErroEnvio As New TableSchema.TableColumn(schema)
				colvarErroEnvio.ColumnName = "ErroEnvio"
				colvarErroEnvio.DataType = DbType.String
				colvarErroEnvio.MaxLength = 0
				colvarErroEnvio.AutoIncrement = False
				colvarErroEnvio.IsNullable = True
				colvarErroEnvio.IsPrimaryKey = False
				colvarErroEnvio.IsForeignKey = False
				colvarErroEnvio.IsReadOnly = False
				schema.Columns.Add(colvarErroEnvio)

				' Binary column, read and written through the Ficheiro property as a Byte array.
				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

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

				Dim colvarBaseURL As New TableSchema.TableColumn(schema)
				colvarBaseURL.ColumnName = "BaseURL"
				colvarBaseURL.DataType = DbType.String
				colvarBaseURL.MaxLength = 0
				colvarBaseURL.AutoIncrement = False
				colvarBaseURL.IsNullable = True
				colvarBaseURL.IsPrimaryKey = False
				colvarBaseURL.IsForeignKey = False
				colvarBaseURL.IsReadOnly = False
				schema.Columns.Add(colvarBaseURL)

				' BaseSchema is assigned before registration; the Schema property tests this field
				' for Nothing.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("MunicipioExpFaltasLOG", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if that has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The getter substitutes 1 January 1900 for a database null, so a null column and a stored
		''' 1900-01-01 read alike. The XML attribute carries only this getter result. Assigning any
		''' value always stores a non-null date.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False writes null. Setting True fills in 1 January 1900 only
		''' when the column is currently null, and leaves an existing date untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read directly as Integer without a null check, since the schema marks this key column
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_MunicipioExpFaltaLog")> _
		Public Property Pk_MunicipioExpFaltaLog() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MunicipioExpFaltaLog)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MunicipioExpFaltaLog, value)
			End Set
		End Property

		''' <summary>
		''' A null year reads as 0, the same as a stored 0. AnoHasValue tells the two apart.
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
		''' Example: with Ano null, setting this to True stores 0. With Ano already 5, setting True
		''' keeps 5, and setting False makes the column null.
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
		''' Same null-to-1900 mapping as CreatedOn. Check DataEnvioHasValue to know whether a date
		''' was actually stored.
		''' </summary>
		<XmlAttribute("DataEnvio")> _
		Public Property DataEnvio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Follows the CreatedOnHasValue rules, with 1 January 1900 as the fill-in value.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEnvioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If Not value Then
					SetColumnValue(Columns.DataEnvio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEnvio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as False, which cannot be told apart from a stored False without
		''' EnvioSucessoHasValue.
		''' </summary>
		<XmlAttribute("EnvioSucesso")> _
		Public Property EnvioSucesso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioSucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnvioSucesso, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True. It only makes the column non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnvioSucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioSucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioSucesso)
				If Not value Then
					SetColumnValue(Columns.EnvioSucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnvioSucesso, False)
				End If
			End Set
		End Property

		''' <summary>
		''' No null substitution and no HasValue companion for this string column.
		''' </summary>
		<XmlAttribute("ErroEnvio")> _
		Public Property ErroEnvio() As String
			Get
				Return GetColumnValue(Of String)(Columns.ErroEnvio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ErroEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Each assignment hands the new array to SetColumnValue for the binary column.
		''' </summary>
		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property

		<XmlAttribute("BaseURL")> _
		Public Property BaseURL() As String
			Get
				Return GetColumnValue(Of String)(Columns.BaseURL)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BaseURL, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors return Schema.Columns by position: 0 is CreatedOn, 1 is the key,
		''' and so on up to 8 for BaseURL. Each index must match the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_MunicipioExpFaltaLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ErroEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property BaseURLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every property accessor. Each one must equal the ColumnName
		''' given in GetTableSchema, which is why Pk_MunicipioExpFaltaLog holds the upper-case PK_
		''' form.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and x fills that
			''' role. Only the shared fields carry meaning.
			''' </summary>
			Dim x As Integer
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Pk_MunicipioExpFaltaLog As String = "PK_MunicipioExpFaltaLog"
			Public Shared Ano As String = "Ano"
			Public Shared DataEnvio As String = "DataEnvio"
			Public Shared EnvioSucesso As String = "EnvioSucesso"
			Public Shared ErroEnvio As String = "ErroEnvio"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared BaseURL As String = "BaseURL"
		End Structure
#End Region
	End Class
End Namespace
