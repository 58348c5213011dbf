Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSumarioPontualidades table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSumarioPontualidade
		Inherits ActiveRecord(Of ProfessorSumarioPontualidade)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema setup runs before SetDefaults, so that default values can be applied to known
		''' columns. MarkNew then flags the instance as a new record instead of one loaded from the
		''' database.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' columns keep whatever initial state the base class gives them. When it is True,
		''' ForceDefaults replaces the InitSetDefaults step that the other constructors use.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Three constructors call this one wrapper, so they share a single path to SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Unlike the first two constructors, this one does not call MarkNew. Whether the instance
		''' ends up new or loaded depends on what LoadByKey finds for keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the database names held in the Columns structure, such as
		''' Columns.HoraInicio. Defaults are applied first and then the loaded values overwrite
		''' them.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. Repeated calls are cheap because GetTableSchema only
		''' builds the schema while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The schema is built on first shared access, so Schema, CreateQuery and the typed column
		''' properties work before any instance has been constructed.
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
		''' Columns are added in a fixed order, and the typed column properties below read them by
		''' position 0 to 5. Reordering or inserting an Add here shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSumarioPontualidades", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is the only auto-increment column, and the only one declared
				' non-nullable.
				Dim colvarPk_ProfessorSumarioPontualidades As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSumarioPontualidades.ColumnName = "PK_ProfessorSumarioPontualidades"
				colvarPk_ProfessorSumarioPontualidades.DataType = DbType.Int32
				colvarPk_ProfessorSumarioPontualidades.MaxLength = 0
				colvarPk_ProfessorSumarioPontualidades.AutoIncrement = True
				colvarPk_ProfessorSumarioPontualidades.IsNullable = False
				colvarPk_ProfessorSumarioPontualidades.IsPrimaryKey = True
				colvarPk_ProfessorSumarioPontualidades.IsForeignKey = False
				colvarPk_ProfessorSumarioPontualidades.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSumarioPontualidades)

				' Both FK_ columns are nullable Int32. That is why each has an Integer property
				' paired with a HasValue property.
				Dim colvarFk_ProfessorSumario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSumario.ColumnName = "FK_ProfessorSumario"
				colvarFk_ProfessorSumario.DataType = DbType.Int32
				colvarFk_ProfessorSumario.MaxLength = 0
				colvarFk_ProfessorSumario.AutoIncrement = False
				colvarFk_ProfessorSumario.IsNullable = True
				colvarFk_ProfessorSumario.IsPrimaryKey = False
				colvarFk_ProfessorSumario.IsForeignKey = False
				colvarFk_ProfessorSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSumario)

				Dim colvarFk_TipoPontualidadeSumario As New TableSchema.TableColumn(schema)
				colvarFk_TipoPontualidadeSumario.ColumnName = "FK_TipoPontualidadeSumario"
				colvarFk_TipoPontualidadeSumario.DataType = DbType.Int32
				colvarFk_TipoPontualidadeSumario.MaxLength = 0
				colvarFk_TipoPontualidadeSumario.AutoIncrement = False
				colvarFk_TipoPontualidadeSumario.IsNullable = True
				colvarFk_TipoPontualidadeSumario.IsPrimaryKey = False
				colvarFk_TipoPontualidadeSumario.IsForeignKey = False
				colvarFk_TipoPontualidadeSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoPontualidadeSumario)

				' HoraInicio and HoraTermo are declared as strings with MaxLength 0. Their
				' properties pass text through as is, with no time parsing or length check.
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

				' This nullable Boolean gets the same NULL handling as the nullable integers: a
				' Boolean property plus a HasValue property.
				Dim colvarPontualidadePeloDiretorCiclo As New TableSchema.TableColumn(schema)
				colvarPontualidadePeloDiretorCiclo.ColumnName = "PontualidadePeloDiretorCiclo"
				colvarPontualidadePeloDiretorCiclo.DataType = DbType.Boolean
				colvarPontualidadePeloDiretorCiclo.MaxLength = 0
				colvarPontualidadePeloDiretorCiclo.AutoIncrement = False
				colvarPontualidadePeloDiretorCiclo.IsNullable = True
				colvarPontualidadePeloDiretorCiclo.IsPrimaryKey = False
				colvarPontualidadePeloDiretorCiclo.IsForeignKey = False
				colvarPontualidadePeloDiretorCiclo.IsReadOnly = False
				schema.Columns.Add(colvarPontualidadePeloDiretorCiclo)

				' The schema is stored in BaseSchema and registered with the named provider under
				' the table name. Both steps happen only on the first initialization.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSumarioPontualidades", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here triggers lazy schema initialization if no instance has been created
		''' yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, with no NULL handling, because the column is
		''' declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSumarioPontualidades")> _
		Public Property Pk_ProfessorSumarioPontualidades() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumarioPontualidades)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSumarioPontualidades, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a row whose FK_ProfessorSumario is NULL looks the same as one
		''' storing 0. Use Fk_ProfessorSumarioHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSumario")> _
		Public Property Fk_ProfessorSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSumario, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is currently NULL,
		''' so a stored value such as 42 stays 42. The getter is True whenever the column is not
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' As with Fk_ProfessorSumario, a NULL FK_TipoPontualidadeSumario reads as 0, and assigning
		''' any Integer makes the column non-NULL.
		''' </summary>
		<XmlAttribute("Fk_TipoPontualidadeSumario")> _
		Public Property Fk_TipoPontualidadeSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPontualidadeSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoPontualidadeSumario, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same rules as Fk_ProfessorSumarioHasValue. False clears the column to
		''' NULL, and True fills in 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoPontualidadeSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPontualidadeSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPontualidadeSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoPontualidadeSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoPontualidadeSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The stored text is returned without conversion, so callers must handle the format of
		''' start times themselves.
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

		''' <summary>
		''' End times are stored the same way, as unvalidated text. Nothing here checks that
		''' HoraTermo comes after HoraInicio.
		''' </summary>
		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset flag looks the same as one explicitly stored as False.
		''' </summary>
		<XmlAttribute("PontualidadePeloDiretorCiclo")> _
		Public Property PontualidadePeloDiretorCiclo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PontualidadePeloDiretorCiclo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PontualidadePeloDiretorCiclo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False, and a stored True is left unchanged. Setting
		''' False clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property PontualidadePeloDiretorCicloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PontualidadePeloDiretorCiclo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PontualidadePeloDiretorCiclo)
				If Not value Then
					SetColumnValue(Columns.PontualidadePeloDiretorCiclo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PontualidadePeloDiretorCiclo, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column goes through Schema, which builds the schema if needed. The index here
		''' must match the Add order in GetTableSchema, and 0 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSumarioPontualidadesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoPontualidadeSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PontualidadePeloDiretorCicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings hold the database column names that every property accessor passes to
		''' GetColumnValue and SetColumnValue. Their casing, such as "PK_", follows the table rather
		''' than the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' These fields are Public Shared and not ReadOnly. Reassigning one changes which
			''' column every accessor of this class reads and writes.
			''' </summary>
			Public Shared Pk_ProfessorSumarioPontualidades As String = "PK_ProfessorSumarioPontualidades"
			Public Shared Fk_ProfessorSumario As String = "FK_ProfessorSumario"
			Public Shared Fk_TipoPontualidadeSumario As String = "FK_TipoPontualidadeSumario"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared PontualidadePeloDiretorCiclo As String = "PontualidadePeloDiretorCiclo"
		End Structure
#End Region
	End Class
End Namespace
