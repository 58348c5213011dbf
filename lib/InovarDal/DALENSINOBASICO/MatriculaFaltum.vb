Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaFaltum
		Inherits ActiveRecord(Of MatriculaFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is built first, then SetDefaults fills
		''' initial values, and MarkNew flags the instance as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. ForceDefaults runs only when useDatabaseDefaults is True,
		''' before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper around the base SetDefaults, shared by the parameterless constructor and both
		''' loading constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads a row by PK_MatriculaFalta once the schema and defaults are in place. This
		''' constructor does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string such as Columns.Fk_LinhaMatricula, whose value is
		''' "FK_LinhaMatricula" rather than the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Forwards to GetTableSchema, whose initialization guard turns calls after the first into
		''' no-ops.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is empty, so shared members such as
		''' CreateQuery work before any instance exists.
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
		''' Defines ten columns in a fixed order, stores them in BaseSchema and registers them with
		''' the provider under M_MatriculaFalta. The Add order fixes the indexes returned by the
		''' typed-column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaFalta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, non-null key. The other nine columns are nullable, and none is
				' flagged as a foreign key.
				Dim colvarPk_MatriculaFalta As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaFalta.ColumnName = "PK_MatriculaFalta"
				colvarPk_MatriculaFalta.DataType = DbType.Int32
				colvarPk_MatriculaFalta.MaxLength = 0
				colvarPk_MatriculaFalta.AutoIncrement = True
				colvarPk_MatriculaFalta.IsNullable = False
				colvarPk_MatriculaFalta.IsPrimaryKey = True
				colvarPk_MatriculaFalta.IsForeignKey = False
				colvarPk_MatriculaFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaFalta)

				' DataFalta is the second column here but the ninth in MatriculaFaltasApagada, so
				' column indexes cannot be shared between the two classes.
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

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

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

				Dim colvarFk_MotivoJustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_MotivoJustificacaoFalta.ColumnName = "FK_MotivoJustificacaoFalta"
				colvarFk_MotivoJustificacaoFalta.DataType = DbType.Int32
				colvarFk_MotivoJustificacaoFalta.MaxLength = 0
				colvarFk_MotivoJustificacaoFalta.AutoIncrement = False
				colvarFk_MotivoJustificacaoFalta.IsNullable = True
				colvarFk_MotivoJustificacaoFalta.IsPrimaryKey = False
				colvarFk_MotivoJustificacaoFalta.IsForeignKey = False
				colvarFk_MotivoJustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoJustificacaoFalta)

				' The database name is FK_TipoFalta in this table, while MatriculaFaltasApagada
				' uses Fk_TipoFalta.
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

				' The string columns in this table declare MaxLength 0, whereas
				' MatriculaFaltasApagada gives HoraInicio a length of 10.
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

				' ModifiedOn is the last column added, which makes it index 9.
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

				' Assigning BaseSchema lets the Schema property return the stored definition
				' without rebuilding it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaFalta", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over Schema, usable without an instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer because the column is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_MatriculaFalta")> _
		Public Property Pk_MatriculaFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFalta, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 1900-01-01. XML serialization uses this getter and ignores
		''' DataFaltaHasValue, so a null is written as that date.
		''' </summary>
		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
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
		''' Works both ways. False nulls the column. True on a null column stores 1900-01-01, so
		''' DataFalta then reads 1900-01-01 and this flag reads True. True on a column that already
		''' holds a date leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. The setter always stores the given value.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Same two-way rule, using 0 as the filler value. Every HasValue setter in this class
		''' behaves this way, unlike most of the one-sided setters in MatriculaFaltasApagada.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Check Fk_MatrizModuloVocacionalHasValue to tell null apart
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_MatrizModuloVocacional")> _
		Public Property Fk_MatrizModuloVocacional() As Integer
			Get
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

		''' <summary>
		''' False nulls the column; True stores 0 only when the column is null.
		''' </summary>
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

		''' <summary>
		''' A null column reads as 0, as with the other integer references.
		''' </summary>
		<XmlAttribute("Fk_MotivoJustificacaoFalta")> _
		Public Property Fk_MotivoJustificacaoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same two-way rule: True on a null column stores 0, and False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoJustificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Columns.Fk_TipoFalta holds "FK_TipoFalta", which matches this
		''' table's schema.
		''' </summary>
		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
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

		''' <summary>
		''' False nulls the column; True fills a null column with 0 and leaves an existing value
		''' alone.
		''' </summary>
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
		''' No HasValue companion. Assigning Nothing clears the column through the same
		''' SetColumnValue call the flags use.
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
		''' String column handled like HoraInicio, with no format checks in this class.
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
		''' Only changes when assigned. Nothing in this class fills it automatically on save.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 1900-01-01, so check ModifiedOnHasValue before relying on the
		''' date.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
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

		''' <summary>
		''' Assigning True to a null column stores 1900-01-01, after which the column holds that
		''' real value and the flag reads True. Assigning False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based accessor. Index 0 must stay aligned with the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MotivoJustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is FK_TipoFalta, the sixth Add.
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns, so it is the highest valid index.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each constant must match a ColumnName exactly, including the upper-case PK_ and FK_
		''' prefixes on the key, LinhaMatricula, MatrizModuloVocacional, MotivoJustificacaoFalta and
		''' TipoFalta.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This field exists only because a Visual Basic Structure needs at least one instance
			''' member to compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaFalta As String = "PK_MatriculaFalta"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Fk_MatrizModuloVocacional As String = "FK_MatrizModuloVocacional"
			Public Shared Fk_MotivoJustificacaoFalta As String = "FK_MotivoJustificacaoFalta"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
