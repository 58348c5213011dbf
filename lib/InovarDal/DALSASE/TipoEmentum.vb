Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_TipoEmenta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoEmentum
		Inherits ActiveRecord(Of TipoEmentum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema for table S_TipoEmenta is built first, then
		''' SetDefaults runs, and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults applies the database defaults. With False, no defaults are set,
		''' because InitSetDefaults is skipped. The record is marked new in both cases.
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
		''' Loads the S_TipoEmenta row whose key equals keyID, after the defaults are set, so the
		''' stored values replace those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column and value, for example Columns.Fk_Escola and a school key. The
		''' schema and defaults are prepared first, as in the other constructors.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook that builds the schema, called by every constructor and by the Schema
		''' property.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still empty, so shared members work before any
		''' instance exists.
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
			' The table name here is S_TipoEmenta, which differs from the class name. That same
			' string is used for registration below. The five columns are added in a fixed order
			' that the typed column accessors rely on.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_TipoEmenta", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoEmenta As New TableSchema.TableColumn(schema)
				colvarPk_TipoEmenta.ColumnName = "PK_TipoEmenta"
				colvarPk_TipoEmenta.DataType = DbType.Int32
				colvarPk_TipoEmenta.MaxLength = 0
				' The key is auto-increment and non-nullable, so the database generates it on
				' insert.
				colvarPk_TipoEmenta.AutoIncrement = True
				colvarPk_TipoEmenta.IsNullable = False
				colvarPk_TipoEmenta.IsPrimaryKey = True
				colvarPk_TipoEmenta.IsForeignKey = False
				colvarPk_TipoEmenta.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoEmenta)

				Dim colvarEmentaActiva As New TableSchema.TableColumn(schema)
				colvarEmentaActiva.ColumnName = "EmentaActiva"
				' EmentaActiva is declared as a nullable string column, not a Boolean. The code
				' places no limit on the text it holds.
				colvarEmentaActiva.DataType = DbType.String
				colvarEmentaActiva.MaxLength = 0
				colvarEmentaActiva.AutoIncrement = False
				colvarEmentaActiva.IsNullable = True
				colvarEmentaActiva.IsPrimaryKey = False
				colvarEmentaActiva.IsForeignKey = False
				colvarEmentaActiva.IsReadOnly = False
				schema.Columns.Add(colvarEmentaActiva)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola references S_Escola and is nullable, so a record can exist without a
				' school.
				colvarFk_Escola.ForeignKeyTableName = "S_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_ProgramaExterno As New TableSchema.TableColumn(schema)
				colvarFk_ProgramaExterno.ColumnName = "FK_ProgramaExterno"
				colvarFk_ProgramaExterno.DataType = DbType.Int32
				colvarFk_ProgramaExterno.MaxLength = 0
				colvarFk_ProgramaExterno.AutoIncrement = False
				colvarFk_ProgramaExterno.IsNullable = True
				colvarFk_ProgramaExterno.IsPrimaryKey = False
				colvarFk_ProgramaExterno.IsForeignKey = True
				colvarFk_ProgramaExterno.IsReadOnly = False
				' FK_ProgramaExterno references S_ProgramaExterno and is nullable independently of
				' FK_Escola.
				colvarFk_ProgramaExterno.ForeignKeyTableName = "S_ProgramaExterno"
				schema.Columns.Add(colvarFk_ProgramaExterno)

				Dim colvarNomeTipoEmenta As New TableSchema.TableColumn(schema)
				colvarNomeTipoEmenta.ColumnName = "NomeTipoEmenta"
				colvarNomeTipoEmenta.DataType = DbType.String
				colvarNomeTipoEmenta.MaxLength = 0
				colvarNomeTipoEmenta.AutoIncrement = False
				colvarNomeTipoEmenta.IsNullable = True
				colvarNomeTipoEmenta.IsPrimaryKey = False
				colvarNomeTipoEmenta.IsForeignKey = False
				colvarNomeTipoEmenta.IsReadOnly = False
				schema.Columns.Add(colvarNomeTipoEmenta)

				' Caches the schema and registers it with the SubSonicProviderSase provider under
				' S_TipoEmenta, the table name rather than the class name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_TipoEmenta", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over S_TipoEmenta, using Schema so that the definition is built first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoEmenta")> _
		Public Property Pk_TipoEmenta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoEmenta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoEmenta, value)
			End Set
		End Property

		<XmlAttribute("EmentaActiva")> _
		Public Property EmentaActiva() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmentaActiva)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmentaActiva, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null FK_Escola reads as 0, so this getter cannot separate null from a stored
				' 0. Fk_EscolaHasValue reports which case applies.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment stores a number. To clear the column, set Fk_EscolaHasValue to
				' False.
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the flag out of XML, so a null Fk_Escola is serialized through its
		''' getter as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null.
				' For example, null becomes 0, while an existing 12 stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProgramaExterno")> _
		Public Property Fk_ProgramaExterno() As Integer
			Get
				' Same null-to-0 mapping as Fk_Escola. Use Fk_ProgramaExternoHasValue to detect a
				' null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProgramaExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting the flag True leaves an existing key such as 4 unchanged and turns a
				' null into 0. Setting it False always stores null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProgramaExterno)
				If Not value Then
					SetColumnValue(Columns.Fk_ProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProgramaExterno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NomeTipoEmenta is a nullable string column, the last of the five columns added to the
		''' schema.
		''' </summary>
		<XmlAttribute("NomeTipoEmenta")> _
		Public Property NomeTipoEmenta() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTipoEmenta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTipoEmenta, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 4 follow the Add order in GetTableSchema: key, EmentaActiva, FK_Escola,
		''' FK_ProgramaExterno, NomeTipoEmenta. Inserting a column there shifts every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoEmentaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EmentaActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeTipoEmentaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Lists the exact stored column names, including the upper-case PK_ and FK_ spellings. The
		''' Integer instance field is required because a VB Structure needs at least one instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoEmenta As String = "PK_TipoEmenta"
			Public Shared EmentaActiva As String = "EmentaActiva"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_ProgramaExterno As String = "FK_ProgramaExterno"
			Public Shared NomeTipoEmenta As String = "NomeTipoEmenta"
		End Structure
#End Region
	End Class
End Namespace
