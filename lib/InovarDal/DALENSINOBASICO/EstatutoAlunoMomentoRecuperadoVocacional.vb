Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EstatutoAlunoMomentoRecuperadoVocacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EstatutoAlunoMomentoRecuperadoVocacional
		Inherits ActiveRecord(Of EstatutoAlunoMomentoRecuperadoVocacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a row that is not yet in the database. The schema is built
		''' first so that SetDefaults and any later column access find their column definitions.
		''' MarkNew then flags the instance as new, so ActiveRecord saves it as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With False the
		''' new row gets no default values at all; with True, ForceDefaults supplies them instead.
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
		''' Loads an existing row by its primary key value. SetSQLProps must run before LoadByKey so
		''' that the key column PK_EstatutoAlunoMomentoRecuperadoVocacional is already registered.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the Columns strings, for example
		''' Columns.Fk_TipoFalta, so that it matches a column added in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors and the Schema property go through this call, so the shared table
		''' definition exists before any instance reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first shared access, so static callers such as CreateQuery or the
		''' typed column properties work even if no instance has been constructed.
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
		''' The IsSchemaInitialized guard means the definition is built and registered only while
		''' that flag is false, not again on every constructor call.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must be the same string as the one used in the AddSchema
				' call below. Otherwise the table is bound to one provider and its schema
				' registered with another.
				Dim schema As New TableSchema.Table("M_EstatutoAlunoMomentoRecuperadoVocacional", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the Typed Columns properties index into
				' that order: the key is 0, Data 1, the three Int32 columns 2 to 4, the two hour
				' strings 5 and 6, and DeletedOn 7.
				Dim colvarPk_EstatutoAlunoMomentoRecuperadoVocacional As New TableSchema.TableColumn(schema)
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.ColumnName = "PK_EstatutoAlunoMomentoRecuperadoVocacional"
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.DataType = DbType.Int32
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.MaxLength = 0
				' The database assigns this key on insert. It is the only column in this table
				' declared non-nullable.
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.AutoIncrement = True
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.IsNullable = False
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.IsPrimaryKey = True
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.IsForeignKey = False
				colvarPk_EstatutoAlunoMomentoRecuperadoVocacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_EstatutoAlunoMomentoRecuperadoVocacional)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' Despite the FK prefix, this column and the next two are registered with
				' IsForeignKey False, so the schema treats them as plain nullable Int32 values.
				Dim colvarFk_EstatutoAlunoMedidasVocacional As New TableSchema.TableColumn(schema)
				colvarFk_EstatutoAlunoMedidasVocacional.ColumnName = "FK_EstatutoAlunoMedidasVocacional"
				colvarFk_EstatutoAlunoMedidasVocacional.DataType = DbType.Int32
				colvarFk_EstatutoAlunoMedidasVocacional.MaxLength = 0
				colvarFk_EstatutoAlunoMedidasVocacional.AutoIncrement = False
				colvarFk_EstatutoAlunoMedidasVocacional.IsNullable = True
				colvarFk_EstatutoAlunoMedidasVocacional.IsPrimaryKey = False
				colvarFk_EstatutoAlunoMedidasVocacional.IsForeignKey = False
				colvarFk_EstatutoAlunoMedidasVocacional.IsReadOnly = False
				schema.Columns.Add(colvarFk_EstatutoAlunoMedidasVocacional)

				Dim colvarFk_MatrizModuloVocacional As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModuloVocacional.ColumnName = "FK_MatrizModuloVocacional"
				colvarFk_MatrizModuloVocacional.DataType = DbType.Int32
				colvarFk_MatrizModuloVocacional.MaxLength = 0
				colvarFk_MatrizModuloVocacional.AutoIncrement = False
				colvarFk_MatrizModuloVocacional.IsNullable = True
				colvarFk_MatrizModuloVocacional.IsPrimaryKey = False
				colvarFk_MatrizModuloVocacional.IsForeignKey = False
				colvarFk_MatrizModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModuloVocacional)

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

				' HoraInicio and HoraTermo are declared as strings, not times, so this layer does
				' no time parsing or range check on them.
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

				' Assigning BaseSchema is what makes the Schema property stop calling SetSQLProps
				' on later accesses.
				BaseSchema = schema
				' Registers the definition under the table name with the provider, so the provider
				' can find it by that name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_EstatutoAlunoMomentoRecuperadoVocacional", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema, so a query built before any instance exists still
		''' gets a complete table definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EstatutoAlunoMomentoRecuperadoVocacional")> _
		Public Property Pk_EstatutoAlunoMomentoRecuperadoVocacional() As Integer
			Get
				' Read as a plain Integer rather than Nullable, because the column is declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EstatutoAlunoMomentoRecuperadoVocacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EstatutoAlunoMomentoRecuperadoVocacional, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' When Data is NULL the getter returns 1 Jan 1900, so a stored 1900-01-01 and a
				' NULL look the same here. Use DataHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing, which clears the column to NULL. True writes 1 Jan 1900
				' only if the column is currently NULL, so an existing date is kept rather than
				' overwritten.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EstatutoAlunoMedidasVocacional")> _
		Public Property Fk_EstatutoAlunoMedidasVocacional() As Integer
			Get
				' A NULL column reads as 0, the same as a stored 0. Check
				' Fk_EstatutoAlunoMedidasVocacionalHasValue when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidasVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EstatutoAlunoMedidasVocacional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EstatutoAlunoMedidasVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidasVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: after Fk_EstatutoAlunoMedidasVocacional = 7, setting HasValue to True
				' leaves 7 in place. On a NULL column it writes 0, and False always writes NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidasVocacional)
				If Not value Then
					SetColumnValue(Columns.Fk_EstatutoAlunoMedidasVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EstatutoAlunoMedidasVocacional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizModuloVocacional")> _
		Public Property Fk_MatrizModuloVocacional() As Integer
			Get
				' Same NULL-to-0 mapping as the other Int32 columns. The setter always stores a
				' value, so assigning a property like this one can never make the column NULL;
				' only the HasValue setter can.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModuloVocacional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizModuloVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' NULL reads as 0, so callers cannot tell a missing FK_TipoFalta from a stored 0
				' without Fk_TipoFaltaHasValue.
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
				' The current value is read first so that True only fills in 0 when the column is
				' NULL and leaves any value already set untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Strings get no placeholder substitution, unlike the numeric and date properties.
				' The getter returns whatever GetColumnValue yields for the column.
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

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A NULL DeletedOn reads as 1 Jan 1900, so a row with no deletion time still
				' returns a date here. Use DeletedOnHasValue to check whether a value was actually
				' stored.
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

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears DeletedOn to NULL. Setting True on a NULL column writes 1
				' Jan 1900, not the current time.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed accessors pick columns by position, not by name. Reordering the Add calls in
		''' GetTableSchema would make these return different columns without any error.
		''' </summary>
		Public Shared ReadOnly Property Pk_EstatutoAlunoMomentoRecuperadoVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EstatutoAlunoMedidasVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				' Index 3 is FK_MatrizModuloVocacional because it is the fourth column added in
				' GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				' Index 7, DeletedOn, is the last of the eight columns added, so it is the highest
				' valid index.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds each column name as a shared string for GetColumnValue, SetColumnValue and
		''' LoadByParam. Each value must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; shared fields do
			''' not count. This field is what lets the Structure compile.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The stored name begins with "PK_" while the member begins with "Pk_". The string
			''' value is what has to match the schema.
			''' </summary>
			Public Shared Pk_EstatutoAlunoMomentoRecuperadoVocacional As String = "PK_EstatutoAlunoMomentoRecuperadoVocacional"
			Public Shared Data As String = "Data"
			Public Shared Fk_EstatutoAlunoMedidasVocacional As String = "FK_EstatutoAlunoMedidasVocacional"
			Public Shared Fk_MatrizModuloVocacional As String = "FK_MatrizModuloVocacional"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared DeletedOn As String = "DeletedOn"
		End Structure
#End Region
	End Class
End Namespace
