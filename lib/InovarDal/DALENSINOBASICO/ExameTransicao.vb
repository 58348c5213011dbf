Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ExameTransicao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExameTransicao
		Inherits ActiveRecord(Of ExameTransicao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is ensured first because the default step and any
		''' later column access resolve columns against it. MarkNew then flags the object so that
		''' saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With False,
		''' no defaults of any kind are applied; with True, ForceDefaults fills them instead.
		''' MarkNew still runs either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that want defaults one private entry point for SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called here, so whether
		''' the record counts as new or loaded is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the value. The name is expected to be one of the
		''' strings in the Columns structure below, for example Columns.Sala.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema is a per-type object rather than a per-instance one; every
		''' constructor calls this before touching any column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: the first read builds and registers the schema, and later reads return
		''' the stored BaseSchema. This lets CreateQuery and the typed column properties work before
		''' any instance exists.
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
			' The guard stops the column list from being built and registered a second time when
			' several constructors or accessors run.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used in the AddSchema call at the end,
				' so that the table and its registration refer to the same provider.
				Dim schema As New TableSchema.Table("M_ExameTransicao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ExameTransicao As New TableSchema.TableColumn(schema)
				colvarPk_ExameTransicao.ColumnName = "PK_ExameTransicao"
				colvarPk_ExameTransicao.DataType = DbType.Int32
				colvarPk_ExameTransicao.MaxLength = 0
				' AutoIncrement True together with IsNullable False marks this as the identity key
				' whose value comes from the database on insert.
				colvarPk_ExameTransicao.AutoIncrement = True
				colvarPk_ExameTransicao.IsNullable = False
				colvarPk_ExameTransicao.IsPrimaryKey = True
				colvarPk_ExameTransicao.IsForeignKey = False
				colvarPk_ExameTransicao.IsReadOnly = False
				' Add order fixes the column indexes: PK_ExameTransicao is 0, AnoLetivo 1, Dia 2,
				' FK_Disciplina 3, Grau 4, Hora 5 and Sala 6. The typed column properties below
				' read by these indexes, so reordering these blocks shifts them.
				schema.Columns.Add(colvarPk_ExameTransicao)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				' Declared as a plain nullable Int32 with IsForeignKey False, so this schema
				' records no relation for it.
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarGrau As New TableSchema.TableColumn(schema)
				colvarGrau.ColumnName = "Grau"
				colvarGrau.DataType = DbType.Int32
				colvarGrau.MaxLength = 0
				colvarGrau.AutoIncrement = False
				colvarGrau.IsNullable = True
				colvarGrau.IsPrimaryKey = False
				colvarGrau.IsForeignKey = False
				colvarGrau.IsReadOnly = False
				schema.Columns.Add(colvarGrau)

				Dim colvarHora As New TableSchema.TableColumn(schema)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.String
				' MaxLength stays 0 on both string columns, Hora and Sala, so no length limit is
				' recorded in this schema.
				colvarHora.MaxLength = 0
				colvarHora.AutoIncrement = False
				colvarHora.IsNullable = True
				colvarHora.IsPrimaryKey = False
				colvarHora.IsForeignKey = False
				colvarHora.IsReadOnly = False
				schema.Columns.Add(colvarHora)

				Dim colvarSala As New TableSchema.TableColumn(schema)
				colvarSala.ColumnName = "Sala"
				colvarSala.DataType = DbType.String
				colvarSala.MaxLength = 0
				colvarSala.AutoIncrement = False
				colvarSala.IsNullable = True
				colvarSala.IsPrimaryKey = False
				colvarSala.IsForeignKey = False
				colvarSala.IsReadOnly = False
				schema.Columns.Add(colvarSala)

				' BaseSchema is assigned only after all seven columns are added, so Schema never
				' hands out a partial column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ExameTransicao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table; reading Schema builds it if no record has been
		''' created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute follows the property spelling Pk_ExameTransicao, not the database
		''' spelling PK_ExameTransicao.
		''' </summary>
		<XmlAttribute("Pk_ExameTransicao")> _
		Public Property Pk_ExameTransicao() As Integer
			Get
				' The key is read as a plain Integer, unlike the other integer columns, which are
				' read through Nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ExameTransicao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExameTransicao, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A database NULL reads as 0, so a missing year and a stored 0 look the same here.
				' AnoLetivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so serialized output carries only AnoLetivo, where
		''' a NULL appears as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				' NULL reads as 1 January 1900, so that date stands in for an unset day; check
				' DiaHasValue before relying on it.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A NULL discipline reads as 0, the same mapping AnoLetivo uses.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Grau")> _
		Public Property Grau() As Integer
			Get
				' A NULL Grau also reads as 0, so only GrauHasValue shows whether a value was
				' stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Grau, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GrauHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Grau) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grau)
				If Not value Then
					SetColumnValue(Columns.Grau, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Grau, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Hora")> _
		Public Property Hora() As String
			Get
				' No substitute value is applied to the string columns, unlike the integer and
				' date ones.
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property

		<XmlAttribute("Sala")> _
		Public Property Sala() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sala)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sala, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ExameTransicaoColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first column added in GetTableSchema; each accessor here
				' depends on that add order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property GrauColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by GetColumnValue, SetColumnValue and
		''' LoadByParam. The strings keep the database spelling PK_ and FK_, while the properties
		''' use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ExameTransicao As String = "PK_ExameTransicao"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Dia As String = "Dia"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Grau As String = "Grau"
			Public Shared Hora As String = "Hora"
			Public Shared Sala As String = "Sala"
		End Structure
#End Region
	End Class
End Namespace
