Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_NacionalidadeFSE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NacionalidadeFSE
		Inherits ActiveRecord(Of NacionalidadeFSE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the schema, applies SetDefaults, then marks the object as a new unsaved row.
		''' The schema must come first because both the defaults and column access depend on it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. Only when useDatabaseDefaults is True are ForceDefaults applied
		''' before the new-row mark.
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
		''' Fetches a single row by its primary key value and does not mark the record as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by a named column, e.g. New(Columns.CodigoFSE, "X1"), where the name must match
		''' one in the schema below.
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
		''' On first shared access, while BaseSchema is still Nothing, the schema is built on demand
		''' so that CreateQuery and the column accessors work without an instance.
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
		''' The order of the columns added here is the index the typed accessors use: 0 is the key,
		''' 1 is CodigoFSE, 2 is Designacao and 3 is FK_MISI.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_NacionalidadeFSE", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_NacionalidadeFSE As New TableSchema.TableColumn(schema)
				colvarPk_NacionalidadeFSE.ColumnName = "PK_NacionalidadeFSE"
				colvarPk_NacionalidadeFSE.DataType = DbType.Int32
				colvarPk_NacionalidadeFSE.MaxLength = 0
				' The database assigns the key on insert.
				colvarPk_NacionalidadeFSE.AutoIncrement = True
				colvarPk_NacionalidadeFSE.IsNullable = False
				colvarPk_NacionalidadeFSE.IsPrimaryKey = True
				colvarPk_NacionalidadeFSE.IsForeignKey = False
				colvarPk_NacionalidadeFSE.IsReadOnly = False
				schema.Columns.Add(colvarPk_NacionalidadeFSE)

				Dim colvarCodigoFSE As New TableSchema.TableColumn(schema)
				colvarCodigoFSE.ColumnName = "CodigoFSE"
				colvarCodigoFSE.DataType = DbType.String
				colvarCodigoFSE.MaxLength = 50
				colvarCodigoFSE.AutoIncrement = False
				colvarCodigoFSE.IsNullable = True
				colvarCodigoFSE.IsPrimaryKey = False
				colvarCodigoFSE.IsForeignKey = False
				colvarCodigoFSE.IsReadOnly = False
				schema.Columns.Add(colvarCodigoFSE)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 255
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' FK_MISI is nullable and is declared with IsForeignKey False, so the schema
				' records no relation for it.
				Dim colvarFk_Misi As New TableSchema.TableColumn(schema)
				colvarFk_Misi.ColumnName = "FK_MISI"
				colvarFk_Misi.DataType = DbType.Int32
				colvarFk_Misi.MaxLength = 0
				colvarFk_Misi.AutoIncrement = False
				colvarFk_Misi.IsNullable = True
				colvarFk_Misi.IsPrimaryKey = False
				colvarFk_Misi.IsForeignKey = False
				colvarFk_Misi.IsReadOnly = False
				schema.Columns.Add(colvarFk_Misi)

				' BaseSchema is filled first, and then the same schema object is registered with
				' the SubSonicProvider.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_NacionalidadeFSE", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_NacionalidadeFSE")> _
		Public Property Pk_NacionalidadeFSE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NacionalidadeFSE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NacionalidadeFSE, value)
			End Set
		End Property

		<XmlAttribute("CodigoFSE")> _
		Public Property CodigoFSE() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoFSE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoFSE, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Misi")> _
		Public Property Fk_Misi() As Integer
			Get
				' A NULL FK_MISI reads as 0, so this getter alone cannot tell an empty column from
				' a stored zero; Fk_MisiHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Misi)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment, including 0, stores a non-NULL value, so Fk_MisiHasValue reads
				' True afterwards.
				SetColumnValue(Columns.Fk_Misi, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization, so only Fk_Misi itself is written as
		''' an attribute.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MisiHasValue() As Boolean
			Get
				' True only when the column holds a non-NULL value.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Misi) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True on a NULL column writes 0. Setting True
				' when a value is already stored, say 7, leaves the 7 untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Misi)
				If Not value Then
					SetColumnValue(Columns.Fk_Misi, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Misi, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_NacionalidadeFSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoFSEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column names as the database spells them, e.g. "FK_MISI" behind the
		''' property Fk_Misi. Field x exists because a Visual Basic structure must have an instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_NacionalidadeFSE As String = "PK_NacionalidadeFSE"
			Public Shared CodigoFSE As String = "CodigoFSE"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Misi As String = "FK_MISI"
		End Structure
#End Region
	End Class
End Namespace
