Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ParametroAvaliacaoNota table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroAvaliacaoNotum
		Inherits ActiveRecord(Of ParametroAvaliacaoNotum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before applying defaults, because the defaults are set on its columns.
		''' MarkNew is called last so a save inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is not called here. Database defaults are forced only when
		''' useDatabaseDefaults is True; otherwise the record is marked new with the columns as the
		''' base class leaves them.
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
		''' Loads an existing row whose PK_ParametroAvaliacaoNota equals keyID. Because MarkNew is
		''' skipped, a save updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Accepts any column name known to the schema; use the Columns structure, for example
		''' Columns.Fk_Matricula, so the name matches exactly.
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
		''' Builds the schema on first access if it has not been built yet, so the static members
		''' below are usable without an instance.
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
		''' Runs its body only once per schema initialisation and defines eight columns in a fixed
		''' order. That order is what the typed column properties index into, so any new column
		''' should be appended after MomentoAvaliacao.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name M_ParametroAvaliacaoNota differs from the class name. The same
				' string is used when the schema is registered below, and both must stay in step.
				Dim schema As New TableSchema.Table("M_ParametroAvaliacaoNota", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented and not nullable, so it gets its value from the
				' database on insert, and its property reads it as a plain Integer.
				Dim colvarPk_ParametroAvaliacaoNota As New TableSchema.TableColumn(schema)
				colvarPk_ParametroAvaliacaoNota.ColumnName = "PK_ParametroAvaliacaoNota"
				colvarPk_ParametroAvaliacaoNota.DataType = DbType.Int32
				colvarPk_ParametroAvaliacaoNota.MaxLength = 0
				colvarPk_ParametroAvaliacaoNota.AutoIncrement = True
				colvarPk_ParametroAvaliacaoNota.IsNullable = False
				colvarPk_ParametroAvaliacaoNota.IsPrimaryKey = True
				colvarPk_ParametroAvaliacaoNota.IsForeignKey = False
				colvarPk_ParametroAvaliacaoNota.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroAvaliacaoNota)

				' FK_Matricula and FK_ParametroAvaliacao are both nullable integers, which is why
				' each has a HasValue companion property.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_ParametroAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_ParametroAvaliacao.ColumnName = "FK_ParametroAvaliacao"
				colvarFk_ParametroAvaliacao.DataType = DbType.Int32
				colvarFk_ParametroAvaliacao.MaxLength = 0
				colvarFk_ParametroAvaliacao.AutoIncrement = False
				colvarFk_ParametroAvaliacao.IsNullable = True
				colvarFk_ParametroAvaliacao.IsPrimaryKey = False
				colvarFk_ParametroAvaliacao.IsForeignKey = False
				colvarFk_ParametroAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_ParametroAvaliacao)

				' Parametro, Nota and NotaDescricao are all nullable strings, read and written
				' through the matching properties without any substitution.
				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaDescricao As New TableSchema.TableColumn(schema)
				colvarNotaDescricao.ColumnName = "NotaDescricao"
				colvarNotaDescricao.DataType = DbType.String
				colvarNotaDescricao.MaxLength = 0
				colvarNotaDescricao.AutoIncrement = False
				colvarNotaDescricao.IsNullable = True
				colvarNotaDescricao.IsPrimaryKey = False
				colvarNotaDescricao.IsForeignKey = False
				colvarNotaDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaDescricao)

				' The only Boolean column is nullable, so its property maps NULL to False and a
				' HasValue property exposes the difference.
				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				' The last column at index 7 is a nullable integer, handled like the two FK_
				' columns.
				Dim colvarMomentoAvaliacao As New TableSchema.TableColumn(schema)
				colvarMomentoAvaliacao.ColumnName = "MomentoAvaliacao"
				colvarMomentoAvaliacao.DataType = DbType.Int32
				colvarMomentoAvaliacao.MaxLength = 0
				colvarMomentoAvaliacao.AutoIncrement = False
				colvarMomentoAvaliacao.IsNullable = True
				colvarMomentoAvaliacao.IsPrimaryKey = False
				colvarMomentoAvaliacao.IsForeignKey = False
				colvarMomentoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarMomentoAvaliacao)

				' Setting BaseSchema is what stops the Schema property from rebuilding on later
				' calls.
				BaseSchema = schema
				' The registration uses the same provider name as the DataService.GetInstance call
				' that created the table object.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ParametroAvaliacaoNota", schema)
			End If
		End Sub

		''' <summary>
		''' Built from the Schema property, so calling it first in a program still produces a fully
		''' defined table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable Integer read, matching the key column's IsNullable False.
		''' </summary>
		<XmlAttribute("Pk_ParametroAvaliacaoNota")> _
		Public Property Pk_ParametroAvaliacaoNota() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroAvaliacaoNota)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroAvaliacaoNota, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A database NULL is returned as 0. A caller that needs to know whether the link
				' is set must use Fk_MatriculaHasValue, since 0 is also a possible stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Not serialised to XML. False writes NULL. True writes 0 only when the column is
		''' currently NULL and otherwise keeps the value, for example 12 stays 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ParametroAvaliacao")> _
		Public Property Fk_ParametroAvaliacao() As Integer
			Get
				' Same NULL-to-0 mapping as Fk_Matricula; Fk_ParametroAvaliacaoHasValue
				' distinguishes a real 0 from a missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ParametroAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0 rather than a meaningful value, so set
		''' Fk_ParametroAvaliacao afterwards if a real value is needed.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ParametroAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_ParametroAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ParametroAvaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string properties here pass the stored value straight through, with no default
		''' applied for NULL and no HasValue companion.
		''' </summary>
		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("NotaDescricao")> _
		Public Property NotaDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaDescricao, value)
			End Set
		End Property

		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				' A NULL is read as False, so False does not by itself mean a value was stored.
				' Check NotaPositivaHasValue first.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False, not True, which makes the column non-null
		''' while still reading False. Setting False writes NULL regardless of the current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		<XmlAttribute("MomentoAvaliacao")> _
		Public Property MomentoAvaliacao() As Integer
			Get
				' NULL reads as 0, following the same pattern as the other nullable integer
				' columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MomentoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.MomentoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialisation. True changes the column only when it is NULL, setting
		''' it to 0; False clears it to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property MomentoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MomentoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MomentoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.MomentoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MomentoAvaliacao, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 7 follow the Add order in GetTableSchema. Inserting a column anywhere but
		''' the end would shift every property after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroAvaliacaoNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ParametroAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MomentoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must equal a ColumnName from GetTableSchema, because the property accessors
		''' look columns up by these names. The x field is present only because a Visual Basic
		''' structure requires an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ParametroAvaliacaoNota As String = "PK_ParametroAvaliacaoNota"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_ParametroAvaliacao As String = "FK_ParametroAvaliacao"
			Public Shared Parametro As String = "Parametro"
			Public Shared Nota As String = "Nota"
			Public Shared NotaDescricao As String = "NotaDescricao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared MomentoAvaliacao As String = "MomentoAvaliacao"
		End Structure
#End Region
	End Class
End Namespace
