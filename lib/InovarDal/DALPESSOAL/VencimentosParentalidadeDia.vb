Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosParentalidadeDias table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosParentalidadeDia
		Inherits ActiveRecord(Of VencimentosParentalidadeDia)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up the schema, then applies SetDefaults to the two nullable columns and the key,
		''' and finally marks the record as new so that it is treated as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. ForceDefaults applies database defaults only when asked; otherwise
		''' FK_VencimentoParentalidade and Dias begin unset.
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
		''' keyID is compared with PK_VencimentosParentalidadeDia. Values from SetDefaults are
		''' overwritten by the loaded row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any one column. For example, Columns.Fk_VencimentoParentalidade with 5 loads a
		''' row whose FK_VencimentoParentalidade is 5.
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
		''' Guarantees a schema for shared callers: if BaseSchema is still Nothing, it is built
		''' right here.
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
			' Executes once per process, because IsSchemaInitialized stays true after the schema
			' is stored.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosParentalidadeDias", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Links to the VencimentoParentalidade key by name. Here the column is a nullable
				' Int32, so the row may exist without that link.
				Dim colvarFk_VencimentoParentalidade As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoParentalidade.ColumnName = "FK_VencimentoParentalidade"
				colvarFk_VencimentoParentalidade.DataType = DbType.Int32
				colvarFk_VencimentoParentalidade.MaxLength = 0
				colvarFk_VencimentoParentalidade.AutoIncrement = False
				colvarFk_VencimentoParentalidade.IsNullable = True
				colvarFk_VencimentoParentalidade.IsPrimaryKey = False
				colvarFk_VencimentoParentalidade.IsForeignKey = False
				colvarFk_VencimentoParentalidade.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoParentalidade)

				' Dias is a nullable Double, so fractional values such as 1.5 are stored as is,
				' and NULL is distinct from 0.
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

				' The auto-increment key is added last, which puts it at index 2 in the typed
				' column accessors.
				Dim colvarPk_VencimentosParentalidadeDia As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosParentalidadeDia.ColumnName = "PK_VencimentosParentalidadeDia"
				colvarPk_VencimentosParentalidadeDia.DataType = DbType.Int32
				colvarPk_VencimentosParentalidadeDia.MaxLength = 0
				colvarPk_VencimentosParentalidadeDia.AutoIncrement = True
				colvarPk_VencimentosParentalidadeDia.IsNullable = False
				colvarPk_VencimentosParentalidadeDia.IsPrimaryKey = True
				colvarPk_VencimentosParentalidadeDia.IsForeignKey = False
				colvarPk_VencimentosParentalidadeDia.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosParentalidadeDia)

				' Saves the schema and registers it with the SubSonicProviderPessoal provider
				' under the table name VencimentosParentalidadeDias.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosParentalidadeDias", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_VencimentoParentalidade")> _
		Public Property Fk_VencimentoParentalidade() As Integer
			Get
				' A missing link reads as 0; use Fk_VencimentoParentalidadeHasValue to check
				' whether the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_VencimentoParentalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoParentalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only over NULL and leaves any
				' stored link intact.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade)
				If Not value Then
					SetColumnValue(Columns.Fk_VencimentoParentalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_VencimentoParentalidade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dias")> _
		Public Property Dias() As Double
			Get
				' Reads the value as a nullable Double so that NULL can be detected, then returns
				' 0 for it. A stored 2.5 comes back as 2.5.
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
				' Setting False clears Dias to NULL. Setting True on a NULL Dias stores 0, while a
				' stored 0.5 is kept as it is.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Dias)
				If Not value Then
					SetColumnValue(Columns.Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosParentalidadeDia")> _
		Public Property Pk_VencimentosParentalidadeDia() As Integer
			Get
				' Non-nullable auto-increment key, read directly as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosParentalidadeDia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosParentalidadeDia, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_VencimentoParentalidadeColumn() As TableSchema.TableColumn
			Get
				' Indexes mirror the add order in GetTableSchema: 0 is FK_VencimentoParentalidade,
				' 1 is Dias and 2 is the key. They must be kept in step with that method.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosParentalidadeDiaColumn() As TableSchema.TableColumn
			Get
				' The key sits at index 2, after the two data columns.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present only to satisfy the Visual Basic rule that a structure must have an instance
			''' member. The shared strings are the names passed to the column access methods.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_VencimentoParentalidade As String = "FK_VencimentoParentalidade"
			Public Shared Dias As String = "Dias"
			Public Shared Pk_VencimentosParentalidadeDia As String = "PK_VencimentosParentalidadeDia"
		End Structure
#End Region
	End Class
End Namespace
