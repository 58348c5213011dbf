Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ObjectivoMeta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ObjectivoMetum
		Inherits ActiveRecord(Of ObjectivoMetum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then marks the record new, in that order, so
		''' that defaults land on known columns and a save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does not call SetDefaults. It uses ForceDefaults only when passed True.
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
		''' Loads by primary key and leaves the record's state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column value. Names from Columns match the schema's spelling.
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
		''' Lazily builds the schema when BaseSchema is still Nothing, so CreateQuery and the typed
		''' column properties work without an instance.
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
		''' Describes the three columns of M_ObjectivoMeta once, stores them in BaseSchema and
		''' registers them with the SubSonicProviderEnsinoBasico provider. The Add order gives the
		''' key index 0, Designacao index 1 and FK_DominioMeta index 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ObjectivoMeta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ObjectivoMeta As New TableSchema.TableColumn(schema)
				colvarPk_ObjectivoMeta.ColumnName = "PK_ObjectivoMeta"
				colvarPk_ObjectivoMeta.DataType = DbType.Int32
				colvarPk_ObjectivoMeta.MaxLength = 0
				colvarPk_ObjectivoMeta.AutoIncrement = True
				colvarPk_ObjectivoMeta.IsNullable = False
				colvarPk_ObjectivoMeta.IsPrimaryKey = True
				colvarPk_ObjectivoMeta.IsForeignKey = False
				colvarPk_ObjectivoMeta.IsReadOnly = False
				schema.Columns.Add(colvarPk_ObjectivoMeta)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarFk_DominioMeta As New TableSchema.TableColumn(schema)
				colvarFk_DominioMeta.ColumnName = "FK_DominioMeta"
				colvarFk_DominioMeta.DataType = DbType.Int32
				colvarFk_DominioMeta.MaxLength = 0
				colvarFk_DominioMeta.AutoIncrement = False
				colvarFk_DominioMeta.IsNullable = True
				colvarFk_DominioMeta.IsPrimaryKey = False
				colvarFk_DominioMeta.IsForeignKey = False
				colvarFk_DominioMeta.IsReadOnly = False
				schema.Columns.Add(colvarFk_DominioMeta)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ObjectivoMeta", schema)
			End If
		End Sub

		''' <summary>
		''' Reads the Schema property, so the schema is built if needed before the Query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer with no HasValue companion, because the key is non-nullable and
		''' auto-increment.
		''' </summary>
		<XmlAttribute("Pk_ObjectivoMeta")> _
		Public Property Pk_ObjectivoMeta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ObjectivoMeta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ObjectivoMeta, value)
			End Set
		End Property

		''' <summary>
		''' The only String column. It passes the value through without the placeholder mapping used
		''' for FK_DominioMeta.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads back as 0, so a missing link and a stored 0 look alike.
		''' Fk_DominioMetaHasValue distinguishes them, and the setter always stores a non-null
		''' value.
		''' </summary>
		<XmlAttribute("Fk_DominioMeta")> _
		Public Property Fk_DominioMeta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioMeta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DominioMeta, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False writes NULL; True writes 0 only when the column is currently
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DominioMetaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioMeta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DominioMeta)
				If Not value Then
					SetColumnValue(Columns.Fk_DominioMeta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DominioMeta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup that relies on the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ObjectivoMetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioMetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by the accessors. Each must equal a ColumnName in
		''' GetTableSchema; for example, Pk_ObjectivoMeta holds "PK_ObjectivoMeta".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic structure must have at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ObjectivoMeta As String = "PK_ObjectivoMeta"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_DominioMeta As String = "FK_DominioMeta"
		End Structure
#End Region
	End Class
End Namespace
