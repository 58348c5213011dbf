Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DatasBloqueamentoPropostasAvaliacaoIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DatasBloqueamentoPropostasAvaliacaoIntercalar
		Inherits ActiveRecord(Of DatasBloqueamentoPropostasAvaliacaoIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema must exist before SetDefaults and MarkNew run,
		''' because both work on the column list it registers. Defaults are applied first, then the
		''' record is flagged new, so a later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults are applied at all, unlike the parameterless
		''' constructor. With True, ForceDefaults is called instead of SetDefaults. In both cases
		''' the record is marked new.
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
		''' Defaults are applied before LoadByKey, so any column the load leaves untouched keeps its
		''' default. Unlike the two constructors above, MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Runs in the same order as the key constructor, but the load is driven by a column name
		''' and value. Passing one of the Columns strings keeps the name in line with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this. GetTableSchema only builds the table when
		''' IsSchemaInitialized is false.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema lazily on first access. This lets shared callers such as
				' CreateQuery and the Typed Columns properties work before any instance has been
				' constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderEnsinoBasico, and the
				' same name is used below to register it. Changing one name without the other
				' leaves the table apart from its registered schema.
				Dim schema As New TableSchema.Table("M_DatasBloqueamentoPropostasAvaliacaoIntercalar", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and that order is the index used by the
				' Typed Columns properties: this key is 0, FK_Turma is 1, and the three dates are
				' 2, 3 and 4.
				Dim colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.ColumnName = "PK_DatasBloqueamentoPropostasAvaliacaoIntercalar"
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.DataType = DbType.Int32
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.MaxLength = 0
				' AutoIncrement marks the key as generated by the database on insert.
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.AutoIncrement = True
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.IsNullable = False
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.IsPrimaryKey = True
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.IsForeignKey = False
				colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_DatasBloqueamentoPropostasAvaliacaoIntercalar)

				' Declared nullable and not flagged as a foreign key, so the schema records no
				' relation for this column.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' The three period dates are built identically as nullable DateTime columns; only
				' their names and positions differ.
				Dim colvarData1Periodo As New TableSchema.TableColumn(schema)
				colvarData1Periodo.ColumnName = "Data1Periodo"
				colvarData1Periodo.DataType = DbType.DateTime
				colvarData1Periodo.MaxLength = 0
				colvarData1Periodo.AutoIncrement = False
				colvarData1Periodo.IsNullable = True
				colvarData1Periodo.IsPrimaryKey = False
				colvarData1Periodo.IsForeignKey = False
				colvarData1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarData1Periodo)

				Dim colvarData2Periodo As New TableSchema.TableColumn(schema)
				colvarData2Periodo.ColumnName = "Data2Periodo"
				colvarData2Periodo.DataType = DbType.DateTime
				colvarData2Periodo.MaxLength = 0
				colvarData2Periodo.AutoIncrement = False
				colvarData2Periodo.IsNullable = True
				colvarData2Periodo.IsPrimaryKey = False
				colvarData2Periodo.IsForeignKey = False
				colvarData2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarData2Periodo)

				Dim colvarData3Periodo As New TableSchema.TableColumn(schema)
				colvarData3Periodo.ColumnName = "Data3Periodo"
				colvarData3Periodo.DataType = DbType.DateTime
				colvarData3Periodo.MaxLength = 0
				colvarData3Periodo.AutoIncrement = False
				colvarData3Periodo.IsNullable = True
				colvarData3Periodo.IsPrimaryKey = False
				colvarData3Periodo.IsForeignKey = False
				colvarData3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarData3Periodo)

				' BaseSchema is set only after all five columns are added. The same object is then
				' registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DatasBloqueamentoPropostasAvaliacaoIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over this table. The table is built first through the Schema property if
		''' it does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DatasBloqueamentoPropostasAvaliacaoIntercalar")> _
		Public Property Pk_DatasBloqueamentoPropostasAvaliacaoIntercalar() As Integer
			Get
				' Read as a plain Integer because the schema declares the key non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DatasBloqueamentoPropostasAvaliacaoIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DatasBloqueamentoPropostasAvaliacaoIntercalar, value)
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A null FK_Turma reads as 0, so a stored 0 and a null look the same here. Use
				' Fk_TurmaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing any value, 0 included, stores that value. Clearing the column to null
				' goes only through Fk_TurmaHasValue.
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a null column serializes through Fk_Turma as 0
		''' and reads back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				' False clears the column to null. True writes the placeholder 0 only when the
				' column is null, so an existing 12 stays 12. For example, starting from null and
				' setting True stores 0, after which Fk_Turma returns 0 and this flag returns
				' true.
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Data1Periodo")> _
		Public Property Data1Periodo() As DateTime
			Get
				' A null date reads as 1 January 1900, the same placeholder the HasValue setter
				' writes. That date therefore cannot be told from null without
				' Data1PeriodoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data1Periodo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data1Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data1Periodo)
				' Setting False nulls the column. Setting True on a null column stores 1900-01-01
				' and leaves any real date untouched.
				If Not value Then
					SetColumnValue(Columns.Data1Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data1Periodo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Data2Periodo")> _
		Public Property Data2Periodo() As DateTime
			Get
				' Applies the same null-to-1900 mapping as Data1Periodo, here for the second
				' period date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data2Periodo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data2Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data2PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data2Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data2Periodo)
				If Not value Then
					SetColumnValue(Columns.Data2Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data2Periodo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Data3Periodo")> _
		Public Property Data3Periodo() As DateTime
			Get
				' Applies the same null-to-1900 mapping for the third period date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data3Periodo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data3Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Data3PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data3Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data3Periodo)
				If Not value Then
					SetColumnValue(Columns.Data3Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data3Periodo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DatasBloqueamentoPropostasAvaliacaoIntercalarColumn() As TableSchema.TableColumn
			Get
				' Looked up by position, so this relies on the key being the first column added in
				' GetTableSchema. Reordering those Add calls changes what every Typed Columns
				' property returns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Data1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Data2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Data3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names as shared strings. The properties above pass these strings to
		''' GetColumnValue and SetColumnValue, so each value must match a ColumnName set in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and the
			''' shared fields below do not count toward that.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The string keeps the uppercase PK_ of the database column while the field name uses
			''' Pk_. Only the string has to match the schema.
			''' </summary>
			Public Shared Pk_DatasBloqueamentoPropostasAvaliacaoIntercalar As String = "PK_DatasBloqueamentoPropostasAvaliacaoIntercalar"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Data1Periodo As String = "Data1Periodo"
			Public Shared Data2Periodo As String = "Data2Periodo"
			Public Shared Data3Periodo As String = "Data3Periodo"
		End Structure
#End Region
	End Class
End Namespace
