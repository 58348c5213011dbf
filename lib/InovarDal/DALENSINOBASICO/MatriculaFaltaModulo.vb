Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaFaltaModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaFaltaModulo
		Inherits ActiveRecord(Of MatriculaFaltaModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first so column lookups resolve.
		''' SetDefaults then applies the base class's default column values. MarkNew flags the
		''' instance as new, and the base class uses that flag to treat a later save as an insert
		''' rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless form, this skips SetDefaults. When passed True, ForceDefaults
		''' applies the database defaults. When passed False, the columns keep whatever the base
		''' class starts them with. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Both loading constructors and the parameterless constructor seed defaults through this
		''' one place before any value is read or loaded.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_MatriculaFaltaModulo. Defaults are applied
		''' first and then overwritten by the loaded values. MarkNew is not called here, so this
		''' constructor does not flag the record as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the given value. Pass a name from the Columns
		''' structure, for example Columns.Fk_Matricula, so the string matches the schema's column
		''' name exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column. GetTableSchema checks
		''' IsSchemaInitialized, so repeated calls build the schema only the first time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand if it is still missing. This lets shared callers such as
		''' CreateQuery and the typed column properties work before any instance has been
		''' constructed.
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
		''' Describes the table one column at a time. The order of the Add calls fixes each column's
		''' index, and the typed column properties below read columns by that position: 0 for
		''' PK_MatriculaFaltaModulo through 9 for FK_Modulo. Reordering or inserting a column here
		''' shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderEnsinoBasico, the same
				' name under which the schema is registered at the end of this method.
				Dim schema As New TableSchema.Table("M_MatriculaFaltaModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the table's only primary key column. It is auto-incremented and not
				' nullable, so its value comes from the database on insert rather than from the
				' caller.
				Dim colvarPk_MatriculaFaltaModulo As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaFaltaModulo.ColumnName = "PK_MatriculaFaltaModulo"
				colvarPk_MatriculaFaltaModulo.DataType = DbType.Int32
				colvarPk_MatriculaFaltaModulo.MaxLength = 0
				colvarPk_MatriculaFaltaModulo.AutoIncrement = True
				colvarPk_MatriculaFaltaModulo.IsNullable = False
				colvarPk_MatriculaFaltaModulo.IsPrimaryKey = True
				colvarPk_MatriculaFaltaModulo.IsForeignKey = False
				colvarPk_MatriculaFaltaModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaFaltaModulo)

				Dim colvarDataFalta As New TableSchema.TableColumn(schema)
				colvarDataFalta.ColumnName = "DataFalta"
				colvarDataFalta.DataType = DbType.DateTime
				colvarDataFalta.MaxLength = 0
				colvarDataFalta.AutoIncrement = False
				colvarDataFalta.IsNullable = True
				colvarDataFalta.IsPrimaryKey = False
				colvarDataFalta.IsForeignKey = False
				colvarDataFalta.IsReadOnly = False
				schema.Columns.Add(colvarDataFalta)

				' Like every FK_ column in this table, this one is declared with IsForeignKey
				' False. The schema therefore records no relationship, and links to other rows
				' rest only on the stored integers.
				Dim colvarFk_LinhaMatriculaModulo As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaModulo.ColumnName = "FK_LinhaMatriculaModulo"
				colvarFk_LinhaMatriculaModulo.DataType = DbType.Int32
				colvarFk_LinhaMatriculaModulo.MaxLength = 0
				colvarFk_LinhaMatriculaModulo.AutoIncrement = False
				colvarFk_LinhaMatriculaModulo.IsNullable = True
				colvarFk_LinhaMatriculaModulo.IsPrimaryKey = False
				colvarFk_LinhaMatriculaModulo.IsForeignKey = False
				colvarFk_LinhaMatriculaModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaModulo)

				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

				' HoraInicio and HoraTermo are typed as strings, not times, so this class does no
				' parsing or validation of their contents.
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

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				' ModifiedBy and ModifiedOn are ordinary nullable columns. Nothing in this class
				' fills them automatically.
				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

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

				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				' BaseSchema is assigned before registration, so the Schema property returns this
				' table from here on. AddSchema then registers it with the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaFaltaModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Going through Schema means the query works even when no
		''' record has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaFaltaModulo")> _
		Public Property Pk_MatriculaFaltaModulo() As Integer
			Get
				' The key is read as a plain Integer, without the null handling the other integer
				' columns use, because the column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaFaltaModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFaltaModulo, value)
			End Set
		End Property

		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				' A null DataFalta reads as 1 January 1900 instead of Nothing. Check
				' DataFaltaHasValue to tell a real date from this placeholder.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		''' <summary>
		''' This property is excluded from XML output. Serialisation therefore writes only
		''' DataFalta, where a null date appears as the 1900 placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True writes the 1900 placeholder only when
				' the column is currently null, so an existing date is left as it is.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaModulo")> _
		Public Property Fk_LinhaMatriculaModulo() As Integer
			Get
				' A null column reads as 0, so a returned 0 could mean either a stored zero or no
				' value. Fk_LinhaMatriculaModuloHasValue separates the two cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True writes 0 only when the
				' column is null, so a stored 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' Uses the same null-to-0 mapping as the other integer columns.
				' Fk_TipoFaltaHasValue reports which case applies.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Strings pass through with no substitution, so a null column reads as Nothing. There is
		''' no HasValue companion for string columns.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' When ModifiedOn is null, this returns the same 1900 placeholder that DataFalta
				' uses.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as DataFaltaHasValue. False nulls the column, and True
				' inserts the 1900 placeholder only when the column is empty.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' FK_Matricula, FK_Modulo and FK_LinhaMatriculaModulo each read null as 0. Use the
				' matching HasValue property before treating 0 as a real reference.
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

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False nulls FK_Modulo. Setting True on an empty column stores 0, which
				' the getter cannot tell apart from a missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position in the schema built by GetTableSchema. Index 0 is
		''' correct only because PK_MatriculaFaltaModulo is added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaFaltaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns added. Adding a column before FK_Modulo in
		''' GetTableSchema would make this property return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names that every property passes to GetColumnValue and
		''' SetColumnValue. The letter case can differ from the property names; for example, the
		''' Fk_Modulo field holds "FK_Modulo".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field, and this field
			''' meets that rule. The useful members are the shared strings that follow.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Public Shared fields, not constants. Any code can reassign one, which
			''' changes the column that the matching property reads and writes.
			''' </summary>
			Public Shared Pk_MatriculaFaltaModulo As String = "PK_MatriculaFaltaModulo"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_LinhaMatriculaModulo As String = "FK_LinhaMatriculaModulo"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Modulo As String = "FK_Modulo"
		End Structure
#End Region
	End Class
End Namespace
