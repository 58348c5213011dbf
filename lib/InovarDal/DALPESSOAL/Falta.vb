Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Faltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Falta
		Inherits ActiveRecord(Of Falta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New record: schema first, then SetDefaults, then MarkNew so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and
		''' MarkNew always runs.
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
		''' Loads by the PK_Falta value, without MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column, such as Columns.Letra or Columns.CodME.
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
		''' On first use this builds the shared table definition, which CreateQuery and the typed
		''' column properties depend on.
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
			' The definition is built and registered with "SubSonicProviderPessoal" only while
			' IsSchemaInitialized is false.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Faltas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is added first, so Pk_FaltaColumn reads index 0, and the remaining
				' columns follow at indexes 1 to 4 in the order they are added.
				Dim colvarPk_Falta As New TableSchema.TableColumn(schema)
				colvarPk_Falta.ColumnName = "PK_Falta"
				colvarPk_Falta.DataType = DbType.Int32
				colvarPk_Falta.MaxLength = 0
				colvarPk_Falta.AutoIncrement = True
				colvarPk_Falta.IsNullable = False
				colvarPk_Falta.IsPrimaryKey = True
				colvarPk_Falta.IsForeignKey = False
				colvarPk_Falta.IsReadOnly = False
				schema.Columns.Add(colvarPk_Falta)

				Dim colvarDescr As New TableSchema.TableColumn(schema)
				colvarDescr.ColumnName = "Descr"
				colvarDescr.DataType = DbType.String
				colvarDescr.MaxLength = 0
				colvarDescr.AutoIncrement = False
				colvarDescr.IsNullable = True
				colvarDescr.IsPrimaryKey = False
				colvarDescr.IsForeignKey = False
				colvarDescr.IsReadOnly = False
				schema.Columns.Add(colvarDescr)

				Dim colvarLetra As New TableSchema.TableColumn(schema)
				colvarLetra.ColumnName = "Letra"
				colvarLetra.DataType = DbType.String
				colvarLetra.MaxLength = 0
				colvarLetra.AutoIncrement = False
				colvarLetra.IsNullable = True
				colvarLetra.IsPrimaryKey = False
				colvarLetra.IsForeignKey = False
				colvarLetra.IsReadOnly = False
				schema.Columns.Add(colvarLetra)

				Dim colvarCodME As New TableSchema.TableColumn(schema)
				colvarCodME.ColumnName = "CodME"
				colvarCodME.DataType = DbType.String
				colvarCodME.MaxLength = 0
				colvarCodME.AutoIncrement = False
				colvarCodME.IsNullable = True
				colvarCodME.IsPrimaryKey = False
				colvarCodME.IsForeignKey = False
				colvarCodME.IsReadOnly = False
				schema.Columns.Add(colvarCodME)

				' DiasUteis is the only non-string nullable column in this table. That is why its
				' property below needs the Nullable(Of Double) handling and a HasValue companion,
				' while the string properties return Nothing directly.
				Dim colvarDiasUteis As New TableSchema.TableColumn(schema)
				colvarDiasUteis.ColumnName = "DiasUteis"
				colvarDiasUteis.DataType = DbType.Double
				colvarDiasUteis.MaxLength = 0
				colvarDiasUteis.AutoIncrement = False
				colvarDiasUteis.IsNullable = True
				colvarDiasUteis.IsPrimaryKey = False
				colvarDiasUteis.IsForeignKey = False
				colvarDiasUteis.IsReadOnly = False
				schema.Columns.Add(colvarDiasUteis)

				' Setting BaseSchema stops the Schema getter from calling SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Faltas", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, so the schema is built on demand if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Falta")> _
		Public Property Pk_Falta() As Integer
			Get
				' No null handling is needed because the schema declares PK_Falta non-nullable and
				' auto-incremented.
				Return GetColumnValue(Of Integer)(Columns.Pk_Falta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Falta, value)
			End Set
		End Property

		<XmlAttribute("Descr")> _
		Public Property Descr() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descr, value)
			End Set
		End Property

		<XmlAttribute("Letra")> _
		Public Property Letra() As String
			Get
				Return GetColumnValue(Of String)(Columns.Letra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Letra, value)
			End Set
		End Property

		<XmlAttribute("CodME")> _
		Public Property CodME() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodME)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodME, value)
			End Set
		End Property

		<XmlAttribute("DiasUteis")> _
		Public Property DiasUteis() As Double
			Get
				' NULL reads as 0, so 0 can mean either no value or a stored 0.0. For example, a
				' row with DiasUteis NULL and one with 0.0 both return 0 here; DiasUteisHasValue
				' returns False for the first and True for the second.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasUteis)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DiasUteis, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasUteisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DiasUteis) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL, so a stored 2.5
				' stays 2.5 after setting True.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DiasUteis)
				If Not value Then
					SetColumnValue(Columns.DiasUteis, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiasUteis, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position, so it depends on the Add
		''' order in GetTableSchema rather than on the column name.
		''' </summary>
		Public Shared ReadOnly Property Pk_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LetraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DiasUteisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings passed to GetColumnValue and SetColumnValue; they must equal the
		''' ColumnName values in GetTableSchema, e.g. "PK_Falta" for property Pk_Falta.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Falta As String = "PK_Falta"
			Public Shared Descr As String = "Descr"
			Public Shared Letra As String = "Letra"
			Public Shared CodME As String = "CodME"
			Public Shared DiasUteis As String = "DiasUteis"
		End Structure
#End Region
	End Class
End Namespace
