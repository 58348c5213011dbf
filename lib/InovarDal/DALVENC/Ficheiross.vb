Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroSS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Ficheiross
		Inherits ActiveRecord(Of Ficheiross)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first so that SetDefaults and later column access find the
		''' column definitions, then applies defaults and marks the instance as new rather than
		''' loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults: True calls
		''' ForceDefaults, and False applies no defaults before MarkNew.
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
		''' Loads an existing row by primary key after the schema and defaults are set up, so values
		''' the load brings back replace the defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column name against a value. The strings in Columns, such as
		''' "PK_Ficheiross", are the names to pass.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' GetTableSchema does its work only once per type, so calling this from every constructor
		''' and from Schema is harmless.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared helpers such as CreateQuery and the
		''' typed column properties work before any instance exists.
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
		''' The order of the Add calls fixes each column's index: Ano is 0, Mes is 1 and
		''' PK_Ficheiross is 2. AnoColumn, MesColumn and Pk_FicheirossColumn read them by position,
		''' so reordering these blocks makes those accessors return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroSS", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarPk_Ficheiross As New TableSchema.TableColumn(schema)
				colvarPk_Ficheiross.ColumnName = "PK_Ficheiross"
				colvarPk_Ficheiross.DataType = DbType.Int32
				colvarPk_Ficheiross.MaxLength = 0
				colvarPk_Ficheiross.AutoIncrement = True
				colvarPk_Ficheiross.IsNullable = False
				colvarPk_Ficheiross.IsPrimaryKey = True
				colvarPk_Ficheiross.IsForeignKey = False
				colvarPk_Ficheiross.IsReadOnly = False
				schema.Columns.Add(colvarPk_Ficheiross)

				' Stores the schema on the base class and registers it with the named provider
				' under the table name, so both lookups resolve to the same object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FicheiroSS", schema)
			End If
		End Sub

		''' <summary>
		''' Each query is built on the lazily created schema and runs through the same provider.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A null Ano reads as 0, so a stored 0 and a missing year look the same here.
				' AnoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes a null. Setting True writes 0 only when the column is null,
				' so an existing 2023 stays 2023.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_Ficheiross")> _
		Public Property Pk_Ficheiross() As Integer
			Get
				' Read as a plain Integer because the key column is non-nullable and
				' auto-incremented.
				Return GetColumnValue(Of Integer)(Columns.Pk_Ficheiross)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Ficheiross, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheirossColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x is present because a Visual Basic Structure needs an instance member. The shared
		''' strings are the database column names; "PK_Ficheiross" differs in case from the property
		''' name.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Pk_Ficheiross As String = "PK_Ficheiross"
		End Structure
#End Region
	End Class
End Namespace
