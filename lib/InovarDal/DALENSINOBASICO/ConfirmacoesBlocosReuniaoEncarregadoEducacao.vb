Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ConfirmacoesBlocosReuniaoEncarregadoEducacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfirmacoesBlocosReuniaoEncarregadoEducacao
		Inherits ActiveRecord(Of ConfirmacoesBlocosReuniaoEncarregadoEducacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is set up first because defaults and
		''' column access both read it. The record is then flagged as new so that a save inserts a
		''' row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so the
		''' record starts with no defaults applied. With True, database defaults are forced in place
		''' of the ones InitSetDefaults would set. In both cases the record is marked new.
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
		''' Loads an existing row by its primary key value; unlike the parameterless constructor, it
		''' does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column to a value; columnName should be one of the database names
		''' held in Columns, such as "FK_Aluno", not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first; it only delegates to GetTableSchema, whose guard
		''' makes repeated calls do nothing once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work before any instance has been constructed.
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
		''' Builds the table description once, guarded by IsSchemaInitialized, and binds it to the
		''' "SubSonicProviderEnsinoBasico" provider. Columns are added in a fixed order: key,
		''' DataConfirmacao, FK_Aluno, FK_BlocosReunioesEE, HoraConfirmacao. The typed column
		''' properties index into that order, so inserting or moving a column here shifts every
		''' index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ConfirmacoesBlocosReuniaoEncarregadoEducacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.ColumnName = "PK_ConfirmacoesBlocosReuniaoEncarregadoEducacao"
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.MaxLength = 0
				' The key is auto-incremented and not nullable, so a new record leaves it unset
				' and the database assigns it on insert.
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.AutoIncrement = True
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.IsNullable = False
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.IsPrimaryKey = True
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfirmacoesBlocosReuniaoEncarregadoEducacao)

				Dim colvarDataConfirmacao As New TableSchema.TableColumn(schema)
				colvarDataConfirmacao.ColumnName = "DataConfirmacao"
				colvarDataConfirmacao.DataType = DbType.DateTime
				colvarDataConfirmacao.MaxLength = 0
				colvarDataConfirmacao.AutoIncrement = False
				colvarDataConfirmacao.IsNullable = True
				colvarDataConfirmacao.IsPrimaryKey = False
				colvarDataConfirmacao.IsForeignKey = False
				colvarDataConfirmacao.IsReadOnly = False
				schema.Columns.Add(colvarDataConfirmacao)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_BlocosReunioesEE As New TableSchema.TableColumn(schema)
				colvarFk_BlocosReunioesEE.ColumnName = "FK_BlocosReunioesEE"
				colvarFk_BlocosReunioesEE.DataType = DbType.Int32
				colvarFk_BlocosReunioesEE.MaxLength = 0
				colvarFk_BlocosReunioesEE.AutoIncrement = False
				colvarFk_BlocosReunioesEE.IsNullable = True
				colvarFk_BlocosReunioesEE.IsPrimaryKey = False
				colvarFk_BlocosReunioesEE.IsForeignKey = False
				colvarFk_BlocosReunioesEE.IsReadOnly = False
				schema.Columns.Add(colvarFk_BlocosReunioesEE)

				Dim colvarHoraConfirmacao As New TableSchema.TableColumn(schema)
				colvarHoraConfirmacao.ColumnName = "HoraConfirmacao"
				colvarHoraConfirmacao.DataType = DbType.String
				colvarHoraConfirmacao.MaxLength = 0
				colvarHoraConfirmacao.AutoIncrement = False
				colvarHoraConfirmacao.IsNullable = True
				colvarHoraConfirmacao.IsPrimaryKey = False
				colvarHoraConfirmacao.IsForeignKey = False
				colvarHoraConfirmacao.IsReadOnly = False
				schema.Columns.Add(colvarHoraConfirmacao)

				' Hands the schema to the base class and registers it with the provider under the
				' table name, so later lookups by that name reach this same schema object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ConfirmacoesBlocosReuniaoEncarregadoEducacao", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema rather than BaseSchema, so the query gets a built schema even if nothing
		''' else has touched this class yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao")> _
		Public Property Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao() As Integer
			Get
				' Read as a plain Integer rather than a Nullable, matching the key column being
				' declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		<XmlAttribute("DataConfirmacao")> _
		Public Property DataConfirmacao() As DateTime
			Get
				' A null date reads back as 1 January 1900 instead of failing, so this getter
				' cannot tell null apart from a stored 1900-01-01; DataConfirmacaoHasValue can.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConfirmacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Always stores a non-null date; the only way to make the column null is to set
				' DataConfirmacaoHasValue to False.
				SetColumnValue(Columns.DataConfirmacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML; it only reports or toggles whether DataConfirmacao is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConfirmacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConfirmacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing. Setting True writes 1900-01-01 only when the
				' column is currently null, so an existing date is left untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConfirmacao)
				If Not value Then
					SetColumnValue(Columns.DataConfirmacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConfirmacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads back as 0, the same as a stored 0; check Fk_AlunoHasValue
				' to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to Nothing. Setting True on a null column stores
				' 0, while setting True on a column holding 42 leaves 42 in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_BlocosReunioesEE")> _
		Public Property Fk_BlocosReunioesEE() As Integer
			Get
				' Uses the same null-to-0 mapping as Fk_Aluno.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocosReunioesEE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_BlocosReunioesEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_BlocosReunioesEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocosReunioesEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same toggle rule as Fk_AlunoHasValue: setting True turns the column
				' into 0 only when it is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_BlocosReunioesEE)
				If Not value Then
					SetColumnValue(Columns.Fk_BlocosReunioesEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_BlocosReunioesEE, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraConfirmacao")> _
		Public Property HoraConfirmacao() As String
			Get
				' The time is kept as text, not as a DateTime, and has no null substitute, so this
				' can return Nothing.
				Return GetColumnValue(Of String)(Columns.HoraConfirmacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraConfirmacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema; the indexes 1 to 4 below
		''' follow the same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataConfirmacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocosReunioesEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraConfirmacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the property accessors pass to GetColumnValue and
		''' SetColumnValue. Each value must equal a ColumnName set in GetTableSchema, including its
		''' "PK_"/"FK_" capitals, even though the field names are spelled "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao As String = "PK_ConfirmacoesBlocosReuniaoEncarregadoEducacao"
			Public Shared DataConfirmacao As String = "DataConfirmacao"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_BlocosReunioesEE As String = "FK_BlocosReunioesEE"
			Public Shared HoraConfirmacao As String = "HoraConfirmacao"
		End Structure
#End Region
	End Class
End Namespace
