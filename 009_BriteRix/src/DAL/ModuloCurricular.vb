Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ModuloCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ModuloCurricular
		Inherits ActiveRecord(Of ModuloCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The shared schema is built or reused first, because the
		''' defaults and MarkNew depend on the column list. MarkNew flags the record as new, so a
		''' later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, SetDefaults is not called, so the record starts with
		''' no defaults. When it is True, ForceDefaults applies the defaults held in the schema.
		''' Either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Every constructor except the Boolean one sets defaults through this one step before it
		''' marks or loads the record.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ModuloCurricular equals keyID. The defaults are set before the
		''' load runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. The column name should be one of the strings in Columns,
		''' for example Columns.Codigo with a module code.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. After the first call, the IsSchemaInitialized check
		''' in GetTableSchema makes it do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared entry point for CreateQuery and the typed column properties. It builds the schema
		''' on first use, even when no instance has been created yet.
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
		''' Builds the description of dbo.C_ModuloCurricular once and keeps it in the shared
		''' BaseSchema. It also registers the schema with the "SubSonicProvider" provider under the
		''' table name. The order of the Columns.Add calls fixes the indexes that the typed column
		''' properties read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ModuloCurricular", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key: with AutoIncrement set, the database assigns the value on
				' insert.
				Dim colvarPk_ModuloCurricular As New TableSchema.TableColumn(schema)
				colvarPk_ModuloCurricular.ColumnName = "PK_ModuloCurricular"
				colvarPk_ModuloCurricular.DataType = DbType.Int32
				colvarPk_ModuloCurricular.MaxLength = 0
				colvarPk_ModuloCurricular.AutoIncrement = True
				colvarPk_ModuloCurricular.IsNullable = False
				colvarPk_ModuloCurricular.IsPrimaryKey = True
				colvarPk_ModuloCurricular.IsForeignKey = False
				colvarPk_ModuloCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_ModuloCurricular)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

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

				' Numero and CodigoInterno are nullable Int32 columns, which is why each one has a
				' HasValue property alongside it.
				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarCodigoInterno As New TableSchema.TableColumn(schema)
				colvarCodigoInterno.ColumnName = "CodigoInterno"
				colvarCodigoInterno.DataType = DbType.Int32
				colvarCodigoInterno.MaxLength = 0
				colvarCodigoInterno.AutoIncrement = False
				colvarCodigoInterno.IsNullable = True
				colvarCodigoInterno.IsPrimaryKey = False
				colvarCodigoInterno.IsForeignKey = False
				colvarCodigoInterno.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInterno)

				' BaseSchema is assigned only after all five columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_ModuloCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to the shared schema of this table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name follows the property's "Pk_" spelling, not the column's "PK_".
		''' </summary>
		<XmlAttribute("Pk_ModuloCurricular")> _
		Public Property Pk_ModuloCurricular() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ModuloCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ModuloCurricular, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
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

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' A database NULL is returned as 0, so a stored 0 and NULL look the same here.
				' NumeroHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores a number. Only setting NumeroHasValue to False writes
				' NULL.
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML because its value is derived from Numero.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' There are three cases. False clears the column to NULL. True on a NULL column
				' stores 0. True on a column that already has a value leaves it alone, so 7 stays
				' 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoInterno")> _
		Public Property CodigoInterno() As Integer
			Get
				' Follows the same NULL-to-0 rule as Numero. Use CodigoInternoHasValue to tell
				' NULL from 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoInternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as NumeroHasValue: False writes NULL, True on NULL writes 0,
				' and True with a value keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If Not value Then
					SetColumnValue(Columns.CodigoInterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInterno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position. Index 0 is the key only because it is the first column
		''' added in GetTableSchema, so reordering the Add calls shifts every one of these
		''' properties.
		''' </summary>
		Public Shared ReadOnly Property Pk_ModuloCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoColumn() As TableSchema.TableColumn
			Get
				' Index 4 is CodigoInterno, the last column added in GetTableSchema.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings that the property accessors pass to GetColumnValue and
		''' SetColumnValue. Each must match a ColumnName set in GetTableSchema exactly, for example
		''' "PK_ModuloCurricular" with an upper-case PK. The fields are Shared and not ReadOnly, so
		''' assigning one changes it for every record.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ModuloCurricular As String = "PK_ModuloCurricular"
			Public Shared Codigo As String = "Codigo"
			Public Shared Designacao As String = "Designacao"
			Public Shared Numero As String = "Numero"
			Public Shared CodigoInterno As String = "CodigoInterno"
		End Structure
#End Region
	End Class
End Namespace
