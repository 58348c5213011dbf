Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_GrupoDocenciaDancas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_GrupoDocenciaDanca
		Inherits ActiveRecord(Of Me_GrupoDocenciaDanca)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New-row constructor. The schema must exist before SetDefaults and MarkNew, since both
		''' act on its columns, and marking the record new makes a save insert it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the other constructors, this one never calls InitSetDefaults. True uses
		''' ForceDefaults, while False leaves every column without a default.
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
		''' Loads by the primary key PK_GrupoDocenciaDanca. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column. columnName should come from the Columns structure,
		''' for example Columns.Sigla.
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
		''' Builds the schema on demand. This lets the shared column accessors and CreateQuery run
		''' before any instance exists.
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
			' Defines the table only once. Later constructor calls skip the block and keep the
			' stored schema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_GrupoDocenciaDancas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodGrupo As New TableSchema.TableColumn(schema)
				colvarCodGrupo.ColumnName = "CodGrupo"
				colvarCodGrupo.DataType = DbType.String
				colvarCodGrupo.MaxLength = 0
				colvarCodGrupo.AutoIncrement = False
				colvarCodGrupo.IsNullable = True
				colvarCodGrupo.IsPrimaryKey = False
				colvarCodGrupo.IsForeignKey = False
				colvarCodGrupo.IsReadOnly = False
				schema.Columns.Add(colvarCodGrupo)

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

				' GrupoDanca is a nullable integer column. For that reason its property below
				' reads it as Nullable(Of Integer) rather than Integer.
				Dim colvarGrupoDanca As New TableSchema.TableColumn(schema)
				colvarGrupoDanca.ColumnName = "GrupoDanca"
				colvarGrupoDanca.DataType = DbType.Int32
				colvarGrupoDanca.MaxLength = 0
				colvarGrupoDanca.AutoIncrement = False
				colvarGrupoDanca.IsNullable = True
				colvarGrupoDanca.IsPrimaryKey = False
				colvarGrupoDanca.IsForeignKey = False
				colvarGrupoDanca.IsReadOnly = False
				schema.Columns.Add(colvarGrupoDanca)

				Dim colvarPk_GrupoDocenciaDanca As New TableSchema.TableColumn(schema)
				colvarPk_GrupoDocenciaDanca.ColumnName = "PK_GrupoDocenciaDanca"
				colvarPk_GrupoDocenciaDanca.DataType = DbType.Int32
				colvarPk_GrupoDocenciaDanca.MaxLength = 0
				colvarPk_GrupoDocenciaDanca.AutoIncrement = True
				colvarPk_GrupoDocenciaDanca.IsNullable = False
				colvarPk_GrupoDocenciaDanca.IsPrimaryKey = True
				colvarPk_GrupoDocenciaDanca.IsForeignKey = False
				colvarPk_GrupoDocenciaDanca.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoDocenciaDanca)

				' The schema object is kept as BaseSchema and registered with the provider under
				' "ME_GrupoDocenciaDancas", so both refer to one definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_GrupoDocenciaDancas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodGrupo")> _
		Public Property CodGrupo() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodGrupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodGrupo, value)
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

		''' <summary>
		''' The XML attribute is the property spelling. For the key below, "Pk_GrupoDocenciaDanca"
		''' differs in case from the database column "PK_GrupoDocenciaDanca".
		''' </summary>
		<XmlAttribute("GrupoDanca")> _
		Public Property GrupoDanca() As Integer
			Get
				' A database null reads as Nothing and is returned as 0. A stored 0 and a null
				' therefore look the same here, which is why GrupoDancaHasValue exists.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDanca)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoDanca, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output, so only the GrupoDanca attribute is
		''' written.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoDancaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDanca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes Nothing. True writes 0 only when the column is currently
				' null and leaves any existing value alone. For example, a stored 7 stays 7 after
				' setting True, while a null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDanca)
				If Not value Then
					SetColumnValue(Columns.GrupoDanca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoDanca, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_GrupoDocenciaDanca")> _
		Public Property Pk_GrupoDocenciaDanca() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoDocenciaDanca)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoDocenciaDanca, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is GrupoDanca because it is the third column added in GetTableSchema. These four
		''' accessors depend on that add order.
		''' </summary>
		Public Shared ReadOnly Property GrupoDancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_GrupoDocenciaDancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names used by every property accessor. The field x is
		''' required because a Visual Basic structure needs an instance member, and shared fields do
		''' not count.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodGrupo As String = "CodGrupo"
			Public Shared Sigla As String = "Sigla"
			Public Shared GrupoDanca As String = "GrupoDanca"
			Public Shared Pk_GrupoDocenciaDanca As String = "PK_GrupoDocenciaDanca"
		End Structure
#End Region
	End Class
End Namespace
