Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the JustificacaoFaltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class JustificacaoFalta
		Inherits ActiveRecord(Of JustificacaoFalta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved justification row. The steps run in a fixed order: schema, then
		''' SetDefaults through InitSetDefaults, then MarkNew. Defaults are written through column
		''' accessors that need the schema already in place.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults supplies the column defaults. When
		''' False, the row starts without the SetDefaults pass the other constructors run.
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
		''' Loads by PK_JustificacaoFalta, the only column the schema marks as primary key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where the named column equals columnValue. Pass a name from Columns, for
		''' example Columns.Fk_FaltaFuncionario, which resolves to "FK_FaltaFuncionario".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema belongs to the type and is built for the first caller. Later calls
		''' find IsSchemaInitialized set and do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Falls back to SetSQLProps while BaseSchema is Nothing, so shared callers get a built
		''' schema without constructing a record first.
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
		''' The table is named JustificacaoFaltas, in the plural, while the class name is singular;
		''' both the Table constructor and AddSchema use the plural name. The eight columns are
		''' added in the order the typed column properties index into, from FK_FaltaFuncionario at 0
		''' to DataJustificacaoAceite at 7.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("JustificacaoFaltas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_FaltaFuncionario As New TableSchema.TableColumn(schema)
				colvarFk_FaltaFuncionario.ColumnName = "FK_FaltaFuncionario"
				colvarFk_FaltaFuncionario.DataType = DbType.Int32
				colvarFk_FaltaFuncionario.MaxLength = 0
				colvarFk_FaltaFuncionario.AutoIncrement = False
				colvarFk_FaltaFuncionario.IsNullable = True
				colvarFk_FaltaFuncionario.IsPrimaryKey = False
				colvarFk_FaltaFuncionario.IsForeignKey = False
				colvarFk_FaltaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarFk_FaltaFuncionario)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' The key sits third, at index 2. It is auto-increment and the only column marked
				' not nullable.
				Dim colvarPk_JustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarPk_JustificacaoFalta.ColumnName = "PK_JustificacaoFalta"
				colvarPk_JustificacaoFalta.DataType = DbType.Int32
				colvarPk_JustificacaoFalta.MaxLength = 0
				colvarPk_JustificacaoFalta.AutoIncrement = True
				colvarPk_JustificacaoFalta.IsNullable = False
				colvarPk_JustificacaoFalta.IsPrimaryKey = True
				colvarPk_JustificacaoFalta.IsForeignKey = False
				colvarPk_JustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_JustificacaoFalta)

				' GrupoComunicacao is declared as DbType.Double, so its property returns a Double,
				' and both the null reading and the HasValue placeholder are 0 as a Double.
				Dim colvarGrupoComunicacao As New TableSchema.TableColumn(schema)
				colvarGrupoComunicacao.ColumnName = "GrupoComunicacao"
				colvarGrupoComunicacao.DataType = DbType.Double
				colvarGrupoComunicacao.MaxLength = 0
				colvarGrupoComunicacao.AutoIncrement = False
				colvarGrupoComunicacao.IsNullable = True
				colvarGrupoComunicacao.IsPrimaryKey = False
				colvarGrupoComunicacao.IsForeignKey = False
				colvarGrupoComunicacao.IsReadOnly = False
				schema.Columns.Add(colvarGrupoComunicacao)

				Dim colvarFk_ExpMunicJustifPosterior As New TableSchema.TableColumn(schema)
				colvarFk_ExpMunicJustifPosterior.ColumnName = "FK_ExpMunicJustifPosterior"
				colvarFk_ExpMunicJustifPosterior.DataType = DbType.Int32
				colvarFk_ExpMunicJustifPosterior.MaxLength = 0
				colvarFk_ExpMunicJustifPosterior.AutoIncrement = False
				colvarFk_ExpMunicJustifPosterior.IsNullable = True
				colvarFk_ExpMunicJustifPosterior.IsPrimaryKey = False
				colvarFk_ExpMunicJustifPosterior.IsForeignKey = False
				colvarFk_ExpMunicJustifPosterior.IsReadOnly = False
				schema.Columns.Add(colvarFk_ExpMunicJustifPosterior)

				Dim colvarJustificacao As New TableSchema.TableColumn(schema)
				colvarJustificacao.ColumnName = "Justificacao"
				colvarJustificacao.DataType = DbType.String
				colvarJustificacao.MaxLength = 0
				colvarJustificacao.AutoIncrement = False
				colvarJustificacao.IsNullable = True
				colvarJustificacao.IsPrimaryKey = False
				colvarJustificacao.IsForeignKey = False
				colvarJustificacao.IsReadOnly = False
				schema.Columns.Add(colvarJustificacao)

				Dim colvarJustificacaoAceite As New TableSchema.TableColumn(schema)
				colvarJustificacaoAceite.ColumnName = "JustificacaoAceite"
				colvarJustificacaoAceite.DataType = DbType.String
				colvarJustificacaoAceite.MaxLength = 0
				colvarJustificacaoAceite.AutoIncrement = False
				colvarJustificacaoAceite.IsNullable = True
				colvarJustificacaoAceite.IsPrimaryKey = False
				colvarJustificacaoAceite.IsForeignKey = False
				colvarJustificacaoAceite.IsReadOnly = False
				schema.Columns.Add(colvarJustificacaoAceite)

				Dim colvarDataJustificacaoAceite As New TableSchema.TableColumn(schema)
				colvarDataJustificacaoAceite.ColumnName = "DataJustificacaoAceite"
				colvarDataJustificacaoAceite.DataType = DbType.DateTime
				colvarDataJustificacaoAceite.MaxLength = 0
				colvarDataJustificacaoAceite.AutoIncrement = False
				colvarDataJustificacaoAceite.IsNullable = True
				colvarDataJustificacaoAceite.IsPrimaryKey = False
				colvarDataJustificacaoAceite.IsForeignKey = False
				colvarDataJustificacaoAceite.IsReadOnly = False
				schema.Columns.Add(colvarDataJustificacaoAceite)

				' BaseSchema is what Schema tests for Nothing. Registering with the provider under
				' "JustificacaoFaltas" follows, and both steps happen only inside the
				' initialization guard.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("JustificacaoFaltas", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, so the query works even if no JustificacaoFalta has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null reads as 0. Since 0 is also a valid Int32, check Fk_FaltaFuncionarioHasValue
		''' before treating 0 as missing.
		''' </summary>
		<XmlAttribute("Fk_FaltaFuncionario")> _
		Public Property Fk_FaltaFuncionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FaltaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' True writes 0 only into a null column and leaves an existing value such as 17 untouched;
		''' False always stores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FaltaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FaltaFuncionario)
				If Not value Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FaltaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DeletedOn reads as 1 January 1900, so DeletedOnHasValue is the reliable way to
		''' tell whether a deletion date was recorded.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on for a null column stores the 1900-01-01 placeholder as a real value.
		''' After that, DeletedOnHasValue reads True and DeletedOn returns that date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read without Nullable handling because the column is declared not nullable; it is
		''' auto-increment, so the database fills it on insert.
		''' </summary>
		<XmlAttribute("Pk_JustificacaoFalta")> _
		Public Property Pk_JustificacaoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_JustificacaoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_JustificacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' A stored 2.5 comes back as 2.5. A null also comes back as a number, 0, with
		''' GrupoComunicacaoHasValue False, so only that flag separates null from a stored 0.
		''' </summary>
		<XmlAttribute("GrupoComunicacao")> _
		Public Property GrupoComunicacao() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.GrupoComunicacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.GrupoComunicacao, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other HasValue properties: False stores null, and True
		''' stores 0 only if the column was null.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoComunicacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.GrupoComunicacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.GrupoComunicacao)
				If Not value Then
					SetColumnValue(Columns.GrupoComunicacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoComunicacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0. Fk_ExpMunicJustifPosteriorHasValue separates that from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_ExpMunicJustifPosterior")> _
		Public Property Fk_ExpMunicJustifPosterior() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpMunicJustifPosterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ExpMunicJustifPosterior, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a non-null column changes nothing; it fills in 0 only when the column is
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ExpMunicJustifPosteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpMunicJustifPosterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ExpMunicJustifPosterior)
				If Not value Then
					SetColumnValue(Columns.Fk_ExpMunicJustifPosterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ExpMunicJustifPosterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Justificacao and JustificacaoAceite are plain strings with no conversion. Whatever text
		''' JustificacaoAceite holds is stored and returned exactly as given, not parsed into a
		''' Boolean.
		''' </summary>
		<XmlAttribute("Justificacao")> _
		Public Property Justificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Justificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Justificacao, value)
			End Set
		End Property

		<XmlAttribute("JustificacaoAceite")> _
		Public Property JustificacaoAceite() As String
			Get
				Return GetColumnValue(Of String)(Columns.JustificacaoAceite)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.JustificacaoAceite, value)
			End Set
		End Property

		''' <summary>
		''' The acceptance date uses the same 1900-01-01 reading for null as DeletedOn. A caller
		''' displaying this date should check DataJustificacaoAceiteHasValue first.
		''' </summary>
		<XmlAttribute("DataJustificacaoAceite")> _
		Public Property DataJustificacaoAceite() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataJustificacaoAceite)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataJustificacaoAceite, value)
			End Set
		End Property

		''' <summary>
		''' False clears the acceptance date to null. True stores the 1900 placeholder only when no
		''' date is present.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataJustificacaoAceiteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataJustificacaoAceite) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataJustificacaoAceite)
				If Not value Then
					SetColumnValue(Columns.DataJustificacaoAceite, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataJustificacaoAceite, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions mirror the Add order in GetTableSchema. FK_FaltaFuncionario was added first,
		''' so it is index 0.
		''' </summary>
		Public Shared ReadOnly Property Fk_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' The key is index 2 because two columns were added before it.
		''' </summary>
		Public Shared ReadOnly Property Pk_JustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoComunicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ExpMunicJustifPosteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property JustificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property JustificacaoAceiteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last column. A column appended at the end of GetTableSchema would take
		''' index 8 without shifting these.
		''' </summary>
		Public Shared ReadOnly Property DataJustificacaoAceiteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings are the database column names passed to GetColumnValue and
		''' SetColumnValue. They must match the ColumnName values in GetTableSchema; for example,
		''' Pk_JustificacaoFalta maps to "PK_JustificacaoFalta".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Meets the Visual Basic rule that a structure needs an instance member; nothing here
			''' reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_FaltaFuncionario As String = "FK_FaltaFuncionario"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Pk_JustificacaoFalta As String = "PK_JustificacaoFalta"
			Public Shared GrupoComunicacao As String = "GrupoComunicacao"
			Public Shared Fk_ExpMunicJustifPosterior As String = "FK_ExpMunicJustifPosterior"
			Public Shared Justificacao As String = "Justificacao"
			Public Shared JustificacaoAceite As String = "JustificacaoAceite"
			Public Shared DataJustificacaoAceite As String = "DataJustificacaoAceite"
		End Structure
#End Region
	End Class
End Namespace
