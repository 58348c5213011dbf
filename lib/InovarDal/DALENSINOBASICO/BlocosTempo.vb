Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_BlocosTempos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BlocosTempo
		Inherits ActiveRecord(Of BlocosTempo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before anything else, because the default-setting step works on
		''' its columns. MarkNew then flags the record so a later save inserts a row instead of
		''' updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, unlike the
		''' parameterless constructor, which always runs InitSetDefaults. When True, ForceDefaults
		''' fills the columns with the database-side defaults.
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
		''' Loads an existing row by primary key. MarkNew is not called here, so whether the record
		''' counts as new is left to the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column equals columnValue. Pass one of the names held in Columns so
		''' the lookup matches a column of this schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so column metadata exists before defaults are set or
		''' a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared members such as CreateQuery and the typed column properties may run before any
		''' instance exists. The Nothing check builds the schema on demand in that case.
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
		''' Builds the table description once per type, guarded by IsSchemaInitialized, and
		''' registers it with the provider under the table name. The order of the Columns.Add calls
		''' fixes the indexes 0 to 4 that the typed column properties read, so inserting or
		''' reordering a column shifts them all.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_BlocosTempos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_BlocosTempos As New TableSchema.TableColumn(schema)
				colvarPk_BlocosTempos.ColumnName = "PK_BlocosTempos"
				colvarPk_BlocosTempos.DataType = DbType.Int32
				colvarPk_BlocosTempos.MaxLength = 0
				' AutoIncrement marks the key as assigned by the database on insert, so a new
				' record need not set Pk_BlocosTempos.
				colvarPk_BlocosTempos.AutoIncrement = True
				colvarPk_BlocosTempos.IsNullable = False
				colvarPk_BlocosTempos.IsPrimaryKey = True
				colvarPk_BlocosTempos.IsForeignKey = False
				colvarPk_BlocosTempos.IsReadOnly = False
				schema.Columns.Add(colvarPk_BlocosTempos)

				Dim colvarDiaDoAno As New TableSchema.TableColumn(schema)
				colvarDiaDoAno.ColumnName = "DiaDoAno"
				colvarDiaDoAno.DataType = DbType.DateTime
				colvarDiaDoAno.MaxLength = 0
				colvarDiaDoAno.AutoIncrement = False
				colvarDiaDoAno.IsNullable = True
				colvarDiaDoAno.IsPrimaryKey = False
				colvarDiaDoAno.IsForeignKey = False
				colvarDiaDoAno.IsReadOnly = False
				schema.Columns.Add(colvarDiaDoAno)

				Dim colvarHoraFim As New TableSchema.TableColumn(schema)
				colvarHoraFim.ColumnName = "HoraFim"
				' HoraFim and HoraInicio are declared as strings, so this class does no time
				' parsing or range checking on them.
				colvarHoraFim.DataType = DbType.String
				colvarHoraFim.MaxLength = 0
				colvarHoraFim.AutoIncrement = False
				colvarHoraFim.IsNullable = True
				colvarHoraFim.IsPrimaryKey = False
				colvarHoraFim.IsForeignKey = False
				colvarHoraFim.IsReadOnly = False
				schema.Columns.Add(colvarHoraFim)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarFk_Blocos As New TableSchema.TableColumn(schema)
				colvarFk_Blocos.ColumnName = "FK_Blocos"
				colvarFk_Blocos.DataType = DbType.Int32
				colvarFk_Blocos.MaxLength = 0
				colvarFk_Blocos.AutoIncrement = False
				colvarFk_Blocos.IsNullable = True
				colvarFk_Blocos.IsPrimaryKey = False
				colvarFk_Blocos.IsForeignKey = False
				colvarFk_Blocos.IsReadOnly = False
				schema.Columns.Add(colvarFk_Blocos)

				BaseSchema = schema
				' Registering under the same table name lets the provider resolve this schema when
				' it runs queries for the table.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_BlocosTempos", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema so the table description is built first if no
		''' instance has done it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BlocosTempos")> _
		Public Property Pk_BlocosTempos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_BlocosTempos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BlocosTempos, value)
			End Set
		End Property

		<XmlAttribute("DiaDoAno")> _
		Public Property DiaDoAno() As DateTime
			Get
				' A database null comes back as 1 January 1900. Only DiaDoAnoHasValue tells that
				' placeholder apart from a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaDoAno, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML. A null DiaDoAno is therefore serialized as
		''' 1900-01-01 and, once read back, becomes that explicit date rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaDoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDoAno)
				' False clears the column to null. True fills only an empty column, with
				' 1900-01-01, and leaves an existing date untouched.
				If Not value Then
					SetColumnValue(Columns.DiaDoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaDoAno, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("HoraFim")> _
		Public Property HoraFim() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraFim)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraFim, value)
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("Fk_Blocos")> _
		Public Property Fk_Blocos() As Integer
			Get
				' A null FK_Blocos reads as 0, the same as a stored 0. Check Fk_BlocosHasValue to
				' tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Blocos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_BlocosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Blocos)
				' False stores null. True on a null column stores 0. True when a value is already
				' present changes nothing.
				If Not value Then
					SetColumnValue(Columns.Fk_Blocos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Blocos, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index here must equal the position at which GetTableSchema added that column.
		''' </summary>
		Public Shared ReadOnly Property Pk_BlocosTemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiaDoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, so this field
			''' exists only to make the type compile. The shared names below are what the properties
			''' actually use.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These names go to GetColumnValue and SetColumnValue and must equal the ColumnName
			''' values set in GetTableSchema. They are shared fields, not constants, so assigning
			''' one at run time redirects every property that reads it.
			''' </summary>
			Public Shared Pk_BlocosTempos As String = "PK_BlocosTempos"
			Public Shared DiaDoAno As String = "DiaDoAno"
			Public Shared HoraFim As String = "HoraFim"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared Fk_Blocos As String = "FK_Blocos"
		End Structure
#End Region
	End Class
End Namespace
