Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaFaltaNaoIntegrado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaFaltaNaoIntegrado
		Inherits ActiveRecord(Of MatriculaFaltaNaoIntegrado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema is built, default values are applied, and the
		''' instance is marked new so that a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. When passed True, ForceDefaults applies the database defaults
		''' instead. The record is marked new either way.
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
		''' Loads a row by the primary key, which here is PK_MatriculaFalta, not
		''' PK_MatriculaFaltaNaoIntegrado. MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the given value. Names from the Columns
		''' structure match the schema exactly, so lookups such as
		''' Columns.Pk_MatriculaFaltaNaoIntegrado work even though that column is not the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' All four constructors run this first. The IsSchemaInitialized check in GetTableSchema
		''' keeps the schema from being rebuilt after the first call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so CreateQuery and the typed column properties need no
		''' instance.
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
		''' Adds six columns whose order sets the indexes 0 to 5 used by the typed column
		''' properties. Keep that order in step with those properties whenever a column is added or
		''' moved.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaFaltaNaoIntegrado", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' PK_MatriculaFalta is this table's primary key. It is auto-incremented and not
				' nullable, so the database assigns it on insert.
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

				' FK_SumarioSubstituicao, FK_TipoFalta and FK_Matricula are nullable integers
				' declared without IsForeignKey, so the schema records no relationship for them.
				Dim colvarFk_SumarioSubstituicao As New TableSchema.TableColumn(schema)
				colvarFk_SumarioSubstituicao.ColumnName = "FK_SumarioSubstituicao"
				colvarFk_SumarioSubstituicao.DataType = DbType.Int32
				colvarFk_SumarioSubstituicao.MaxLength = 0
				colvarFk_SumarioSubstituicao.AutoIncrement = False
				colvarFk_SumarioSubstituicao.IsNullable = True
				colvarFk_SumarioSubstituicao.IsPrimaryKey = False
				colvarFk_SumarioSubstituicao.IsForeignKey = False
				colvarFk_SumarioSubstituicao.IsReadOnly = False
				schema.Columns.Add(colvarFk_SumarioSubstituicao)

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

				' Despite its name, this column is an ordinary nullable integer. It is neither the
				' primary key nor auto-incremented, so its value must be set explicitly if one is
				' wanted.
				Dim colvarPk_MatriculaFaltaNaoIntegrado As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaFaltaNaoIntegrado.ColumnName = "PK_MatriculaFaltaNaoIntegrado"
				colvarPk_MatriculaFaltaNaoIntegrado.DataType = DbType.Int32
				colvarPk_MatriculaFaltaNaoIntegrado.MaxLength = 0
				colvarPk_MatriculaFaltaNaoIntegrado.AutoIncrement = False
				colvarPk_MatriculaFaltaNaoIntegrado.IsNullable = True
				colvarPk_MatriculaFaltaNaoIntegrado.IsPrimaryKey = False
				colvarPk_MatriculaFaltaNaoIntegrado.IsForeignKey = False
				colvarPk_MatriculaFaltaNaoIntegrado.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaFaltaNaoIntegrado)

				' BaseSchema is assigned before the provider registration, so the Schema property
				' already returns this table by the time AddSchema runs.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaFaltaNaoIntegrado", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Schema is read first, so the table is built on demand if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaFalta")> _
		Public Property Pk_MatriculaFalta() As Integer
			Get
				' The key is read as a plain Integer because the column cannot be null.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFalta, value)
			End Set
		End Property

		<XmlAttribute("Fk_SumarioSubstituicao")> _
		Public Property Fk_SumarioSubstituicao() As Integer
			Get
				' A null column reads as 0. Fk_SumarioSubstituicaoHasValue tells a stored zero
				' from an empty column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioSubstituicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumarioSubstituicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SumarioSubstituicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioSubstituicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False nulls the column. Setting True writes 0 only when the column is
				' empty and otherwise keeps the stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumarioSubstituicao)
				If Not value Then
					SetColumnValue(Columns.Fk_SumarioSubstituicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumarioSubstituicao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data value reads as 1 January 1900. DataHasValue separates that
				' placeholder from a stored date.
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
		''' This property is left out of XML output, so serialisation sees only Data and writes the
		''' 1900 placeholder for a null date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True fills in the 1900 placeholder only when
				' no date is present.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' Uses the same null-to-0 rule as the other integer columns. Fk_TipoFaltaHasValue
				' reports whether 0 is real.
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

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' Null reads as 0. Check Fk_MatriculaHasValue before treating 0 as a real
				' reference.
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

		<XmlAttribute("Pk_MatriculaFaltaNaoIntegrado")> _
		Public Property Pk_MatriculaFaltaNaoIntegrado() As Integer
			Get
				' This column can be null, unlike the real key, so its getter maps null to 0 like
				' any other integer column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MatriculaFaltaNaoIntegrado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFaltaNaoIntegrado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_MatriculaFaltaNaoIntegradoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MatriculaFaltaNaoIntegrado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False nulls the column. Setting True stores 0 only if it is empty, so an
				' existing value survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MatriculaFaltaNaoIntegrado)
				If Not value Then
					SetColumnValue(Columns.Pk_MatriculaFaltaNaoIntegrado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_MatriculaFaltaNaoIntegrado, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 depends on PK_MatriculaFalta being added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumarioSubstituicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the last of the six columns added, so this property reads the column added
		''' last.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaFaltaNaoIntegradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used by every property and by LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This instance field exists because a Visual Basic structure must declare at least
			''' one.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are shared, writable strings, so reassigning one redirects every property that
			''' uses it.
			''' </summary>
			Public Shared Pk_MatriculaFalta As String = "PK_MatriculaFalta"
			Public Shared Fk_SumarioSubstituicao As String = "FK_SumarioSubstituicao"
			Public Shared Data As String = "Data"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Pk_MatriculaFaltaNaoIntegrado As String = "PK_MatriculaFaltaNaoIntegrado"
		End Structure
#End Region
	End Class
End Namespace
