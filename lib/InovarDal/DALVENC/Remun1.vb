Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the Remun1 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Remun1
		Inherits ActiveRecord(Of Remun1)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record flagged as new after building the shared schema and applying
		''' SetDefaults. A save then inserts the row, and the database assigns PK_Remun1.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False no defaults are applied at all. With True only ForceDefaults runs, and
		''' SetDefaults never does.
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
		''' Looks up a row by PK_Remun1, the single primary key column, and leaves the record
		''' unmarked as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Any registered column name works here, for example Columns.IDFuncionario paired with an
		''' Integer, loading the matching row.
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
		''' Builds the schema on demand, so the static members can be used without creating a record
		''' first.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This table name must match the name passed to AddSchema at the end of this
				' block.
				Dim schema As New TableSchema.Table("Remun1", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' IDVencimento and IDFuncionario are declared with IsForeignKey False, so this
				' schema records no relation to other tables. They are ordinary nullable integers.
				Dim colvarIDVencimento As New TableSchema.TableColumn(schema)
				colvarIDVencimento.ColumnName = "IDVencimento"
				colvarIDVencimento.DataType = DbType.Int32
				colvarIDVencimento.MaxLength = 0
				colvarIDVencimento.AutoIncrement = False
				colvarIDVencimento.IsNullable = True
				colvarIDVencimento.IsPrimaryKey = False
				colvarIDVencimento.IsForeignKey = False
				colvarIDVencimento.IsReadOnly = False
				schema.Columns.Add(colvarIDVencimento)

				' Dias is the one Double column. Fractional values such as 1.5 are kept as stored.
				Dim colvarDias As New TableSchema.TableColumn(schema)
				colvarDias.ColumnName = "Dias"
				colvarDias.DataType = DbType.Double
				colvarDias.MaxLength = 0
				colvarDias.AutoIncrement = False
				colvarDias.IsNullable = True
				colvarDias.IsPrimaryKey = False
				colvarDias.IsForeignKey = False
				colvarDias.IsReadOnly = False
				schema.Columns.Add(colvarDias)

				Dim colvarIDFuncionario As New TableSchema.TableColumn(schema)
				colvarIDFuncionario.ColumnName = "IDFuncionario"
				colvarIDFuncionario.DataType = DbType.Int32
				colvarIDFuncionario.MaxLength = 0
				colvarIDFuncionario.AutoIncrement = False
				colvarIDFuncionario.IsNullable = True
				colvarIDFuncionario.IsPrimaryKey = False
				colvarIDFuncionario.IsForeignKey = False
				colvarIDFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarIDFuncionario)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' The primary key is added last, so Pk_Remun1Column reads index 4 rather than 0.
				' It is autoincrementing and non-nullable.
				Dim colvarPk_Remun1 As New TableSchema.TableColumn(schema)
				colvarPk_Remun1.ColumnName = "PK_Remun1"
				colvarPk_Remun1.DataType = DbType.Int32
				colvarPk_Remun1.MaxLength = 0
				colvarPk_Remun1.AutoIncrement = True
				colvarPk_Remun1.IsNullable = False
				colvarPk_Remun1.IsPrimaryKey = True
				colvarPk_Remun1.IsForeignKey = False
				colvarPk_Remun1.IsReadOnly = False
				schema.Columns.Add(colvarPk_Remun1)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("Remun1", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL IDVencimento reads as 0. IDVencimentoHasValue tells that apart from a stored 0.
		''' </summary>
		<XmlAttribute("IDVencimento")> _
		Public Property IDVencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDVencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				' False clears the column to NULL, and True writes 0 only when it was NULL. For
				' example, an IDVencimento of 12 stays 12 when this is set to True.
				If Not value Then
					SetColumnValue(Columns.IDVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDVencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dias")> _
		Public Property Dias() As Double
			Get
				' NULL reads as 0 here, so a record with no Dias and one with zero Dias look the
				' same through this property.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Dias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dias)
				' The same rule applies to Dias. Setting True over a NULL stores 0, after which
				' Dias reads 0 and DiasHasValue reads True.
				If Not value Then
					SetColumnValue(Columns.Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDFuncionario")> _
		Public Property IDFuncionario() As Integer
			Get
				' As with IDVencimento, a missing IDFuncionario reads as 0, and only
				' IDFuncionarioHasValue shows whether a value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDFuncionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If Not value Then
					SetColumnValue(Columns.IDFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Tipo is an Integer in this table, unlike the string Tipo column of
		''' RelatorioExportacaoFicheiro. NULL reads as 0.
		''' </summary>
		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				' False stores NULL, while True only fills 0 into a NULL Tipo and leaves any
				' existing number untouched.
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key column is non-nullable, so this property reads a plain Integer with no HasValue
		''' companion. The XML attribute uses the spelling Pk_.
		''' </summary>
		<XmlAttribute("Pk_Remun1")> _
		Public Property Pk_Remun1() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Remun1)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Remun1, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The positions follow the Add order in GetTableSchema: IDVencimento 0, Dias 1,
		''' IDFuncionario 2, Tipo 3, PK_Remun1 4.
		''' </summary>
		Public Shared ReadOnly Property IDVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IDFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_Remun1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, which is the only role
			''' of this field.
			''' </summary>
			Dim x As Integer
			Public Shared IDVencimento As String = "IDVencimento"
			Public Shared Dias As String = "Dias"
			Public Shared IDFuncionario As String = "IDFuncionario"
			Public Shared Tipo As String = "Tipo"
			''' <summary>
			''' This holds the database spelling PK_Remun1, which must match the ColumnName in
			''' GetTableSchema even though the property is named Pk_Remun1.
			''' </summary>
			Public Shared Pk_Remun1 As String = "PK_Remun1"
		End Structure
#End Region
	End Class
End Namespace
