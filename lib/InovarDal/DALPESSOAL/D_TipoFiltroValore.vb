Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoFiltroValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_TipoFiltroValore
		Inherits ActiveRecord(Of D_TipoFiltroValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, then applies SetDefaults and marks the instance as a new
		''' record. Each step depends on the schema already being in place.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults of any kind are applied. Only True calls
		''' ForceDefaults, and SetDefaults is never called on this path.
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
		''' Loads the row whose primary key PK_TipoFiltroValore equals keyID, after defaults are
		''' set. Columns the load fills replace those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by one column value. Passing a string from Columns keeps the name identical
		''' to the ColumnName registered in GetTableSchema.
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
		''' Builds the schema on first access, so CreateQuery and the typed column properties can
		''' run before any instance exists.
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
		''' The column list is built only while IsSchemaInitialized is false. The typed column
		''' properties read columns by position, so the order of the nine Add calls is part of their
		''' contract.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoFiltroValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_TipoFiltro is added first and becomes index 0. It is nullable, which is why
				' its property needs the companion HasValue flag.
				Dim colvarFk_TipoFiltro As New TableSchema.TableColumn(schema)
				colvarFk_TipoFiltro.ColumnName = "FK_TipoFiltro"
				colvarFk_TipoFiltro.DataType = DbType.Int32
				colvarFk_TipoFiltro.MaxLength = 0
				colvarFk_TipoFiltro.AutoIncrement = False
				colvarFk_TipoFiltro.IsNullable = True
				colvarFk_TipoFiltro.IsPrimaryKey = False
				colvarFk_TipoFiltro.IsForeignKey = False
				colvarFk_TipoFiltro.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFiltro)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarColunaVis As New TableSchema.TableColumn(schema)
				colvarColunaVis.ColumnName = "ColunaVis"
				colvarColunaVis.DataType = DbType.Boolean
				colvarColunaVis.MaxLength = 0
				colvarColunaVis.AutoIncrement = False
				colvarColunaVis.IsNullable = True
				colvarColunaVis.IsPrimaryKey = False
				colvarColunaVis.IsForeignKey = False
				colvarColunaVis.IsReadOnly = False
				schema.Columns.Add(colvarColunaVis)

				Dim colvarColunaPos As New TableSchema.TableColumn(schema)
				colvarColunaPos.ColumnName = "ColunaPos"
				colvarColunaPos.DataType = DbType.Int32
				colvarColunaPos.MaxLength = 0
				colvarColunaPos.AutoIncrement = False
				colvarColunaPos.IsNullable = True
				colvarColunaPos.IsPrimaryKey = False
				colvarColunaPos.IsForeignKey = False
				colvarColunaPos.IsReadOnly = False
				schema.Columns.Add(colvarColunaPos)

				Dim colvarColunaCol As New TableSchema.TableColumn(schema)
				colvarColunaCol.ColumnName = "ColunaCol"
				colvarColunaCol.DataType = DbType.String
				colvarColunaCol.MaxLength = 0
				colvarColunaCol.AutoIncrement = False
				colvarColunaCol.IsNullable = True
				colvarColunaCol.IsPrimaryKey = False
				colvarColunaCol.IsForeignKey = False
				colvarColunaCol.IsReadOnly = False
				schema.Columns.Add(colvarColunaCol)

				Dim colvarColunaVal As New TableSchema.TableColumn(schema)
				colvarColunaVal.ColumnName = "ColunaVal"
				colvarColunaVal.DataType = DbType.String
				colvarColunaVal.MaxLength = 0
				colvarColunaVal.AutoIncrement = False
				colvarColunaVal.IsNullable = True
				colvarColunaVal.IsPrimaryKey = False
				colvarColunaVal.IsForeignKey = False
				colvarColunaVal.IsReadOnly = False
				schema.Columns.Add(colvarColunaVal)

				Dim colvarColunaOp As New TableSchema.TableColumn(schema)
				colvarColunaOp.ColumnName = "ColunaOp"
				colvarColunaOp.DataType = DbType.Int32
				colvarColunaOp.MaxLength = 0
				colvarColunaOp.AutoIncrement = False
				colvarColunaOp.IsNullable = True
				colvarColunaOp.IsPrimaryKey = False
				colvarColunaOp.IsForeignKey = False
				colvarColunaOp.IsReadOnly = False
				schema.Columns.Add(colvarColunaOp)

				Dim colvarColunaOrd As New TableSchema.TableColumn(schema)
				colvarColunaOrd.ColumnName = "ColunaOrd"
				colvarColunaOrd.DataType = DbType.Int32
				colvarColunaOrd.MaxLength = 0
				colvarColunaOrd.AutoIncrement = False
				colvarColunaOrd.IsNullable = True
				colvarColunaOrd.IsPrimaryKey = False
				colvarColunaOrd.IsForeignKey = False
				colvarColunaOrd.IsReadOnly = False
				schema.Columns.Add(colvarColunaOrd)

				' The primary key is added last, at index 8, unlike D_TipoFiltro, where it comes
				' first. Pk_TipoFiltroValoreColumn depends on this position.
				Dim colvarPk_TipoFiltroValore As New TableSchema.TableColumn(schema)
				colvarPk_TipoFiltroValore.ColumnName = "PK_TipoFiltroValore"
				colvarPk_TipoFiltroValore.DataType = DbType.Int32
				colvarPk_TipoFiltroValore.MaxLength = 0
				colvarPk_TipoFiltroValore.AutoIncrement = True
				colvarPk_TipoFiltroValore.IsNullable = False
				colvarPk_TipoFiltroValore.IsPrimaryKey = True
				colvarPk_TipoFiltroValore.IsForeignKey = False
				colvarPk_TipoFiltroValore.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoFiltroValore)

				' Publishes the table through BaseSchema and registers it with the provider under
				' the table name "D_TipoFiltroValores".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_TipoFiltroValores", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table's schema, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_TipoFiltro")> _
		Public Property Fk_TipoFiltro() As Integer
			Get
				' A null column reads as 0, so a missing value and a real 0 look the same here.
				' Fk_TipoFiltroHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFiltro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoFiltroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True stores 0 only if the column is currently
				' null, so a stored value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFiltro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFiltro, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as 1 January 1900. Check DeletedOnHasValue to tell it
				' from a stored date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to null. True fills in the 1900-01-01 placeholder only
				' when the column is null, and otherwise keeps the existing date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ColunaVis")> _
		Public Property ColunaVis() As Boolean
			Get
				' A null ColunaVis reads as False, so null and a stored False look the same
				' through this getter. ColunaVisHasValue separates them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ColunaVis)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ColunaVis, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ColunaVisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ColunaVis) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True writes False only if the column is null, so a
				' stored True is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ColunaVis)
				If Not value Then
					SetColumnValue(Columns.ColunaVis, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColunaVis, False)
				End If
			End Set
		End Property

		<XmlAttribute("ColunaPos")> _
		Public Property ColunaPos() As Integer
			Get
				' A null ColunaPos reads as 0. Use ColunaPosHasValue to learn whether 0 was
				' actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaPos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ColunaPos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ColunaPosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaPos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 0 only when the column is null,
				' otherwise it leaves the current number in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaPos)
				If Not value Then
					SetColumnValue(Columns.ColunaPos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColunaPos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ColunaCol")> _
		Public Property ColunaCol() As String
			Get
				' String columns have no substitute value and no HasValue flag. A null column
				' comes back exactly as GetColumnValue returns it.
				Return GetColumnValue(Of String)(Columns.ColunaCol)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaCol, value)
			End Set
		End Property

		<XmlAttribute("ColunaVal")> _
		Public Property ColunaVal() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaVal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaVal, value)
			End Set
		End Property

		<XmlAttribute("ColunaOp")> _
		Public Property ColunaOp() As Integer
			Get
				' A null ColunaOp reads as 0. ColunaOpHasValue distinguishes that from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOp)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ColunaOp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ColunaOpHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears ColunaOp. True stores 0 only if the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOp)
				If Not value Then
					SetColumnValue(Columns.ColunaOp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColunaOp, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ColunaOrd")> _
		Public Property ColunaOrd() As Integer
			Get
				' A null ColunaOrd reads as 0, the same as a stored 0. Check ColunaOrdHasValue
				' before relying on the number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOrd)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ColunaOrd, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ColunaOrdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOrd) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets ColunaOrd to null. True fills in 0 only when it is null, so a stored
				' 3 stays 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ColunaOrd)
				If Not value Then
					SetColumnValue(Columns.ColunaOrd, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ColunaOrd, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_TipoFiltroValore")> _
		Public Property Pk_TipoFiltroValore() As Integer
			Get
				' Read as a plain Integer with no null handling; the column is declared
				' non-nullable and auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoFiltroValore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoFiltroValore, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups into Schema.Columns; each index must match the Add order in
		''' GetTableSchema (FK_TipoFiltro 0 through PK_TipoFiltroValore 8).
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoFiltroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaVisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaPosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaColColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaValColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaOpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaOrdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TipoFiltroValoreColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added, the primary key.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings naming each database column exactly as registered in GetTableSchema. They
		''' are the keys the accessors pass to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_TipoFiltro As String = "FK_TipoFiltro"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared ColunaVis As String = "ColunaVis"
			Public Shared ColunaPos As String = "ColunaPos"
			Public Shared ColunaCol As String = "ColunaCol"
			Public Shared ColunaVal As String = "ColunaVal"
			Public Shared ColunaOp As String = "ColunaOp"
			Public Shared ColunaOrd As String = "ColunaOrd"
			Public Shared Pk_TipoFiltroValore As String = "PK_TipoFiltroValore"
		End Structure
#End Region
	End Class
End Namespace
