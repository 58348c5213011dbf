Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_Modulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Modulo
		Inherits ActiveRecord(Of Modulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved module record. The schema is built first, then SetDefaults applies
		''' defaults, and MarkNew makes the instance count as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, so passing
		''' False leaves every column without defaults. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by the parameterless and loading constructors, so they all apply defaults in the
		''' same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied before LoadByKey reads the row whose PK_Modulo matches keyID. The
		''' instance is not marked new on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record by the column named in columnName. Values from Columns, such as
		''' Columns.CodigoDesignativo, keep the name consistent with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor so the schema exists before any column is
		''' touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy entry point that lets shared members reach the schema without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Runs the build only while IsSchemaInitialized is False. The six columns are added in
			' the order PK_Modulo, CargaHoraria, CodigoDesignativo, Designacao, FK_Disciplina,
			' FK_Nivel. The typed column accessors map positions 0 to 5 to that order.
			If Not IsSchemaInitialized Then
				' Table and provider are fixed here. The AddSchema call at the end of this method
				' repeats both the provider name and the table name.
				Dim schema As New TableSchema.Table("E_Modulo", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Modulo As New TableSchema.TableColumn(schema)
				colvarPk_Modulo.ColumnName = "PK_Modulo"
				colvarPk_Modulo.DataType = DbType.Int32
				colvarPk_Modulo.MaxLength = 0
				' Auto-increment, non-nullable key, so new rows receive their PK_Modulo from the
				' database.
				colvarPk_Modulo.AutoIncrement = True
				colvarPk_Modulo.IsNullable = False
				colvarPk_Modulo.IsPrimaryKey = True
				colvarPk_Modulo.IsForeignKey = False
				colvarPk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Modulo)

				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				' CargaHoraria is the only floating-point column here, stored as a nullable
				' Double.
				colvarCargaHoraria.DataType = DbType.Double
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				' Both string columns are nullable, and MaxLength is left at 0 like the numeric
				' columns.
				Dim colvarCodigoDesignativo As New TableSchema.TableColumn(schema)
				colvarCodigoDesignativo.ColumnName = "CodigoDesignativo"
				colvarCodigoDesignativo.DataType = DbType.String
				colvarCodigoDesignativo.MaxLength = 0
				colvarCodigoDesignativo.AutoIncrement = False
				colvarCodigoDesignativo.IsNullable = True
				colvarCodigoDesignativo.IsPrimaryKey = False
				colvarCodigoDesignativo.IsForeignKey = False
				colvarCodigoDesignativo.IsReadOnly = False
				schema.Columns.Add(colvarCodigoDesignativo)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' FK_Disciplina and FK_Nivel are the two columns flagged as foreign keys,
				' referring to C_Disciplina and E_Nivel.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Nivel As New TableSchema.TableColumn(schema)
				colvarFk_Nivel.ColumnName = "FK_Nivel"
				colvarFk_Nivel.DataType = DbType.Int32
				colvarFk_Nivel.MaxLength = 0
				colvarFk_Nivel.AutoIncrement = False
				colvarFk_Nivel.IsNullable = True
				colvarFk_Nivel.IsPrimaryKey = False
				colvarFk_Nivel.IsForeignKey = True
				colvarFk_Nivel.IsReadOnly = False
				colvarFk_Nivel.ForeignKeyTableName = "E_Nivel"
				schema.Columns.Add(colvarFk_Nivel)

				' BaseSchema now holds the built table, which stops the Schema property from
				' rebuilding it. The provider receives the same schema under "E_Modulo".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("E_Modulo", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the first query also triggers schema construction.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Modulo")> _
		Public Property Pk_Modulo() As Integer
			Get
				' The key column is not nullable and is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Modulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Modulo, value)
			End Set
		End Property

		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Double
			Get
				' A null CargaHoraria reads as 0, so an empty value and a stored 0.0 cannot be
				' told apart here. CargaHorariaHasValue makes the distinction.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Assigning False stores null. Assigning True stores 0 only when
		''' the column is currently null, so a value such as 2.5 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoDesignativo")> _
		Public Property CodigoDesignativo() As String
			Get
				' Unlike the numeric properties, the string accessors apply no null substitution
				' and pass through whatever GetColumnValue returns.
				Return GetColumnValue(Of String)(Columns.CodigoDesignativo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoDesignativo, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0. Check Fk_DisciplinaHasValue to see whether a
				' reference is set at all.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				' True when FK_Disciplina holds any value, including 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True only fills in 0 when the
				' column is null, and otherwise leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Nivel")> _
		Public Property Fk_Nivel() As Integer
			Get
				' Follows the same null-to-0 rule as the other nullable integers. Fk_NivelHasValue
				' reports whether a value is present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nivel, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True on a null column writes 0, and True on a set column
				' leaves it as is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If Not value Then
					SetColumnValue(Columns.Fk_Nivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nivel, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads by position, so index 0 holds only while PK_Modulo is the first column added.
		''' Indices 1 to 5 depend on the rest of the Add order in the same way.
		''' </summary>
		Public Shared ReadOnly Property Pk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoDesignativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names feed every property getter and setter, and each one must match a ColumnName
		''' set in GetTableSchema. The field x exists because a Visual Basic structure needs an
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Modulo As String = "PK_Modulo"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared CodigoDesignativo As String = "CodigoDesignativo"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Nivel As String = "FK_Nivel"
		End Structure
#End Region
	End Class
End Namespace
