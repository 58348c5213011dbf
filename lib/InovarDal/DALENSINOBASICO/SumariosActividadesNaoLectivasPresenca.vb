Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosActividadesNaoLectivasPresencas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosActividadesNaoLectivasPresenca
		Inherits ActiveRecord(Of SumariosActividadesNaoLectivasPresenca)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The shared schema is built first so that column lookups work.
		''' SetDefaults then fills in the default values, and MarkNew flags the object so that a
		''' later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank-record constructor that skips SetDefaults. When useDatabaseDefaults is True it
		''' applies the database column defaults through ForceDefaults; with False the columns start
		''' with no defaults. In both cases the record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that gives the parameterless and loading constructors the same default step. It
		''' runs after SetSQLProps because defaults are applied per schema column.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_SumariosActividadesNaoLectivasPresencas value. MarkNew
		''' is not called, so the object is treated as an existing record rather than a pending
		''' insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row where columnName equals columnValue. Pass a name from the Columns structure
		''' so it matches the database column exactly, for example Columns.Fk_Aluno with 42 loads a
		''' row whose FK_Aluno is 42.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property pass through here. This guarantees the table
		''' description exists before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use. Shared callers such as CreateQuery and the typed column
		''' properties therefore work before any instance has been constructed.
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
		''' Builds the table description once and stores it in two places: BaseSchema and the named
		''' provider. The IsSchemaInitialized check stops later calls from rebuilding it. The order
		''' of the Add calls fixes each column's index, and the typed column properties below depend
		''' on those indices.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must match a configured SubSonic provider. The same name
				' appears in the AddSchema call at the end of this method and in
				' SumariosFaltaSalaDeEstudo.
				Dim schema As New TableSchema.Table("P_SumariosActividadesNaoLectivasPresencas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumariosActividadesNaoLectivasPresencas As New TableSchema.TableColumn(schema)
				colvarPk_SumariosActividadesNaoLectivasPresencas.ColumnName = "PK_SumariosActividadesNaoLectivasPresencas"
				colvarPk_SumariosActividadesNaoLectivasPresencas.DataType = DbType.Int32
				colvarPk_SumariosActividadesNaoLectivasPresencas.MaxLength = 0
				' The database generates this key. A new record therefore has no real key value
				' until it has been saved.
				colvarPk_SumariosActividadesNaoLectivasPresencas.AutoIncrement = True
				colvarPk_SumariosActividadesNaoLectivasPresencas.IsNullable = False
				colvarPk_SumariosActividadesNaoLectivasPresencas.IsPrimaryKey = True
				colvarPk_SumariosActividadesNaoLectivasPresencas.IsForeignKey = False
				colvarPk_SumariosActividadesNaoLectivasPresencas.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumariosActividadesNaoLectivasPresencas)

				' Nullable date column. The Data property maps a null stored here to 1 January
				' 1900.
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

				Dim colvarFk_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_ActividadeNaoLectiva.ColumnName = "FK_ActividadeNaoLectiva"
				colvarFk_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_ActividadeNaoLectiva.MaxLength = 0
				colvarFk_ActividadeNaoLectiva.AutoIncrement = False
				colvarFk_ActividadeNaoLectiva.IsNullable = True
				colvarFk_ActividadeNaoLectiva.IsPrimaryKey = False
				colvarFk_ActividadeNaoLectiva.IsForeignKey = False
				colvarFk_ActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarFk_ActividadeNaoLectiva)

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

				Dim colvarFk_SumarioActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_SumarioActividadeNaoLectiva.ColumnName = "FK_SumarioActividadeNaoLectiva"
				colvarFk_SumarioActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_SumarioActividadeNaoLectiva.MaxLength = 0
				colvarFk_SumarioActividadeNaoLectiva.AutoIncrement = False
				colvarFk_SumarioActividadeNaoLectiva.IsNullable = True
				colvarFk_SumarioActividadeNaoLectiva.IsPrimaryKey = False
				colvarFk_SumarioActividadeNaoLectiva.IsForeignKey = False
				colvarFk_SumarioActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarFk_SumarioActividadeNaoLectiva)

				' HoraInicio and HoraTermo are stored as plain strings. Nothing here checks their
				' format or that the start comes before the end.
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

				' The Schema property checks BaseSchema for Nothing, so assigning it here ends the
				' lazy build. AddSchema also registers the table with the provider under its table
				' name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosActividadesNaoLectivasPresencas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new SubSonic query over this table. Reading Schema first ensures the table
		''' description has been built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_SumariosActividadesNaoLectivasPresencas")> _
		Public Property Pk_SumariosActividadesNaoLectivasPresencas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumariosActividadesNaoLectivasPresencas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumariosActividadesNaoLectivasPresencas, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null column comes back as 1 January 1900, not Nothing, so a stored 1900-01-01
				' and a missing date look the same through this property. Use DataHasValue to tell
				' them apart. XML serialization reads this getter, so a null date is also written
				' as the 1900 date.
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

		''' <summary>
		''' Companion flag for Data, kept out of XML. Setting False clears the column to null.
		''' Setting True writes 1900-01-01 only if the column is null and otherwise keeps the
		''' existing date. Example: with Data null, setting DataHasValue to True makes Data read
		''' 1900-01-01 and DataHasValue read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null foreign key reads as 0, the same as a stored 0. Check
		''' Fk_ActividadeNaoLectivaHasValue when the difference matters.
		''' </summary>
		<XmlAttribute("Fk_ActividadeNaoLectiva")> _
		Public Property Fk_ActividadeNaoLectiva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActividadeNaoLectiva, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as DataHasValue. False stores null; True stores 0 only when the column is
		''' currently null, so an existing key is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null student key reads as 0. Fk_AlunoHasValue tells a null apart from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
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

		''' <summary>
		''' False sets the column to null. True writes 0 only when it is null, so an existing
		''' student key survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0. Use Fk_SumarioActividadeNaoLectivaHasValue to tell null apart
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_SumarioActividadeNaoLectiva")> _
		Public Property Fk_SumarioActividadeNaoLectiva() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumarioActividadeNaoLectiva, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same null and 0 rules as the other HasValue flags in this class.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumarioActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_SumarioActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumarioActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string is passed straight through in both directions, with no conversion or
		''' substitute default.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns the schema column by position. Indices 0 to 6 must
		''' follow the Add order in GetTableSchema; reordering those calls without changing these
		''' indices would return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumariosActividadesNaoLectivasPresencasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioActividadeNaoLectivaColumn() As TableSchema.TableColumn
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

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names for use with LoadByParam, queries and GetColumnValue.
		''' The property names use "Pk" and "Fk", while these strings keep the database's "PK" and
		''' "FK".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field only
			''' makes the declaration valid; every column name below is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumariosActividadesNaoLectivasPresencas As String = "PK_SumariosActividadesNaoLectivasPresencas"
			Public Shared Data As String = "Data"
			Public Shared Fk_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_SumarioActividadeNaoLectiva As String = "FK_SumarioActividadeNaoLectiva"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
		End Structure
#End Region
	End Class
End Namespace
