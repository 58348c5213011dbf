Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Agrupamentos_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Agrupamentos_Misi
		Inherits ActiveRecord(Of Agrupamentos_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the Agrupamentos_MISI table, reached through the SubSonicProviderMISI data
		''' provider, onto a SubSonic active record with an auto-numbered key, three nullable text
		''' columns and a nullable integer column. Every constructor calls SetSQLProps first, so the
		''' shared schema exists before defaults are applied or a row is loaded by key or by column
		''' and value. Getters and setters go through GetColumnValue and SetColumnValue with the
		''' names in the Columns structure. The nullable integer is exposed as a plain Integer plus
		''' a companion HasValue flag, and the typed column accessors rely on the column order set
		''' in GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing True calls ForceDefaults; passing False applies no defaults, since SetDefaults
		''' is skipped on this path. MarkNew then flags the object as a new row in both cases.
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
		''' SetSQLProps runs before LoadByKey so that the schema, including the PK_Agrupamentos_Misi
		''' key column, is in place when the row is read.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched against stored column names, so pass a value from Columns, such as
		''' Columns.Cod_Agrupamento, rather than a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is still Nothing, so CreateQuery and the
		''' typed column accessors work before any instance is created.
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
		''' Builds only while IsSchemaInitialized is false, so the schema is made once per type and
		''' then reused. Columns are added in the order key, Cod_Agrupamento, Concelho,
		''' Nome_Agrupamento, PK_AgrupamentoMISI, which the typed column accessors read as positions
		''' 0 to 4. The table name passed here and the one passed to AddSchema are the same.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Agrupamentos_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Agrupamentos_Misi As New TableSchema.TableColumn(schema)
				colvarPk_Agrupamentos_Misi.ColumnName = "PK_Agrupamentos_Misi"
				colvarPk_Agrupamentos_Misi.DataType = DbType.Int32
				colvarPk_Agrupamentos_Misi.MaxLength = 0
				colvarPk_Agrupamentos_Misi.AutoIncrement = True
				colvarPk_Agrupamentos_Misi.IsNullable = False
				colvarPk_Agrupamentos_Misi.IsPrimaryKey = True
				colvarPk_Agrupamentos_Misi.IsForeignKey = False
				colvarPk_Agrupamentos_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_Agrupamentos_Misi)

				Dim colvarCod_Agrupamento As New TableSchema.TableColumn(schema)
				colvarCod_Agrupamento.ColumnName = "Cod_Agrupamento"
				colvarCod_Agrupamento.DataType = DbType.String
				colvarCod_Agrupamento.MaxLength = 0
				colvarCod_Agrupamento.AutoIncrement = False
				colvarCod_Agrupamento.IsNullable = True
				colvarCod_Agrupamento.IsPrimaryKey = False
				colvarCod_Agrupamento.IsForeignKey = False
				colvarCod_Agrupamento.IsReadOnly = False
				schema.Columns.Add(colvarCod_Agrupamento)

				Dim colvarConcelho As New TableSchema.TableColumn(schema)
				colvarConcelho.ColumnName = "Concelho"
				colvarConcelho.DataType = DbType.String
				colvarConcelho.MaxLength = 0
				colvarConcelho.AutoIncrement = False
				colvarConcelho.IsNullable = True
				colvarConcelho.IsPrimaryKey = False
				colvarConcelho.IsForeignKey = False
				colvarConcelho.IsReadOnly = False
				schema.Columns.Add(colvarConcelho)

				Dim colvarNome_Agrupamento As New TableSchema.TableColumn(schema)
				colvarNome_Agrupamento.ColumnName = "Nome_Agrupamento"
				colvarNome_Agrupamento.DataType = DbType.String
				colvarNome_Agrupamento.MaxLength = 0
				colvarNome_Agrupamento.AutoIncrement = False
				colvarNome_Agrupamento.IsNullable = True
				colvarNome_Agrupamento.IsPrimaryKey = False
				colvarNome_Agrupamento.IsForeignKey = False
				colvarNome_Agrupamento.IsReadOnly = False
				schema.Columns.Add(colvarNome_Agrupamento)

				' Unlike the table key, this integer is nullable and not auto-numbered, and it is
				' not flagged as a foreign key.
				Dim colvarPk_AgrupamentoMISI As New TableSchema.TableColumn(schema)
				colvarPk_AgrupamentoMISI.ColumnName = "PK_AgrupamentoMISI"
				colvarPk_AgrupamentoMISI.DataType = DbType.Int32
				colvarPk_AgrupamentoMISI.MaxLength = 0
				colvarPk_AgrupamentoMISI.AutoIncrement = False
				colvarPk_AgrupamentoMISI.IsNullable = True
				colvarPk_AgrupamentoMISI.IsPrimaryKey = False
				colvarPk_AgrupamentoMISI.IsForeignKey = False
				colvarPk_AgrupamentoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_AgrupamentoMISI)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Agrupamentos_MISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Agrupamentos_Misi")> _
		Public Property Pk_Agrupamentos_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Agrupamentos_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Agrupamentos_Misi, value)
			End Set
		End Property

		<XmlAttribute("Cod_Agrupamento")> _
		Public Property Cod_Agrupamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cod_Agrupamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cod_Agrupamento, value)
			End Set
		End Property

		<XmlAttribute("Concelho")> _
		Public Property Concelho() As String
			Get
				Return GetColumnValue(Of String)(Columns.Concelho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Concelho, value)
			End Set
		End Property

		<XmlAttribute("Nome_Agrupamento")> _
		Public Property Nome_Agrupamento() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome_Agrupamento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome_Agrupamento, value)
			End Set
		End Property

		<XmlAttribute("Pk_AgrupamentoMISI")> _
		Public Property Pk_AgrupamentoMISI() As Integer
			Get
				' A null value reads as 0, so a stored 0 and a missing value cannot be told apart
				' through this property; check Pk_AgrupamentoMISIHasValue when the difference
				' matters. Setting 0 stores 0, not null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AgrupamentoMISI)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AgrupamentoMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_AgrupamentoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AgrupamentoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing to the column; True writes 0 only if the column is null and
				' otherwise keeps its value. Example: the column holds 7 and the flag is set to
				' True, so it still holds 7; when the flag is then set to False, the getter above
				' returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AgrupamentoMISI)
				If Not value Then
					SetColumnValue(Columns.Pk_AgrupamentoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_AgrupamentoMISI, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_Agrupamentos_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_AgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ConcelhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Nome_AgrupamentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_AgrupamentoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must match the ColumnName given in GetTableSchema, including the PK_
		''' capitals that the property names spell Pk_. Dim x only gives the structure the instance
		''' member Visual Basic requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Agrupamentos_Misi As String = "PK_Agrupamentos_Misi"
			Public Shared Cod_Agrupamento As String = "Cod_Agrupamento"
			Public Shared Concelho As String = "Concelho"
			Public Shared Nome_Agrupamento As String = "Nome_Agrupamento"
			Public Shared Pk_AgrupamentoMISI As String = "PK_AgrupamentoMISI"
		End Structure
#End Region
	End Class
End Namespace
