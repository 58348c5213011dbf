Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_GrupoDocenciaMusicas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_GrupoDocenciaMusica
		Inherits ActiveRecord(Of Me_GrupoDocenciaMusica)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new row to insert. The schema is built before SetDefaults and MarkNew because
		''' both depend on the columns defined in GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload skips InitSetDefaults. With True the defaults come from ForceDefaults;
		''' with False no default is applied. The record is marked new in both cases.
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
		''' Loads an existing row by PK_GrupoDocenciaMusica and does not mark the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column's value. Use a name from the Columns structure, such as
		''' Columns.CodGrupo, so the database spelling matches.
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
		''' The first read of Schema builds the table definition if nothing has yet. That lets the
		''' shared members work without an instance.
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
			' The guard means the columns are added and registered only once. Further calls keep
			' the schema already stored.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_GrupoDocenciaMusicas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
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

				' GrupoMusica is a nullable integer. The property further down therefore maps a
				' database null to 0.
				Dim colvarGrupoMusica As New TableSchema.TableColumn(schema)
				colvarGrupoMusica.ColumnName = "GrupoMusica"
				colvarGrupoMusica.DataType = DbType.Int32
				colvarGrupoMusica.MaxLength = 0
				colvarGrupoMusica.AutoIncrement = False
				colvarGrupoMusica.IsNullable = True
				colvarGrupoMusica.IsPrimaryKey = False
				colvarGrupoMusica.IsForeignKey = False
				colvarGrupoMusica.IsReadOnly = False
				schema.Columns.Add(colvarGrupoMusica)

				Dim colvarPk_GrupoDocenciaMusica As New TableSchema.TableColumn(schema)
				colvarPk_GrupoDocenciaMusica.ColumnName = "PK_GrupoDocenciaMusica"
				colvarPk_GrupoDocenciaMusica.DataType = DbType.Int32
				colvarPk_GrupoDocenciaMusica.MaxLength = 0
				colvarPk_GrupoDocenciaMusica.AutoIncrement = True
				colvarPk_GrupoDocenciaMusica.IsNullable = False
				colvarPk_GrupoDocenciaMusica.IsPrimaryKey = True
				colvarPk_GrupoDocenciaMusica.IsForeignKey = False
				colvarPk_GrupoDocenciaMusica.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoDocenciaMusica)

				' BaseSchema and the provider registration hold the same schema, keyed by the
				' table name "ME_GrupoDocenciaMusicas".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_GrupoDocenciaMusicas", schema)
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

		<XmlAttribute("GrupoMusica")> _
		Public Property GrupoMusica() As Integer
			Get
				' If the column is null, the getter returns 0, so callers cannot tell null from a
				' real 0 through this property alone. Check GrupoMusicaHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoMusica)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoMusica, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML output carries only the GrupoMusica attribute and not this
		''' flag.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoMusicaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoMusica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to Nothing. Setting True fills in 0 only when
				' the column is null. For example, if GrupoMusica is 4, setting True keeps 4; if
				' it is null, the result is 0 and the getter then reports True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoMusica)
				If Not value Then
					SetColumnValue(Columns.GrupoMusica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoMusica, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML name uses the property casing "Pk_GrupoDocenciaMusica". The database column in
		''' Columns is "PK_GrupoDocenciaMusica".
		''' </summary>
		<XmlAttribute("Pk_GrupoDocenciaMusica")> _
		Public Property Pk_GrupoDocenciaMusica() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoDocenciaMusica)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoDocenciaMusica, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is CodGrupo because that is the first column added in GetTableSchema. Each of
		''' the four accessors relies on the add order staying as it is.
		''' </summary>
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

		Public Shared ReadOnly Property GrupoMusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_GrupoDocenciaMusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the database column names behind the property accessors. The unused
		''' field x exists because a Visual Basic structure must declare an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodGrupo As String = "CodGrupo"
			Public Shared Sigla As String = "Sigla"
			Public Shared GrupoMusica As String = "GrupoMusica"
			Public Shared Pk_GrupoDocenciaMusica As String = "PK_GrupoDocenciaMusica"
		End Structure
#End Region
	End Class
End Namespace
