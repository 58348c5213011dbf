Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AnoLectivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoLectivo
		Inherits ActiveRecord(Of AnoLectivo)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
				Dim schema As New TableSchema.Table("D_AnoLectivo", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_AnoLectivo As New TableSchema.TableColumn(schema)
				colvarPk_AnoLectivo.ColumnName = "PK_AnoLectivo"
				colvarPk_AnoLectivo.DataType = DbType.Int32
				colvarPk_AnoLectivo.MaxLength = 0
				colvarPk_AnoLectivo.AutoIncrement = True
				colvarPk_AnoLectivo.IsNullable = False
				colvarPk_AnoLectivo.IsPrimaryKey = True
				colvarPk_AnoLectivo.IsForeignKey = False
				colvarPk_AnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoLectivo)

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

				Dim colvarP1DataInicio As New TableSchema.TableColumn(schema)
				colvarP1DataInicio.ColumnName = "P1DataInicio"
				colvarP1DataInicio.DataType = DbType.DateTime
				colvarP1DataInicio.MaxLength = 0
				colvarP1DataInicio.AutoIncrement = False
				colvarP1DataInicio.IsNullable = True
				colvarP1DataInicio.IsPrimaryKey = False
				colvarP1DataInicio.IsForeignKey = False
				colvarP1DataInicio.IsReadOnly = False
				schema.Columns.Add(colvarP1DataInicio)

				Dim colvarP3DataFim As New TableSchema.TableColumn(schema)
				colvarP3DataFim.ColumnName = "P3DataFim"
				colvarP3DataFim.DataType = DbType.DateTime
				colvarP3DataFim.MaxLength = 0
				colvarP3DataFim.AutoIncrement = False
				colvarP3DataFim.IsNullable = True
				colvarP3DataFim.IsPrimaryKey = False
				colvarP3DataFim.IsForeignKey = False
				colvarP3DataFim.IsReadOnly = False
				schema.Columns.Add(colvarP3DataFim)

				Dim colvarPeriodoActivo As New TableSchema.TableColumn(schema)
				colvarPeriodoActivo.ColumnName = "PeriodoActivo"
				colvarPeriodoActivo.DataType = DbType.Int32
				colvarPeriodoActivo.MaxLength = 0
				colvarPeriodoActivo.AutoIncrement = False
				colvarPeriodoActivo.IsNullable = True
				colvarPeriodoActivo.IsPrimaryKey = False
				colvarPeriodoActivo.IsForeignKey = False
				colvarPeriodoActivo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodoActivo)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_AnoLectivo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoLectivo")> _
		Public Property Pk_AnoLectivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoLectivo, value)
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("P1DataInicio")> _
		Public Property P1DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P1DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property P1DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
				If Not value Then
					SetColumnValue(Columns.P1DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P1DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("P3DataFim")> _
		Public Property P3DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P3DataFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property P3DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
				If Not value Then
					SetColumnValue(Columns.P3DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P3DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("PeriodoActivo")> _
		Public Property PeriodoActivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PeriodoActivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PeriodoActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
				If Not value Then
					SetColumnValue(Columns.PeriodoActivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PeriodoActivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property P1DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property P3DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AnoLectivo As String = "PK_AnoLectivo"
			Public Shared Ano As String = "Ano"
			Public Shared P1DataInicio As String = "P1DataInicio"
			Public Shared P3DataFim As String = "P3DataFim"
			Public Shared PeriodoActivo As String = "PeriodoActivo"
		End Structure
#End Region
	End Class
End Namespace
