Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoContratoMEMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoContratoMEMISI
		Inherits ActiveRecord(Of TipoContratoMEMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record: the schema is built first, then SetDefaults runs, then MarkNew
		''' flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False the record gets no defaults. With True the inherited ForceDefaults takes the
		''' place of SetDefaults.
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
		''' Loads by the key column PK_TipoContratoME. The key is named after ME while the table
		''' name ends in MEMISI, so use Columns.Pk_TipoContratoME rather than building the name from
		''' the table.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Accepts any column name. Use Columns.CodME or Columns.Descricao so that the name matches
		''' the schema.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Registers D_TipoContratoMEMISI with three columns in a fixed order, the key at 0, CodME
		''' at 1 and Descricao at 2. The typed column properties depend on those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoContratoMEMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoContratoME As New TableSchema.TableColumn(schema)
				colvarPk_TipoContratoME.ColumnName = "PK_TipoContratoME"
				colvarPk_TipoContratoME.DataType = DbType.Int32
				colvarPk_TipoContratoME.MaxLength = 0
				colvarPk_TipoContratoME.AutoIncrement = True
				colvarPk_TipoContratoME.IsNullable = False
				colvarPk_TipoContratoME.IsPrimaryKey = True
				colvarPk_TipoContratoME.IsForeignKey = False
				colvarPk_TipoContratoME.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoContratoME)

				' CodME is a nullable integer with no foreign key recorded, so this schema does
				' not tie it to another table.
				Dim colvarCodME As New TableSchema.TableColumn(schema)
				colvarCodME.ColumnName = "CodME"
				colvarCodME.DataType = DbType.Int32
				colvarCodME.MaxLength = 0
				colvarCodME.AutoIncrement = False
				colvarCodME.IsNullable = True
				colvarCodME.IsPrimaryKey = False
				colvarCodME.IsForeignKey = False
				colvarCodME.IsReadOnly = False
				schema.Columns.Add(colvarCodME)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_TipoContratoMEMISI", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoContratoME")> _
		Public Property Pk_TipoContratoME() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoContratoME)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoContratoME, value)
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0. Check CodMEHasValue before treating 0 as a real code.
		''' </summary>
		<XmlAttribute("CodME")> _
		Public Property CodME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodME, value)
			End Set
		End Property

		''' <summary>
		''' This flag is not serialized to XML, so a null CodME appears there as 0. False clears the
		''' column. True stores 0 on a null column and otherwise changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If Not value Then
					SetColumnValue(Columns.CodME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodME, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns Nothing for a null description; this property applies no check to the text.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 in Schema.Columns, kept in step with the first Add in GetTableSchema;
		''' CodMEColumn and DescricaoColumn follow at 1 and 2.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names as registered in the schema. The field x is there because a Visual Basic structure
		''' must have a non-shared member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoContratoME As String = "PK_TipoContratoME"
			Public Shared CodME As String = "CodME"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
